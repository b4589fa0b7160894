' Converts user request records between fixed-width text and the M_REQ_USER structure, using one
' of two character layouts chosen by a format name: 182 characters by default, or 200 for "QDBI".
' StringToObject passes text to FromString, which has the matching layout's own FromString parse
' it into a shared layout instance (sHPInt or sQDBIInt). It then converts each fixed-length field
' of that instance into a typed member of a new M_REQ_USER. Each layout structure marshals itself
' to and from unmanaged memory, one byte per character. At every level a failure is shown in a
' message box and then rethrown as ApplicationException.
Option Strict On
Option Explicit On

Imports System.Runtime.InteropServices

Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORCommonData

Partial Public Class GLDSYS

    Partial Public Structure M_REQ_USER : Implements IMasterfileRetriever

        ''' <summary>
        ''' Builds a new M_REQ_USER from one record of text. The format name is trimmed and
        ''' upper-cased before matching, so " qdbi " selects the 200-character layout, while any
        ''' other value, blank included, takes the 182-character layout. Text fields pass through
        ''' HPStrToVBStr, the date fields through a date converter that differs per layout, and the
        ''' audit time through CInt.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As M_REQ_USER
            Try
                Dim myObj As New M_REQ_USER(Nothing)
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        ' The shared QDBIStruct is replaced with the parsed record, so each call
                        ' overwrites what the previous call left there. The fields below are read
                        ' from that shared instance, not from a local.
                        sQDBIInt = sQDBIInt.FromString(str)
                        ' Only this field goes through DeflateString, with the arguments 2, "0"
                        ' and True. The QDBI layout stores it in 3 characters, while the default
                        ' layout's 2-character field is read with plain HPStrToVBStr.
                        myObj.RqusDiUser = QSSHPNET.DeflateString(sQDBIInt.RqusDiUser, 2, "0", True)
                        myObj.RqusUser = QSSHPNET.HPStrToVBStr(sQDBIInt.RqusUser)
                        myObj.RqusName = QSSHPNET.HPStrToVBStr(sQDBIInt.RqusName)
                        myObj.RqusNotifyMethod = QSSHPNET.HPStrToVBStr(sQDBIInt.RqusNotifyMethod)
                        myObj.RqusAbsent = QSSHPNET.HPStrToVBStr(sQDBIInt.RqusAbsent)
                        myObj.RqusAbsentNotify = QSSHPNET.HPStrToVBStr(sQDBIInt.RqusAbsentNotify)
                        myObj.RqusRoutingEnabled = QSSHPNET.HPStrToVBStr(sQDBIInt.RqusRoutingEnabled)
                        myObj.RqusChangeReq = QSSHPNET.HPStrToVBStr(sQDBIInt.RqusChangeReq)
                        myObj.RqusDeleteReq = QSSHPNET.HPStrToVBStr(sQDBIInt.RqusDeleteReq)
                        myObj.RqusQueueLegend = QSSHPNET.HPStrToVBStr(sQDBIInt.RqusQueueLegend)
                        myObj.RqusNotifyStatus = QSSHPNET.HPStrToVBStr(sQDBIInt.RqusNotifyStatus)
                        myObj.RqusNotifyAddress = QSSHPNET.HPStrToVBStr(sQDBIInt.RqusNotifyAddress)
                        ' In the QDBI layout, dates occupy 8 characters and are decoded with
                        ' HPUnsignedNumToVBDate. The default layout keeps them in 4 characters and
                        ' uses COMPToVBDate instead.
                        myObj.RqusAbsenceEndDate = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.RqusAbsenceEndDate)
                        myObj.RqusMaintainUsers = QSSHPNET.HPStrToVBStr(sQDBIInt.RqusMaintainUsers)
                        myObj.RqusMaintainGroups = QSSHPNET.HPStrToVBStr(sQDBIInt.RqusMaintainGroups)
                        myObj.RqusMaintainQueues = QSSHPNET.HPStrToVBStr(sQDBIInt.RqusMaintainQueues)
                        myObj.RqusMaintainNodes = QSSHPNET.HPStrToVBStr(sQDBIInt.RqusMaintainNodes)
                        myObj.RqusMaintainRules = QSSHPNET.HPStrToVBStr(sQDBIInt.RqusMaintainRules)
                        myObj.RqusMaintainRoutes = QSSHPNET.HPStrToVBStr(sQDBIInt.RqusMaintainRoutes)
                        myObj.RqusSecurityRfu = QSSHPNET.HPStrToVBStr(sQDBIInt.RqusSecurityRfu)
                        myObj.RqusSuperUser = QSSHPNET.HPStrToVBStr(sQDBIInt.RqusSuperUser)
                        myObj.RqusChgLog = QSSHPNET.HPStrToVBStr(sQDBIInt.RqusChgLog)
                        myObj.RqusRfu = QSSHPNET.HPStrToVBStr(sQDBIInt.RqusRfu)
                        myObj.RqusAuditDate = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.RqusAuditDate)
                        ' CInt throws if the converted value cannot become an Integer. That error
                        ' lands in the Catch below and is wrapped like any other.
                        myObj.RqusAuditTime = CInt(QSSHPNET.HPUnsignedNumToVar(sQDBIInt.RqusAuditTime))
                        myObj.RqusAuditId = QSSHPNET.HPStrToVBStr(sQDBIInt.RqusAuditId)
                    Case Else
                        ' Same flow for the default layout: the shared HPStruct is overwritten
                        ' with the parsed 182-character record before its fields are converted.
                        sHPInt = sHPInt.FromString(str)
                        myObj.RqusDiUser = QSSHPNET.HPStrToVBStr(sHPInt.RqusDiUser)
                        myObj.RqusUser = QSSHPNET.HPStrToVBStr(sHPInt.RqusUser)
                        myObj.RqusName = QSSHPNET.HPStrToVBStr(sHPInt.RqusName)
                        myObj.RqusNotifyMethod = QSSHPNET.HPStrToVBStr(sHPInt.RqusNotifyMethod)
                        myObj.RqusAbsent = QSSHPNET.HPStrToVBStr(sHPInt.RqusAbsent)
                        myObj.RqusAbsentNotify = QSSHPNET.HPStrToVBStr(sHPInt.RqusAbsentNotify)
                        myObj.RqusRoutingEnabled = QSSHPNET.HPStrToVBStr(sHPInt.RqusRoutingEnabled)
                        myObj.RqusChangeReq = QSSHPNET.HPStrToVBStr(sHPInt.RqusChangeReq)
                        myObj.RqusDeleteReq = QSSHPNET.HPStrToVBStr(sHPInt.RqusDeleteReq)
                        myObj.RqusQueueLegend = QSSHPNET.HPStrToVBStr(sHPInt.RqusQueueLegend)
                        myObj.RqusNotifyStatus = QSSHPNET.HPStrToVBStr(sHPInt.RqusNotifyStatus)
                        myObj.RqusNotifyAddress = QSSHPNET.HPStrToVBStr(sHPInt.RqusNotifyAddress)
                        myObj.RqusAbsenceEndDate = QSSHPNET.COMPToVBDate(sHPInt.RqusAbsenceEndDate)
                        myObj.RqusMaintainUsers = QSSHPNET.HPStrToVBStr(sHPInt.RqusMaintainUsers)
                        myObj.RqusMaintainGroups = QSSHPNET.HPStrToVBStr(sHPInt.RqusMaintainGroups)
                        myObj.RqusMaintainQueues = QSSHPNET.HPStrToVBStr(sHPInt.RqusMaintainQueues)
                        myObj.RqusMaintainNodes = QSSHPNET.HPStrToVBStr(sHPInt.RqusMaintainNodes)
                        myObj.RqusMaintainRules = QSSHPNET.HPStrToVBStr(sHPInt.RqusMaintainRules)
                        myObj.RqusMaintainRoutes = QSSHPNET.HPStrToVBStr(sHPInt.RqusMaintainRoutes)
                        myObj.RqusSecurityRfu = QSSHPNET.HPStrToVBStr(sHPInt.RqusSecurityRfu)
                        myObj.RqusSuperUser = QSSHPNET.HPStrToVBStr(sHPInt.RqusSuperUser)
                        myObj.RqusChgLog = QSSHPNET.HPStrToVBStr(sHPInt.RqusChgLog)
                        myObj.RqusRfu = QSSHPNET.HPStrToVBStr(sHPInt.RqusRfu)
                        myObj.RqusAuditDate = QSSHPNET.COMPToVBDate(sHPInt.RqusAuditDate)
                        ' The 4-character audit time is decoded with COMPToVar before CInt, just
                        ' as the QDBI branch uses HPUnsignedNumToVar for its 8-character field.
                        myObj.RqusAuditTime = CInt(QSSHPNET.COMPToVar(sHPInt.RqusAuditTime))
                        myObj.RqusAuditId = QSSHPNET.HPStrToVBStr(sHPInt.RqusAuditId)
                End Select
                Return myObj
            Catch ex As Exception
                ' A failure inside the layout's own FromString has already shown a message box and
                ' thrown. Such an error therefore shows two boxes, and this outer message embeds
                ' the inner one. MsgBox is modal, so the exception is thrown only after the user
                ' dismisses the box.
                MsgBox("Error in Public FromString.  Class>GLDSYS and structure>M_REQ_USER.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>GLDSYS and structure>M_REQ_USER.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
            End Try
        End Function
        ''' <summary>
        ''' The obj argument is not read; the text is produced from this instance by AsString with
        ''' the given format name.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function
        ''' <summary>
        ''' Returns the parsed record, a new M_REQ_USER, boxed as IMasterfileRetriever. FromString
        ''' assigns no members of this instance; it writes only the shared layout field.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

        ''' <summary>
        ''' Default record layout, 182 characters: 2+16+30, eight 1-character flags, 50, 4, six
        ''' 1-character flags, 3, 1, 1, 49, then three 4-character audit fields. Sequential layout
        ''' keeps the marshalled order equal to the declaration order. Reordering or resizing any
        ''' field therefore shifts every later field in the text.
        ''' </summary>
        <StructLayout(LayoutKind.Sequential)> Private Structure HPStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend RqusDiUser As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> Friend RqusUser As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend RqusName As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RqusNotifyMethod As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RqusAbsent As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RqusAbsentNotify As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RqusRoutingEnabled As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RqusChangeReq As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RqusDeleteReq As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RqusQueueLegend As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RqusNotifyStatus As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Friend RqusNotifyAddress As Char()
            ''' <summary>
            ''' 4 characters of raw date data, which M_REQ_USER.FromString decodes with
            ''' COMPToVBDate.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend RqusAbsenceEndDate As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RqusMaintainUsers As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RqusMaintainGroups As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RqusMaintainQueues As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RqusMaintainNodes As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RqusMaintainRules As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RqusMaintainRoutes As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend RqusSecurityRfu As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RqusSuperUser As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RqusChgLog As Char()
            ''' <summary>
            ''' 49 characters here, against 50 in QDBIStruct; together with the other width
            ''' differences this gives the 18-character gap between the layouts.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=49)> Friend RqusRfu As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend RqusAuditDate As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend RqusAuditTime As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend RqusAuditId As Char()
            ''' <summary>
            ''' Serialises the structure into a 182-character string. The marshaller writes each
            ''' array into unmanaged memory, the bytes are copied into a managed array of the same
            ''' size, and ByteArrayToString turns each byte into one character.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    ' Marshal.SizeOf gives 182 here, because with the default ANSI character set
                    ' each Char array element marshals as one byte.
                    Dim mySize As Integer = Marshal.SizeOf(Me)
                    Dim myBytes(Marshal.SizeOf(Me) - 1) As Byte
                    Dim myBuffer As IntPtr = Marshal.AllocHGlobal(mySize)
                    Try
                        ' StructureToPtr writes each array as exactly its SizeConst bytes. An
                        ' array whose length differs from its declared size makes it throw, and
                        ' the outer Catch wraps that error.
                        Marshal.StructureToPtr(Me, myBuffer, True)
                        Marshal.Copy(myBuffer, myBytes, 0, mySize)
                    Finally
                        ' The buffer is freed after its bytes are copied out, or when StructureToPtr
                        ' or Copy throws; reading myBuffer after this line would touch released
                        ' memory.
                        Marshal.FreeHGlobal(myBuffer)
                    End Try
                    ' A 182-byte buffer yields a 182-character string.
                    Return ByteArrayToString(myBytes)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>M_REQ_USER.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>M_REQ_USER.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Parses text into a new HPStruct by copying it to unmanaged memory as ANSI and
            ''' letting the marshaller fill each fixed array from consecutive bytes. Text longer
            ''' than 182 characters is not cut, but only its first 182 are read. The instance this
            ''' is called on supplies only its size and type.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    Dim mySize As Integer = Marshal.SizeOf(Me)
                    ' The ANSI copy adds a terminating null, and PtrToStructure then reads
                    ' Marshal.SizeOf bytes from it. The caller must pass characters within the
                    ' ANSI code page; shorter text is first padded with spaces to the 182-character
                    ' layout width, so the read stays within the copied text.
                    Dim myBuffer As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(mySize)))
                    ' PtrToStructure returns a boxed structure whose arrays each have exactly
                    ' their SizeConst length, trailing padding included. RqusUser, for example,
                    ' always holds 16 characters.
                    Dim myTempObj As Object = Marshal.PtrToStructure(myBuffer, Me.GetType)
                    Dim myObj As HPStruct = CType(myTempObj, HPStruct)
                    Marshal.FreeHGlobal(myBuffer)
                    Return myObj
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>M_REQ_USER.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>M_REQ_USER.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Turns each byte into one character with Chr, so the string is as long as the array.
            ''' Bytes 0 to 127 map to the same ASCII characters, while higher values depend on the
            ''' current code page. For Nothing, it returns spaces as long as the default layout, 182
            ''' characters.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim mySize As Integer = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then Return New String(CChar(Space(1)), mySize)
                    Dim myStringBuilder As New System.Text.StringBuilder

                    For Each byteVal In byteArray
                        myStringBuilder.Append(Chr(byteVal))
                    Next

                    Return myStringBuilder.ToString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>M_REQ_USER.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>M_REQ_USER.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Returns UTF-16 little-endian bytes, two per character, so "AB" gives 65, 0, 66, 0.
            ''' This is not the one-byte-per-character form that ByteArrayToString reads.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim UE As New System.Text.UnicodeEncoding()
                    Return UE.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>M_REQ_USER.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>M_REQ_USER.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function
        End Structure
        ''' <summary>
        ''' QDBI record layout, 200 characters, with the same fields and order as HPStruct.
        ''' RqusDiUser is 3 characters instead of 2 and RqusRfu is 50 instead of 49. The two dates,
        ''' the audit time and the audit id are 8 characters each instead of 4, so 182+1+1+4×4 =
        ''' 200.
        ''' </summary>
        <StructLayout(LayoutKind.Sequential)> Private Structure QDBIStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend RqusDiUser As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> Friend RqusUser As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend RqusName As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RqusNotifyMethod As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RqusAbsent As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RqusAbsentNotify As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RqusRoutingEnabled As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RqusChangeReq As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RqusDeleteReq As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RqusQueueLegend As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RqusNotifyStatus As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Friend RqusNotifyAddress As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend RqusAbsenceEndDate As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RqusMaintainUsers As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RqusMaintainGroups As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RqusMaintainQueues As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RqusMaintainNodes As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RqusMaintainRules As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RqusMaintainRoutes As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend RqusSecurityRfu As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RqusSuperUser As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RqusChgLog As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Friend RqusRfu As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend RqusAuditDate As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend RqusAuditTime As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend RqusAuditId As Char()
            ''' <summary>
            ''' Same marshalling round trip as HPStruct.AsString, here giving a 200-character
            ''' string.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim mySize As Integer = Marshal.SizeOf(Me)
                    Dim myBytes(Marshal.SizeOf(Me) - 1) As Byte
                    Dim myBuffer As IntPtr = Marshal.AllocHGlobal(mySize)
                    Try
                        Marshal.StructureToPtr(Me, myBuffer, True)
                        Marshal.Copy(myBuffer, myBytes, 0, mySize)
                    Finally
                        Marshal.FreeHGlobal(myBuffer)
                    End Try
                    Return ByteArrayToString(myBytes)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>M_REQ_USER.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>M_REQ_USER.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Parses the first 200 ANSI characters of the text into a new QDBIStruct.
            ''' M_REQ_USER.FromString uses it when the format name is QDBI.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim mySize As Integer = Marshal.SizeOf(Me)
                    ' The same read applies to this layout, so shorter text is first padded with
                    ' spaces to 200 ANSI characters.
                    Dim myBuffer As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(mySize)))
                    ' As in HPStruct, each array created here has exactly its declared length, so
                    ' RqusAuditId always holds 8 characters.
                    Dim myTempObj As Object = Marshal.PtrToStructure(myBuffer, Me.GetType)
                    Dim myObj As QDBIStruct = CType(myTempObj, QDBIStruct)
                    Marshal.FreeHGlobal(myBuffer)
                    Return myObj
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>M_REQ_USER.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>M_REQ_USER.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Same byte-to-character mapping as in HPStruct. The Nothing case returns 200 spaces,
            ''' the marshalled size of the shared QDBIStruct.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim mySize As Integer = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then Return New String(CChar(Space(1)), mySize)
                    Dim myStringBuilder As New System.Text.StringBuilder

                    For Each byteVal In byteArray
                        myStringBuilder.Append(Chr(byteVal))
                    Next

                    Return myStringBuilder.ToString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>M_REQ_USER.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>M_REQ_USER.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Same UTF-16 encoding as HPStruct's version; its output always has twice as many
            ''' bytes as the string has characters.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim UE As New System.Text.UnicodeEncoding()
                    Return UE.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>M_REQ_USER.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>M_REQ_USER.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function
        End Structure
    End Structure
    Partial Public Structure ODOMETER : Implements IMasterfileRetriever
        Public Tag As Object
        ''' <summary>
        ''' A reference-type field in a Structure starts as Nothing, so the dictionary must be
        ''' created before entries are added. Copying an ODOMETER copies only the reference, so both
        ''' copies then share one dictionary.
        ''' </summary>
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
        ''' <summary>
        ''' Fields declared with Dim in a Structure are Public, so these record members are
        ''' reachable from outside, just like Tag and ExtraData.
        ''' </summary>
        Dim DiNo As String
        Dim YrNo As String
        Dim Kind As String
        Dim NextNo As String
        ''' <summary>
        ''' Only the audit date and audit time are typed values; the other record members are held
        ''' as strings.
        ''' </summary>
        Dim AuditDate As Date
        Dim AuditTime As Integer
        Dim AuditId As String
        ''' <summary>
        ''' Shared fields exist once per structure type, not once per ODOMETER value. As New creates
        ''' each layout instance when the type is initialised, and any parse that assigns to these
        ''' fields replaces the single copy that every ODOMETER value sees.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct
    End Structure
End Class
