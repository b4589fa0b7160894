' Converts a module record between fixed-width, single-byte record text and the fields of
' D_MODULE, using one of two layouts chosen by a format name: HPStruct or QDBIStruct. The public
' FromString lays the incoming string over one of these marshalling structures through an
' unmanaged buffer and keeps the parsed structure in sHPInt or sQDBIInt. It then decodes each char
' array into a D_MODULE field: text goes through HPStrToVBStr, and dates, times and counts go
' through numeric helpers picked per layout. HPStruct.AsString goes the other way, copying a
' structure's marshalled bytes out and making one character per byte. The IMasterfileRetriever
' members only forward to FromString and to an AsString overload that takes the format name.
Imports System.Runtime.InteropServices
Imports System.Text
Imports LorroZo.TELTANORNetBase
Imports LorroZo.QSSNETShared

Partial Public Class SYSCTL
#Region "SYSCTL Global Variables"


#End Region
#Region "SYSCTL Type Definitions"
    Partial Public Structure D_MODULE
        Implements IMasterfileRetriever


#Region "Structure Members - D_MODULE"
#End Region

#Region "SYSCTL D_MODULE Type HP Structure Definition"
        ''' <summary>
        ''' Sequential layout with CharSet.Ansi marshals each Char array element as one byte, so
        ''' each field is as wide as its SizeConst and offsets follow declaration order. Adding the
        ''' SizeConst values gives a 776-byte record. Reordering, inserting or resizing a field
        ''' moves every later field in both AsString and FromString.
        ''' </summary>
        <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Ansi, Pack:=0)>
        Private Structure HPStruct
            ''' <summary>
            ''' MiAppId, MiModId and AppId fill bytes 0–15, 16–31 and 32–47. FromString gives each
            ''' array exactly SizeConst elements, which is the length StructureToPtr in AsString
            ''' writes back out.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> Friend MiAppId As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> Friend MiModId As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> Friend AppId As Char()
            ''' <summary>
            ''' AuditId, AuditDate and AuditTime are 4 bytes each here but 8 in QDBIStruct. The
            ''' public FromString decodes this layout's date and time with COMPToVBDate and
            ''' COMPToVar, and the 8-byte QDBI versions with the HPUnsignedNum helpers.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditId As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditDate As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditTime As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=60)> Friend Desc As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend Abbr As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend Kind As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=128)> Friend Target As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=128)> Friend Command As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=60)> Friend Caption As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=80)> Friend PictureFile As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend ServerId As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend Port As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend AppServerId As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Friend BaseModId As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=60)> Friend ModOption As Char()
            ''' <summary>
            ''' Single-character flag fields, each copied into the D_MODULE string of the same name
            ''' through HPStrToVBStr.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EnabledFlag As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AccessFlag As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend LaunchType As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend MaxRunning As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> Friend MiscRfu As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Friend Rfu50 As Char()
            ''' <summary>
            ''' RunCount, LastRunDate and LastRunTime are 4 bytes each and are decoded with
            ''' COMPToVar or COMPToVBDate when read.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend RunCount As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend LastRunDate As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend LastRunTime As Char()
            ''' <summary>
            ''' The eight one-byte DowFlag fields map in order onto DowFlag(0) through DowFlag(7) of
            ''' D_MODULE, so DowFlag_1 becomes index 0.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DowFlag_1 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DowFlag_2 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DowFlag_3 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DowFlag_4 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DowFlag_5 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DowFlag_6 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DowFlag_7 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DowFlag_8 As Char()
            ''' <summary>
            ''' StartTime and EndTime end the record at offsets 768 and 772, so the record stops at
            ''' byte 776.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend StartTime As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend EndTime As Char()

            ''' <summary>
            ''' Builds the record text for this structure. The struct is marshalled into an
            ''' unmanaged buffer sized by Marshal.SizeOf and copied into a managed byte array, and
            ''' each byte becomes one character, so the result is as long as the record: 776
            ''' characters for this layout.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim lngLen As Integer = Marshal.SizeOf(Me)
                    ' The byte array is sized from the same Marshal.SizeOf value as the buffer, so
                    ' Copy fills it exactly with no bytes left over.
                    Dim bytArr(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(lngLen)
                    Try
                        ' StructureToPtr writes each Char array as ANSI bytes at its fixed offset
                        ' in the buffer.
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, bytArr, 0, lngLen)
                    Finally
                        ' Freed in Finally so the unmanaged buffer is released even when
                        ' StructureToPtr or Copy throws.
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    ' Conversion runs after the buffer is freed and uses only the managed copy of
                    ' the bytes.
                    AsString = ByteArrayToString(bytArr)
                Catch ex As Exception
                    ' The message box appears before the rethrow, so a caller that also catches
                    ' and reports, as the public FromString does, shows a second box. The new
                    ' exception carries the original message and stack trace as text only, not as
                    ' an inner exception.
                    MsgBox("Error in Internal AsString.  Class>SYSCTL and structure>D_MODULE." + _
                            "  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>SYSCTL and structure>D_MODULE." + _
                            "  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                End Try
            End Function

            ''' <summary>
            ''' A shorter input is first padded with spaces to the record length. PtrToStructure
            ''' reads that many bytes from the buffer whatever the string's length.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    ' Me is used only for its size and type. The parsed values come back as a new
                    ' HPStruct and Me is left unchanged, so callers must assign the result, as the
                    ' public FromString does with sHPInt.
                    Dim lngLen As Integer = Marshal.SizeOf(Me)
                    ' Example: a 10-character string is padded to 776 characters before
                    ' StringToHGlobalAnsi copies it to unmanaged memory as ANSI bytes plus a
                    ' terminating null. A longer string is kept whole and only its first 776 bytes
                    ' are read. Nothing is passed on as it is, without padding.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(lngLen)))
                    ' PtrToStructure builds a new structure whose Char arrays each hold exactly
                    ' SizeConst characters, read from consecutive byte ranges of the buffer.
                    Dim locStruct As HPStruct = CType(Marshal.PtrToStructure(ptr, Me.GetType()), HPStruct)
                    ' The buffer can be freed here because the structure now holds its own managed
                    ' arrays, which no longer point into unmanaged memory.
                    Marshal.FreeHGlobal(ptr)
                    FromString = locStruct
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>SYSCTL and structure>D_MODULE." + _
                            "  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>SYSCTL and structure>D_MODULE." + _
                            "  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                End Try
            End Function

            ''' <summary>
            ''' Turns marshalled record bytes into a string with one character per byte. It is
            ''' Shared, so AsString can call it without an instance.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    ' The record length comes from the marshalled size of sHPInt and is used only
                    ' for the Nothing case below.
                    Dim lngLen As Integer = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        ' A Nothing array gives a run of spaces as long as the HP record, so the
                        ' caller still gets text of record length.
                        Return New String(CChar(Space(1)), lngLen)
                    End If
                    Dim sb As New StringBuilder()
                    For Each b As Byte In byteArray
                        ' Chr turns bytes 0–127 into the matching ASCII characters and sends
                        ' higher bytes through the current ANSI code page. Each byte appends
                        ' exactly one Char, so field offsets in the string match byte offsets in
                        ' the record.
                        sb.Append(Chr(b))
                    Next
                    ByteArrayToString = sb.ToString()
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>SYSCTL and structure>D_MODULE." + _
                            "  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>SYSCTL and structure>D_MODULE." + _
                            "  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                End Try
            End Function

            ''' <summary>
            ''' UnicodeEncoding produces UTF-16 little-endian, two bytes per character, so "AB"
            ''' gives the four bytes 65, 0, 66, 0. A Nothing string makes GetBytes throw, which is
            ''' reported and rethrown below.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Return New UnicodeEncoding().GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>SYSCTL and structure>D_MODULE." + _
                            "  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>SYSCTL and structure>D_MODULE." + _
                            "  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                End Try
            End Function
        End Structure
#End Region

#Region "SYSCTL D_MODULE Type QDBI Structure Definition"
        <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Ansi, Pack:=0),
        Serializable()>
        Partial Private Structure QDBIStruct
            ''' <summary>
            ''' Same fields in the same order as HPStruct except that AppId is missing, so every
            ''' field after MiModId sits at a different offset than in the HP layout.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> Friend MiAppId As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> Friend MiModId As Char()
            ''' <summary>
            ''' Audit, run-count and time fields are 8 bytes wide here, against 4 in HPStruct. With
            ''' these widths the record is 792 bytes.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditId As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditDate As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditTime As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=60)> Friend Desc As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend Abbr As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend Kind As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=128)> Friend Target As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=128)> Friend Command As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=60)> Friend Caption As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=80)> Friend PictureFile As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend ServerId As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend Port As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend AppServerId As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Friend BaseModId As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=60)> Friend ModOption As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EnabledFlag As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AccessFlag As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend LaunchType As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend MaxRunning As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> Friend MiscRfu As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Friend Rfu50 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend RunCount As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend LastRunDate As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend LastRunTime As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DowFlag_1 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DowFlag_2 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DowFlag_3 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DowFlag_4 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DowFlag_5 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DowFlag_6 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DowFlag_7 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DowFlag_8 As Char()
            ''' <summary>
            ''' StartTime and EndTime at offsets 776 and 784 end the 792-byte QDBI record.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend StartTime As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EndTime As Char()
        End Structure
#End Region

#Region "SYSCTL D_MODULE Type Private Global Variables"
#End Region

#Region "SYSCTL D_MODULE FromString Function Definition"
        ''' <summary>
        ''' Builds a new D_MODULE from record text. The format name picks the layout, the text is
        ''' laid over that structure, and each field is decoded into a new value that is returned.
        ''' As a side effect, the parsed structure stays in sQDBIInt or sHPInt.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_MODULE
            Try
                Dim locObj As New D_MODULE(Nothing)
                ' Trim and UCase make the match ignore case and surrounding spaces, so " qdbi "
                ' selects the QDBI layout and any other text selects the HP layout.
                Dim locDataFormatString As String = Trim(UCase(DataFormatString))
                If locDataFormatString = "QDBI" Then
                    ' The parse result is stored in sQDBIInt before its arrays are read, and it
                    ' stays there after the call returns.
                    sQDBIInt = sQDBIInt.FromString(str)
                    locObj.MiAppId = HPStrToVBStr(New String(sQDBIInt.MiAppId))
                    locObj.MiModId = HPStrToVBStr(New String(sQDBIInt.MiModId))
                    ' QDBIStruct has no AppId field, so AppId is filled from MiAppId and the two
                    ' are always equal for QDBI input.
                    locObj.AppId = HPStrToVBStr(New String(sQDBIInt.MiAppId))
                    locObj.AuditId = HPStrToVBStr(New String(sQDBIInt.AuditId))
                    locObj.AuditDate = HPUnsignedNumToVBDate(New String(sQDBIInt.AuditDate))
                    ' CInt narrows the helper's result to Integer. It throws for a value it cannot
                    ' convert or one outside the Integer range, and that failure ends up in the
                    ' Catch below.
                    locObj.AuditTime = CInt(HPUnsignedNumToVar(New String(sQDBIInt.AuditTime), 0))
                    locObj.Desc = HPStrToVBStr(New String(sQDBIInt.Desc))
                    locObj.Abbr = HPStrToVBStr(New String(sQDBIInt.Abbr))
                    locObj.Kind = HPStrToVBStr(New String(sQDBIInt.Kind))
                    locObj.Target = HPStrToVBStr(New String(sQDBIInt.Target))
                    locObj.Command = HPStrToVBStr(New String(sQDBIInt.Command))
                    locObj.Caption = HPStrToVBStr(New String(sQDBIInt.Caption))
                    locObj.PictureFile = HPStrToVBStr(New String(sQDBIInt.PictureFile))
                    locObj.ServerId = HPStrToVBStr(New String(sQDBIInt.ServerId))
                    locObj.Port = HPStrToVBStr(New String(sQDBIInt.Port))
                    locObj.AppServerId = HPStrToVBStr(New String(sQDBIInt.AppServerId))
                    locObj.BaseModId = HPStrToVBStr(New String(sQDBIInt.BaseModId))
                    locObj.ModOption = HPStrToVBStr(New String(sQDBIInt.ModOption))
                    locObj.EnabledFlag = HPStrToVBStr(New String(sQDBIInt.EnabledFlag))
                    locObj.AccessFlag = HPStrToVBStr(New String(sQDBIInt.AccessFlag))
                    locObj.LaunchType = HPStrToVBStr(New String(sQDBIInt.LaunchType))
                    locObj.MaxRunning = HPStrToVBStr(New String(sQDBIInt.MaxRunning))
                    locObj.MiscRfu = HPStrToVBStr(New String(sQDBIInt.MiscRfu))
                    locObj.Rfu50 = HPStrToVBStr(New String(sQDBIInt.Rfu50))
                    ' RunCount, LastRunDate and LastRunTime use the same numeric and date helpers
                    ' as the audit fields of this layout.
                    locObj.RunCount = CInt(HPUnsignedNumToVar(New String(sQDBIInt.RunCount), 0))
                    locObj.LastRunDate = HPUnsignedNumToVBDate(New String(sQDBIInt.LastRunDate))
                    locObj.LastRunTime = CInt(HPUnsignedNumToVar(New String(sQDBIInt.LastRunTime), 0))
                    ' The eight day flags are written into DowFlag(0) to DowFlag(7), so the
                    ' DowFlag array on locObj must already have at least eight elements, or the
                    ' indexing throws and is reported by the Catch.
                    locObj.DowFlag(0) = HPStrToVBStr(New String(sQDBIInt.DowFlag_1))
                    locObj.DowFlag(1) = HPStrToVBStr(New String(sQDBIInt.DowFlag_2))
                    locObj.DowFlag(2) = HPStrToVBStr(New String(sQDBIInt.DowFlag_3))
                    locObj.DowFlag(3) = HPStrToVBStr(New String(sQDBIInt.DowFlag_4))
                    locObj.DowFlag(4) = HPStrToVBStr(New String(sQDBIInt.DowFlag_5))
                    locObj.DowFlag(5) = HPStrToVBStr(New String(sQDBIInt.DowFlag_6))
                    locObj.DowFlag(6) = HPStrToVBStr(New String(sQDBIInt.DowFlag_7))
                    locObj.DowFlag(7) = HPStrToVBStr(New String(sQDBIInt.DowFlag_8))
                    locObj.StartTime = CInt(HPUnsignedNumToVar(New String(sQDBIInt.StartTime), 0))
                    locObj.EndTime = CInt(HPUnsignedNumToVar(New String(sQDBIInt.EndTime), 0))
                Else
                    ' Any format name other than QDBI, including an unrecognised one, reads the
                    ' 776-byte HP layout, and the parse result is stored in sHPInt.
                    sHPInt = sHPInt.FromString(str)
                    locObj.MiAppId = HPStrToVBStr(New String(sHPInt.MiAppId))
                    locObj.MiModId = HPStrToVBStr(New String(sHPInt.MiModId))
                    ' Unlike the QDBI branch, AppId has its own field in this layout and is read
                    ' from it.
                    locObj.AppId = HPStrToVBStr(New String(sHPInt.AppId))
                    locObj.AuditId = HPStrToVBStr(New String(sHPInt.AuditId))
                    ' This layout's 4-byte date, time and count fields go through COMPToVBDate and
                    ' COMPToVar instead of the HPUnsignedNum helpers.
                    locObj.AuditDate = COMPToVBDate(New String(sHPInt.AuditDate))
                    locObj.AuditTime = CInt(COMPToVar(New String(sHPInt.AuditTime), 0))
                    locObj.Desc = HPStrToVBStr(New String(sHPInt.Desc))
                    locObj.Abbr = HPStrToVBStr(New String(sHPInt.Abbr))
                    locObj.Kind = HPStrToVBStr(New String(sHPInt.Kind))
                    locObj.Target = HPStrToVBStr(New String(sHPInt.Target))
                    locObj.Command = HPStrToVBStr(New String(sHPInt.Command))
                    locObj.Caption = HPStrToVBStr(New String(sHPInt.Caption))
                    locObj.PictureFile = HPStrToVBStr(New String(sHPInt.PictureFile))
                    locObj.ServerId = HPStrToVBStr(New String(sHPInt.ServerId))
                    locObj.Port = HPStrToVBStr(New String(sHPInt.Port))
                    locObj.AppServerId = HPStrToVBStr(New String(sHPInt.AppServerId))
                    locObj.BaseModId = HPStrToVBStr(New String(sHPInt.BaseModId))
                    locObj.ModOption = HPStrToVBStr(New String(sHPInt.ModOption))
                    locObj.EnabledFlag = HPStrToVBStr(New String(sHPInt.EnabledFlag))
                    locObj.AccessFlag = HPStrToVBStr(New String(sHPInt.AccessFlag))
                    locObj.LaunchType = HPStrToVBStr(New String(sHPInt.LaunchType))
                    locObj.MaxRunning = HPStrToVBStr(New String(sHPInt.MaxRunning))
                    locObj.MiscRfu = HPStrToVBStr(New String(sHPInt.MiscRfu))
                    locObj.Rfu50 = HPStrToVBStr(New String(sHPInt.Rfu50))
                    locObj.RunCount = CInt(COMPToVar(New String(sHPInt.RunCount), 0))
                    locObj.LastRunDate = COMPToVBDate(New String(sHPInt.LastRunDate))
                    locObj.LastRunTime = CInt(COMPToVar(New String(sHPInt.LastRunTime), 0))
                    locObj.DowFlag(0) = HPStrToVBStr(New String(sHPInt.DowFlag_1))
                    locObj.DowFlag(1) = HPStrToVBStr(New String(sHPInt.DowFlag_2))
                    locObj.DowFlag(2) = HPStrToVBStr(New String(sHPInt.DowFlag_3))
                    locObj.DowFlag(3) = HPStrToVBStr(New String(sHPInt.DowFlag_4))
                    locObj.DowFlag(4) = HPStrToVBStr(New String(sHPInt.DowFlag_5))
                    locObj.DowFlag(5) = HPStrToVBStr(New String(sHPInt.DowFlag_6))
                    locObj.DowFlag(6) = HPStrToVBStr(New String(sHPInt.DowFlag_7))
                    locObj.DowFlag(7) = HPStrToVBStr(New String(sHPInt.DowFlag_8))
                    locObj.StartTime = CInt(COMPToVar(New String(sHPInt.StartTime), 0))
                    locObj.EndTime = CInt(COMPToVar(New String(sHPInt.EndTime), 0))
                End If
                ' D_MODULE is a structure, so the caller receives its own copy of the decoded
                ' value.
                FromString = locObj
            Catch ex As Exception
                ' Any failure here is shown again and wrapped in a new ApplicationException,
                ' including one already raised and shown by HPStruct.FromString. The final message
                ' therefore contains the earlier message as text.
                MsgBox("Error in Public FromString.  Class>SYSCTL and structure>D_MODULE." + _
                        "  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                Throw New System.ApplicationException("Error in Public FromString.  Class>SYSCTL and structure>D_MODULE." + _
                        "  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
            End Try
        End Function
#End Region

        ''' <summary>
        ''' Serializes this instance rather than obj. The obj argument is never read, and the work
        ''' is handed to the AsString overload that takes the format name.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return Me.AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Returns a new D_MODULE boxed as IMasterfileRetriever. Because D_MODULE is a structure,
        ''' the caller gets a boxed copy that is independent of Me.
        ''' </summary>
        Public Function StringToObject(str As String, DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return Me.FromString(str, DataFormatString)
        End Function

    End Structure

#End Region
End Class
