Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetShared
Imports System.Runtime.InteropServices

Partial Public Class GLDSYS
    Partial Public Structure D_REQ_CHG_LOG
        Implements IMasterfileRetriever

        ''' <summary>
        ''' Decodes one fixed-width record into a new D_REQ_CHG_LOG. The format name is trimmed and
        ''' upper-cased, so "qdbi" and " QDBI " both pick the 189-character QDBI layout. Every other
        ''' name falls to Case Else and the 136-character HP layout. Each branch first fills its
        ''' layout buffer from str and then converts field by field. That lets the two layouts
        ''' differ in width and encoding while filling the same public fields.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_REQ_CHG_LOG

            Try

                ' Results go into a fresh value rather than into Me's Rqch fields.
                Dim obj As New D_REQ_CHG_LOG(Nothing)
                ' Trim(UCase(...)) makes the match ignore case and leading or trailing spaces.
                Select Case Trim(UCase(DataFormatString))

                    Case "QDBI"
                        ' The sQDBIInt field is overwritten with the decoded record before any
                        ' field is read, so nothing from an earlier call leaks into this result.
                        ' After the call it still holds this record.
                        sQDBIInt = sQDBIInt.FromString(str)
                        ' The QDBI district field is three characters wide against two in the HP
                        ' layout. It goes through DeflateString with 2, "0" and True, not the
                        ' plain HPStrToVBStr used by the HP branch.
                        obj.RqchDiNo = QSSHPNET.DeflateString(sQDBIInt.RqchDiNo, 2, "0", True)
                        ' The year field is four characters here and two in the HP layout. It is
                        ' converted by QDBIYearToVBStr with "XX" instead of being copied as text.
                        obj.RqchYrNo = QSSHPNET.QDBIYearToVBStr(sQDBIInt.RqchYrNo, "XX")
                        obj.RqchPrNo = QSSHPNET.HPStrToVBStr(sQDBIInt.RqchPrNo)
                        obj.RqchSeries = QSSHPNET.HPStrToVBStr(sQDBIInt.RqchSeries)
                        obj.RqchSeq = QSSHPNET.HPStrToVBStr(sQDBIInt.RqchSeq)
                        obj.RqchSuffix = QSSHPNET.HPStrToVBStr(sQDBIInt.RqchSuffix)
                        obj.RqchChgSeq = QSSHPNET.HPStrToVBStr(sQDBIInt.RqchChgSeq)
                        obj.RqchChgType = QSSHPNET.HPStrToVBStr(sQDBIInt.RqchChgType)
                        obj.RqchItemNo = QSSHPNET.HPStrToVBStr(sQDBIInt.RqchItemNo)
                        obj.RqchLineNo = QSSHPNET.HPStrToVBStr(sQDBIInt.RqchLineNo)
                        obj.RqchFromVal = QSSHPNET.HPStrToVBStr(sQDBIInt.RqchFromVal)
                        obj.RqchToVal = QSSHPNET.HPStrToVBStr(sQDBIInt.RqchToVal)
                        obj.RqchChgUser = QSSHPNET.HPStrToVBStr(sQDBIInt.RqchChgUser)
                        ' The QDBI audit date is an eight-character field read with
                        ' HPUnsignedNumToVBDate. The HP branch decodes a four-character field with
                        ' COMPToVBDate, so the same RqchAuditDate comes from two different
                        ' encodings.
                        obj.RqchAuditDate = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.RqchAuditDate)
                        ' The time is converted with HPUnsignedNumToVar and a 0 argument, while
                        ' the HP branch uses COMPToVar.
                        obj.RqchAuditTime = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.RqchAuditTime, 0)
                        obj.RqchAuditId = QSSHPNET.HPStrToVBStr(sQDBIInt.RqchAuditId)

                    Case Else
                        ' Case Else covers every name that is not QDBI, so an empty or unknown
                        ' format name is decoded as an HP record.
                        sHPInt = sHPInt.FromString(str)
                        obj.RqchDiNo = QSSHPNET.HPStrToVBStr(sHPInt.RqchDiNo)
                        obj.RqchYrNo = QSSHPNET.HPStrToVBStr(sHPInt.RqchYrNo)
                        obj.RqchPrNo = QSSHPNET.HPStrToVBStr(sHPInt.RqchPrNo)
                        ' RqchZero is assigned only in this branch; the QDBI branch never sets it.
                        obj.RqchZero = QSSHPNET.HPStrToVBStr(sHPInt.RqchZero)
                        obj.RqchSeries = QSSHPNET.HPStrToVBStr(sHPInt.RqchSeries)
                        obj.RqchSeq = QSSHPNET.HPStrToVBStr(sHPInt.RqchSeq)
                        obj.RqchSuffix = QSSHPNET.HPStrToVBStr(sHPInt.RqchSuffix)
                        obj.RqchChgSeq = QSSHPNET.HPStrToVBStr(sHPInt.RqchChgSeq)
                        obj.RqchChgType = QSSHPNET.HPStrToVBStr(sHPInt.RqchChgType)
                        obj.RqchItemNo = QSSHPNET.HPStrToVBStr(sHPInt.RqchItemNo)
                        obj.RqchLineNo = QSSHPNET.HPStrToVBStr(sHPInt.RqchLineNo)
                        obj.RqchFromVal = QSSHPNET.HPStrToVBStr(sHPInt.RqchFromVal)
                        obj.RqchToVal = QSSHPNET.HPStrToVBStr(sHPInt.RqchToVal)
                        obj.RqchChgUser = QSSHPNET.HPStrToVBStr(sHPInt.RqchChgUser)
                        ' In the HP layout the audit date takes four characters in encoded form,
                        ' decoded here rather than read as date text.
                        obj.RqchAuditDate = QSSHPNET.COMPToVBDate(sHPInt.RqchAuditDate)
                        obj.RqchAuditTime = QSSHPNET.COMPToVar(sHPInt.RqchAuditTime, 0)
                        obj.RqchAuditId = QSSHPNET.HPStrToVBStr(sHPInt.RqchAuditId)

                End Select

                Return obj

            Catch ex As Exception

                ' The error is shown in a message box and then rethrown as an ApplicationException
                ' whose text carries the original message and stack trace. The original exception
                ' is not attached as InnerException, so callers get only the text.
                MsgBox("Error in Public FromString.  Class>GLDSYS and structure>D_REQ_CHG_LOG.  " &
                       "message>" & ex.Message.ToString() &
                       "<stacktrace>" & ex.StackTrace.ToString())
                Throw New ApplicationException("Error in Public FromString.  Class>GLDSYS and structure>D_REQ_CHG_LOG.  " &
                       "message>" & ex.Message.ToString() &
                       "<stacktrace>" & ex.StackTrace.ToString())

            End Try

        End Function

        ''' <summary>
        ''' The obj argument is not read; the record always comes from this instance, through
        ''' AsString with the same format name.
        ''' </summary>
        Public Function ObjectToString(obj As IMasterfileRetriever, DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString

            Return AsString(DataFormatString)

        End Function

        ''' <summary>
        ''' Returns the value FromString builds from str, typed as the interface.
        ''' </summary>
        Public Function StringToObject(str As String, DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

        ''' <summary>
        ''' HP layout of one change-log record: seventeen fields in fixed order at fixed offsets,
        ''' widths 2+2+6+2+2+2+2+4+6+4+4+40+40+8+4+4+4, giving 136 characters. Structures default to
        ''' sequential layout with ANSI characters, so each Char takes one byte. Reordering or
        ''' resizing a field shifts every later one.
        ''' </summary>
        Private Structure HPStruct

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend RqchDiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend RqchYrNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
            Friend RqchPrNo() As Char
            ''' <summary>
            ''' These two characters have no counterpart in QDBIStruct, yet they still count toward
            ''' every later offset here.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend RqchZero() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend RqchSeries() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend RqchSeq() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend RqchSuffix() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend RqchChgSeq() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
            Friend RqchChgType() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend RqchItemNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend RqchLineNo() As Char
            ''' <summary>
            ''' The before and after values get 40 characters each here against 60 in the QDBI
            ''' layout.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=40)>
            Friend RqchFromVal() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=40)>
            Friend RqchToVal() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend RqchChgUser() As Char
            ''' <summary>
            ''' Holds the audit date in the encoded form that COMPToVBDate decodes, which is why
            ''' four characters are enough.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend RqchAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend RqchAuditTime() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend RqchAuditId() As Char

            ''' <summary>
            ''' Copies the struct into unmanaged memory in its marshaled layout, then copies those
            ''' bytes back out. Each byte becomes one character, so the result is exactly one record
            ''' long, 136 characters for this layout.
            ''' </summary>
            Friend Function AsString() As String

                Try

                    Dim sz As Integer
                    Dim byteArray() As Byte
                    Dim intPtr As IntPtr

                    sz = Marshal.SizeOf(Me)
                    ReDim byteArray(Marshal.SizeOf(Me) - 1)
                    ' The Finally frees the unmanaged block even when StructureToPtr or Copy
                    ' throws.
                    intPtr = Marshal.AllocHGlobal(sz)
                    Try
                        Marshal.StructureToPtr(Me, intPtr, True)
                        Marshal.Copy(intPtr, byteArray, 0, sz)
                    Finally
                        Marshal.FreeHGlobal(intPtr)
                    End Try

                    Return GLDSYS.D_REQ_CHG_LOG.HPStruct.ByteArrayToString(byteArray)

                Catch ex As Exception

                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>D_REQ_CHG_LOG.  " &
                           "message>" & ex.Message.ToString() &
                           "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>D_REQ_CHG_LOG.  " &
                           "message>" & ex.Message.ToString() &
                           "<stacktrace>" & ex.StackTrace.ToString())

                End Try

            End Function

            ''' <summary>
            ''' Reverse of AsString. str is padded with spaces to a full record, converted to ANSI
            ''' bytes at one per character, and read back field by field at the layout's offsets. A
            ''' shorter string yields space-filled trailing fields. Characters beyond the record
            ''' length are copied but never read.
            ''' </summary>
            Friend Function FromString(str As String) As HPStruct

                Try

                    Dim size As Integer = Marshal.SizeOf(Me)
                    ' A Nothing str is passed on unpadded, since PadRight cannot be called on it.
                    Dim p = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    Dim o = Marshal.PtrToStructure(p, Me.GetType())
                    ' If PtrToStructure returns Nothing, a default HPStruct with unset arrays is
                    ' returned.
                    Dim structObj = If(o Is Nothing, New HPStruct(), DirectCast(o, HPStruct))
                    ' The unmanaged copy is freed only after PtrToStructure has copied the fields
                    ' into managed arrays.
                    Marshal.FreeHGlobal(p)

                    Return structObj

                Catch ex As Exception

                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>D_REQ_CHG_LOG.  " &
                           "message>" & ex.Message.ToString() &
                           "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>D_REQ_CHG_LOG.  " &
                           "message>" & ex.Message.ToString() &
                           "<stacktrace>" & ex.StackTrace.ToString())

                End Try

            End Function

            ''' <summary>
            ''' Maps each byte to one character with Chr, so string length equals byte count and
            ''' field offsets are kept. Bytes above 127 follow Chr's current-code-page mapping. A
            ''' Nothing array yields spaces the length of one HP record, 136.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String

                Try

                    ' The blank-record length is measured from sHPInt, so it follows the HPStruct
                    ' layout.
                    Dim size As Integer = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        Return New String(CChar(Space(1)), size)
                    Else
                        Dim ret As New System.Text.StringBuilder()
                        For Each b In byteArray
                            ret.Append(Chr(b))
                        Next
                        Return ret.ToString()
                    End If

                Catch ex As Exception

                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>D_REQ_CHG_LOG.  " &
                           "message>" & ex.Message.ToString() &
                           "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>D_REQ_CHG_LOG.  " &
                           "message>" & ex.Message.ToString() &
                           "<stacktrace>" & ex.StackTrace.ToString())

                End Try

            End Function

            ''' <summary>
            ''' Encodes as UTF-16, two bytes per character, so its output is twice as long as the
            ''' one-byte-per-character form ByteArrayToString reads.
            ''' </summary>
            Private Shared Function StringToByteArray(str As String) As Byte()

                Try

                    Dim encoding As New System.Text.UnicodeEncoding()
                    Return encoding.GetBytes(str)

                Catch ex As Exception

                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>D_REQ_CHG_LOG.  " &
                           "message>" & ex.Message.ToString() &
                           "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>D_REQ_CHG_LOG.  " &
                           "message>" & ex.Message.ToString() &
                           "<stacktrace>" & ex.StackTrace.ToString())

                End Try

            End Function

        End Structure

        ''' <summary>
        ''' QDBI layout of the same record: sixteen fields, no RqchZero, widths
        ''' 3+4+6+2+2+2+4+6+4+4+60+60+8+8+8+8, giving 189 characters. The district, year, before and
        ''' after values, and the audit date, time and id fields are wider than in HPStruct, so
        ''' offsets differ from the first field on.
        ''' </summary>
        Private Structure QDBIStruct

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)>
            Friend RqchDiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend RqchYrNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
            Friend RqchPrNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend RqchSeries() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend RqchSeq() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend RqchSuffix() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend RqchChgSeq() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
            Friend RqchChgType() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend RqchItemNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend RqchLineNo() As Char
            ''' <summary>
            ''' Sixty characters each for the before and after values, against forty in HPStruct.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=60)>
            Friend RqchFromVal() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=60)>
            Friend RqchToVal() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend RqchChgUser() As Char
            ''' <summary>
            ''' Eight characters, read by HPUnsignedNumToVBDate, against four for the HP audit date.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend RqchAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend RqchAuditTime() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend RqchAuditId() As Char

            ''' <summary>
            ''' Uses the same marshal-and-copy steps as HPStruct.AsString, giving one 189-character
            ''' QDBI record.
            ''' </summary>
            Friend Function AsString() As String

                Try

                    Dim sz As Integer
                    Dim byteArray() As Byte
                    Dim intPtr As IntPtr

                    sz = Marshal.SizeOf(Me)
                    ReDim byteArray(Marshal.SizeOf(Me) - 1)
                    intPtr = Marshal.AllocHGlobal(sz)
                    Try
                        Marshal.StructureToPtr(Me, intPtr, True)
                        Marshal.Copy(intPtr, byteArray, 0, sz)
                    Finally
                        Marshal.FreeHGlobal(intPtr)
                    End Try

                    Return GLDSYS.D_REQ_CHG_LOG.QDBIStruct.ByteArrayToString(byteArray)

                Catch ex As Exception

                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>D_REQ_CHG_LOG.  " &
                           "message>" & ex.Message.ToString() &
                           "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>D_REQ_CHG_LOG.  " &
                           "message>" & ex.Message.ToString() &
                           "<stacktrace>" & ex.StackTrace.ToString())

                End Try

            End Function

            ''' <summary>
            ''' Uses the same padding and ANSI mapping as HPStruct.FromString, but pads to the QDBI
            ''' record length.
            ''' </summary>
            Friend Function FromString(str As String) As QDBIStruct

                Try

                    Dim size As Integer = Marshal.SizeOf(Me)
                    Dim p = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    Dim o = Marshal.PtrToStructure(p, Me.GetType())
                    Dim structObj = If(o Is Nothing, New QDBIStruct(), DirectCast(o, QDBIStruct))
                    Marshal.FreeHGlobal(p)

                    Return structObj

                Catch ex As Exception

                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>D_REQ_CHG_LOG.  " &
                           "message>" & ex.Message.ToString() &
                           "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>D_REQ_CHG_LOG.  " &
                           "message>" & ex.Message.ToString() &
                           "<stacktrace>" & ex.StackTrace.ToString())

                End Try

            End Function

            ''' <summary>
            ''' Uses the same one-character-per-byte mapping. A Nothing array gives 189 spaces, the
            ''' size measured from sQDBIInt.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String

                Try

                    Dim size As Integer = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        Return New String(CChar(Space(1)), size)
                    Else
                        Dim ret As New System.Text.StringBuilder()
                        For Each b In byteArray
                            ret.Append(Chr(b))
                        Next
                        Return ret.ToString()
                    End If

                Catch ex As Exception

                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>D_REQ_CHG_LOG.  " &
                           "message>" & ex.Message.ToString() &
                           "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>D_REQ_CHG_LOG.  " &
                           "message>" & ex.Message.ToString() &
                           "<stacktrace>" & ex.StackTrace.ToString())

                End Try

            End Function

            ''' <summary>
            ''' Uses the same UTF-16 encoding as the HPStruct version, two bytes per character.
            ''' </summary>
            Private Shared Function StringToByteArray(str As String) As Byte()

                Try

                    Dim encoding As New System.Text.UnicodeEncoding()
                    Return encoding.GetBytes(str)

                Catch ex As Exception

                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>D_REQ_CHG_LOG.  " &
                           "message>" & ex.Message.ToString() &
                           "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>D_REQ_CHG_LOG.  " &
                           "message>" & ex.Message.ToString() &
                           "<stacktrace>" & ex.StackTrace.ToString())

                End Try

            End Function

        End Structure

    End Structure

    Partial Public Structure D_REQ_COPY
        Implements IMasterfileRetriever

        ''' <summary>
        ''' Tag and ExtraData are created only by Sub New(dummy); a default D_REQ_COPY leaves both
        ''' as Nothing.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean

        ''' <summary>
        ''' AsString pads these four text fields to 2, 2, 6 and 6 characters and writes a Nothing
        ''' value as spaces.
        ''' </summary>
        Public RqcDist As String
        Public RqcYear As String
        Public RqcNo As String
        Public RqcReqNo As String
        ''' <summary>
        ''' Written as a four-character encoded value by VBDateToCOMP and read back with
        ''' COMPToVBDate.
        ''' </summary>
        Public RqcAuditDate As Date
        Public RqcAuditId As String
        ''' <summary>
        ''' Encoded into four characters through VarToCOMP and decoded with COMPToVar.
        ''' </summary>
        Public RqcAuditTime As Integer
        ''' <summary>
        ''' One buffer serves every D_REQ_COPY. AsString assigns each of its fields before reading
        ''' it, and FromString replaces it wholly, so after a call it holds that call's record.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        ''' <summary>
        ''' No method here stores a record in this buffer; it is only passed to Marshal.SizeOf, by
        ''' GetSize and by QDBIStruct.ByteArrayToString.
        ''' </summary>
        Private Shared sQDBIInt As New QDBIStruct

        ''' <summary>
        ''' The argument is ignored; calling this overload is what creates Tag and ExtraData.
        ''' </summary>
        Public Sub New(dummy As String)
            'have to init this object
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub
        ''' <summary>
        ''' Any name other than QDBI after trimming and upper-casing, an empty one included, returns
        ''' the HP record size of 28 characters.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer

            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    Return Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    ' The method names in these messages, GetSizeQDBI and GetSizeMPE, show which
                    ' branch failed.
                    MsgBox("Error in GetSizeQDBI.  Class>GLDSYS and structure>D_REQ_COPY.  " &
                       "message>" & ex.Message.ToString() &
                       "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>GLDSYS and structure>D_REQ_COPY.  " &
                       "message>" & ex.Message.ToString() &
                       "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            Else
                Try
                    Return Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>GLDSYS and structure>D_REQ_COPY.  " &
                       "message>" & ex.Message.ToString() &
                       "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>GLDSYS and structure>D_REQ_COPY.  " &
                       "message>" & ex.Message.ToString() &
                       "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End If

        End Function

    End Structure

End Class
