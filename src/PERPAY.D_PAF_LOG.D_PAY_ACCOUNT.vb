' Turns fixed-width text records into D_PAF_LOG values in one of two layouts chosen by a format
' name: QDBI, or the HP layout for any other name. Each layout is a private structure whose Char
' arrays marshal as fixed-width fields. Its FromString pads the text, copies it into unmanaged
' memory as ANSI bytes and reads it back as the structure, and its AsString goes the other way.
' The public FromString then converts each raw field through QSSHPNET helpers into a new
' D_PAF_LOG, and StringToObject exposes this through IMasterfileRetriever. D_PAY_ACCOUNT is a flat
' set of typed account fields plus Tag, ExtraData and IsDirty.
Imports System.Runtime.InteropServices
Imports System.Text

Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY
	Partial Public Structure D_PAF_LOG
		Implements IMasterfileRetriever
        ''' <summary>
        ''' Builds a new value rather than changing Me, so callers must use the returned result. The
        ''' format name is trimmed and upper-cased first, so " qdbi" selects the QDBI layout, and
        ''' every other name falls through to the HP layout.
        ''' </summary>
        Public Function FromString(str As String, DataFormatString As String) As D_PAF_LOG
            Try
                ' The argument only selects the one-parameter constructor. The conversions below
                ' write into rv, never into Me.
                Dim rv As New D_PAF_LOG(Nothing)
                Select Case Trim(UCase(DataFormatString))
                    ' The QDBI layout is 314 characters wide: 3+9+4+6+8+8+1+1+2, then twelve
                    ' 20-character values, then four 8-character audit fields.
                    Case "QDBI"
                        ' The parsed raw record is stored in the shared field, so it stays there
                        ' until the next QDBI parse replaces it, and all instances see the same
                        ' copy.
                        sQDBIInt = sQDBIInt.FromString(str)
                        ' Both DiNo and DiSsn are read from the same 3-character raw DiNo field,
                        ' since the QDBI layout has no DiSsn column.
                        rv.DiNo = QSSHPNET.DeflateString(sQDBIInt.DiNo, 2, "0", true)
                        rv.DiSsn = QSSHPNET.DeflateString(sQDBIInt.DiNo, 2, "0", true)
                        rv.Ssn = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.Ssn, 0)
                        rv.PafCode = QSSHPNET.HPStrToVBStr(sQDBIInt.PafCode)
                        rv.Position = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.Position, 0)
                        ' In this layout the dates are 8 characters wide and go through
                        ' HPUnsignedNumToVBDate, not the COMP converters used in the HP branch.
                        rv.EffectiveDate = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.EffectiveDate)
                        rv.BoardDate = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.BoardDate)
                        rv.BaPrintFlag = QSSHPNET.HPStrToVBStr(sQDBIInt.BaPrintFlag)
                        rv.AfPrintFlag = QSSHPNET.HPStrToVBStr(sQDBIInt.AfPrintFlag)
                        rv.Source = QSSHPNET.HPStrToVBStr(sQDBIInt.Source)
                        ' QDBI supplies twelve values and fills FieldValue indexes 0 to 11. The HP
                        ' branch below fills only 0 to 5.
                        rv.FieldValue(0) = QSSHPNET.HPStrToVBStr(sQDBIInt.FieldValue_1)
                        rv.FieldValue(1) = QSSHPNET.HPStrToVBStr(sQDBIInt.FieldValue_2)
                        rv.FieldValue(2) = QSSHPNET.HPStrToVBStr(sQDBIInt.FieldValue_3)
                        rv.FieldValue(3) = QSSHPNET.HPStrToVBStr(sQDBIInt.FieldValue_4)
                        rv.FieldValue(4) = QSSHPNET.HPStrToVBStr(sQDBIInt.FieldValue_5)
                        rv.FieldValue(5) = QSSHPNET.HPStrToVBStr(sQDBIInt.FieldValue_6)
                        rv.FieldValue(6) = QSSHPNET.HPStrToVBStr(sQDBIInt.FieldValue_7)
                        rv.FieldValue(7) = QSSHPNET.HPStrToVBStr(sQDBIInt.FieldValue_8)
                        rv.FieldValue(8) = QSSHPNET.HPStrToVBStr(sQDBIInt.FieldValue_9)
                        rv.FieldValue(9) = QSSHPNET.HPStrToVBStr(sQDBIInt.FieldValue_10)
                        rv.FieldValue(10) = QSSHPNET.HPStrToVBStr(sQDBIInt.FieldValue_11)
                        rv.FieldValue(11) = QSSHPNET.HPStrToVBStr(sQDBIInt.FieldValue_12)
                        rv.RefNo = QSSHPNET.HPStrToVBStr(sQDBIInt.RefNo)
                        rv.AuditId = QSSHPNET.HPStrToVBStr(sQDBIInt.AuditId)
                        rv.AuditDate = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.AuditDate)
                        rv.AuditTime = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.AuditTime, 0)
                    ' The HP layout is 176 characters wide. Unlike QDBI, it carries separate DiNo,
                    ' DiSsn and Filler fields and uses 4-character binary dates and time.
                    Case Else
                        ' This also overwrites shared state, this time the HP raw record, which
                        ' stays in place after the call returns.
                        sHPInt = sHPInt.FromString(str)
                        rv.DiNo = QSSHPNET.HPStrToVBStr(sHPInt.DiNo)
                        rv.DiSsn = QSSHPNET.HPStrToVBStr(sHPInt.DiSsn)
                        rv.Filler = QSSHPNET.HPUnsignedNumToVar(sHPInt.Filler, 0)
                        rv.Ssn = QSSHPNET.HPUnsignedNumToVar(sHPInt.Ssn, 0)
                        rv.PafCode = QSSHPNET.HPStrToVBStr(sHPInt.PafCode)
                        rv.Position = QSSHPNET.HPUnsignedNumToVar(sHPInt.Position, 0)
                        ' The 4-character EffectiveDate, BoardDate and AuditDate fields go through
                        ' COMPToVBDate.
                        rv.EffectiveDate = QSSHPNET.COMPToVBDate(sHPInt.EffectiveDate)
                        rv.BoardDate = QSSHPNET.COMPToVBDate(sHPInt.BoardDate)
                        rv.BaPrintFlag = QSSHPNET.HPStrToVBStr(sHPInt.BaPrintFlag)
                        rv.AfPrintFlag = QSSHPNET.HPStrToVBStr(sHPInt.AfPrintFlag)
                        rv.Source = QSSHPNET.HPStrToVBStr(sHPInt.Source)
                        rv.FieldValue(0) = QSSHPNET.HPStrToVBStr(sHPInt.FieldValue_1)
                        rv.FieldValue(1) = QSSHPNET.HPStrToVBStr(sHPInt.FieldValue_2)
                        rv.FieldValue(2) = QSSHPNET.HPStrToVBStr(sHPInt.FieldValue_3)
                        rv.FieldValue(3) = QSSHPNET.HPStrToVBStr(sHPInt.FieldValue_4)
                        rv.FieldValue(4) = QSSHPNET.HPStrToVBStr(sHPInt.FieldValue_5)
                        rv.FieldValue(5) = QSSHPNET.HPStrToVBStr(sHPInt.FieldValue_6)
                        rv.RefNo = QSSHPNET.HPStrToVBStr(sHPInt.RefNo)
                        rv.AuditId = QSSHPNET.HPStrToVBStr(sHPInt.AuditId)
                        rv.AuditDate = QSSHPNET.COMPToVBDate(sHPInt.AuditDate)
                        ' AuditTime is the only field here read with COMPToVar. The QDBI branch
                        ' reads its time field with HPUnsignedNumToVar.
                        rv.AuditTime = QSSHPNET.COMPToVar(sHPInt.AuditTime, 0)
                End Select
                ' Entries of rv that the chosen branch never assigned, such as Filler under QDBI
                ' or FieldValue(6) onward under HP, keep whatever the constructor left.
                Return rv
            Catch ex As Exception
                ' The error is shown in a message box before it is rethrown, so a non-interactive
                ' caller still blocks on the dialog. The new exception carries the original
                ' message and stack only as text.
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>D_PAF_LOG.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>D_PAF_LOG.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
            End Try
        End Function
        ''' <summary>
        ''' The HP record layout. The fields marshal in declaration order, so their order and
        ''' SizeConst widths fix every byte offset. The trailing comments give each field's type in
        ''' the external record.
        ''' </summary>
        Private Structure HPStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DiNo() As Char ' CHAR(2)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DiSsn() As Char ' CHAR(2)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Filler() As Char ' CHAR(1)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend Ssn() As Char ' CHAR(9)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PafCode() As Char ' CHAR(4)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend Position() As Char ' FIXED(6)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend EffectiveDate() As Char ' COMPDATE(Y2)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BoardDate() As Char ' COMPDATE(Y2)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BaPrintFlag() As Char ' CHAR(1)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AfPrintFlag() As Char ' CHAR(1)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Source() As Char ' CHAR(2)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Friend FieldValue_1() As Char ' ARRAY OF CHAR(20)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Friend FieldValue_2() As Char ' ARRAY OF CHAR(20)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Friend FieldValue_3() As Char ' ARRAY OF CHAR(20)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Friend FieldValue_4() As Char ' ARRAY OF CHAR(20)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Friend FieldValue_5() As Char ' ARRAY OF CHAR(20)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Friend FieldValue_6() As Char ' ARRAY OF CHAR(20)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend RefNo() As Char ' CHAR(8)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditId() As Char ' CHAR(4)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditDate() As Char ' COMPDATE(Y2)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditTime() As Char ' COMP(4)
            ''' <summary>
            ''' Serializes the structure to a string of exactly Marshal.SizeOf characters by copying
            ''' it through a temporary unmanaged buffer.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    ' The size comes from the type layout, so it is the same for every instance
                    ' and does not depend on which arrays are set.
                    Dim structSize As Integer = Marshal.SizeOf(Me)
                    Dim byteArray(Marshal.SizeOf(Me) - 1) As Byte
                    Dim myBuff As IntPtr = Marshal.AllocHGlobal(structSize)
                    Try
                        Marshal.StructureToPtr(Me, myBuff, True)        'copy struct data to allocated memory (from HP class to unmanaged memory)
                        ' Every byte of the struct is copied, padding characters included, so the
                        ' string keeps field offsets intact.
                        Marshal.Copy(myBuff, byteArray, 0, structSize)    'Copy data from unmanaged memory to managed memory (byte array)
                    Finally
                        ' This is in Finally so the unmanaged buffer is released even when the
                        ' copy throws.
                        Marshal.FreeHGlobal(myBuff)     'release unmanaged data
                    End Try
                    Return ByteArrayToString(byteArray)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>D_PAF_LOG.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>D_PAF_LOG.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' PtrToStructure reads the full struct size from the buffer whatever the string length
            ''' is. A shorter string is first padded with spaces to the record length.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    Dim structSize As Integer = Marshal.SizeOf(Me)
                    ' The text is padded to the record length before the copy. For example, a
                    ' 100-character string gains 76 trailing spaces for this 176-character layout.
                    ' A longer string is copied whole, and only its first structSize bytes are
                    ' read.
                    Dim buffer As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(structSize)))  'do not use Marshal.StringToHGlobalAuto 
                    ' PtrToStructure reads structSize bytes from the buffer and allocates new Char
                    ' arrays, so dest does not depend on the buffer after this line.
                    Dim dest As HPStruct = CType(Marshal.PtrToStructure(buffer, Me.GetType), HPStruct)  'copy buffer memory to internal copy
                    ' Unlike AsString, this free is not in a Finally block, so it runs only when
                    ' the read above succeeds.
                    Marshal.FreeHGlobal(buffer)     'deallocate the buffer memory
                    Return dest
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>D_PAF_LOG.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>D_PAF_LOG.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Maps each byte to one character with Chr, which keeps the string length equal to the
            ''' byte count. A Nothing array instead yields a string of spaces as long as the record.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    Dim structSize As Integer = Marshal.SizeOf(sHPInt)
                    ' The size here is taken from the shared HP instance, and Marshal.SizeOf
                    ' depends only on its type layout.
                    If byteArray Is Nothing Then Return New String(CChar(Space(1)), structSize)  ' make a temporary string of the required size
                    Dim sb As New StringBuilder
                    For Each MyByte As Byte In byteArray
                        sb.Append(Chr(MyByte))
                    Next
                    Return sb.ToString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>D_PAF_LOG.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>D_PAF_LOG.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Encodes the string as UTF-16 through UnicodeEncoding, giving two bytes per
            ''' character. That is a different width from the one-byte ANSI form used by FromString.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim encoding As New UnicodeEncoding
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>D_PAF_LOG.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>D_PAF_LOG.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function
        End Structure
        ''' <summary>
        ''' The QDBI record layout. The widths here differ from HPStruct, with 8-character dates and
        ''' audit fields and twelve field values. Field order again fixes every offset.
        ''' </summary>
        Private Structure QDBIStruct
            ''' <summary>
            ''' DiNo is marshaled 3 characters wide, so every later QDBI field starts one position
            ''' after where a 2-character DiNo would put it.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend DiNo() As Char ' CHAR(2)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend Ssn() As Char ' CHAR(9)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PafCode() As Char ' CHAR(4)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend Position() As Char ' FIXED(6)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EffectiveDate() As Char ' COMPDATE(Y2)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend BoardDate() As Char ' COMPDATE(Y2)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BaPrintFlag() As Char ' CHAR(1)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AfPrintFlag() As Char ' CHAR(1)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Source() As Char ' CHAR(2)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Friend FieldValue_1() As Char ' ARRAY OF CHAR(20)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Friend FieldValue_2() As Char ' ARRAY OF CHAR(20)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Friend FieldValue_3() As Char ' ARRAY OF CHAR(20)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Friend FieldValue_4() As Char ' ARRAY OF CHAR(20)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Friend FieldValue_5() As Char ' ARRAY OF CHAR(20)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Friend FieldValue_6() As Char ' ARRAY OF CHAR(20)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Friend FieldValue_7() As Char ' ARRAY OF CHAR(20)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Friend FieldValue_8() As Char ' ARRAY OF CHAR(20)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Friend FieldValue_9() As Char ' ARRAY OF CHAR(20)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Friend FieldValue_10() As Char ' ARRAY OF CHAR(20)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Friend FieldValue_11() As Char ' ARRAY OF CHAR(20)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Friend FieldValue_12() As Char ' ARRAY OF CHAR(20)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend RefNo() As Char ' CHAR(8)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditId() As Char ' CHAR(8)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditDate() As Char ' COMPDATE(Y2)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditTime() As Char ' COMP(8)
            ''' <summary>
            ''' Same unmanaged round trip as HPStruct.AsString, producing a 314-character string for
            ''' this layout.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim structSize As Integer = Marshal.SizeOf(Me)
                    Dim byteArray(Marshal.SizeOf(Me) - 1) As Byte
                    Dim myBuff As IntPtr = Marshal.AllocHGlobal(structSize)
                    Try
                        Marshal.StructureToPtr(Me, myBuff, True)        'copy struct data to allocated memory (unmanaged memory)
                        Marshal.Copy(myBuff, byteArray, 0, structSize)    'Copy data from unmanaged memory to managed memory (byte array)
                    Finally
                        Marshal.FreeHGlobal(myBuff)     'release unmanaged data
                    End Try
                    Return ByteArrayToString(byteArray)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>D_PAF_LOG.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>D_PAF_LOG.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Pads the string to the 314-character QDBI length and reads it back as a QDBIStruct,
            ''' following the same steps and ownership of the buffer as the HP version.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim structSize As Integer = Marshal.SizeOf(Me)
                    Dim buffer As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(structSize)))  'do not use Marshal.StringToHGlobalAuto 
                    Dim dest As QDBIStruct = CType(Marshal.PtrToStructure(buffer, Me.GetType), QDBIStruct)  'copy buffer memory to internal copy
                    Marshal.FreeHGlobal(buffer)     'deallocate the buffer memory
                    Return dest
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>D_PAF_LOG.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>D_PAF_LOG.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' The size comes from the shared QDBI instance. A Nothing array gives 314 spaces, and
            ''' any other array gives one character per byte.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    Dim structSize As Integer = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then Return New String(CChar(Space(1)), structSize)  ' make a temporary string of the required size
                    Dim sb As New StringBuilder
                    For Each MyByte As Byte In byteArray
                        sb.Append(Chr(MyByte))
                    Next
                    Return sb.ToString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>D_PAF_LOG.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>D_PAF_LOG.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' This is the same UTF-16 encoding as the HP helper, two bytes per character.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim encoding As New UnicodeEncoding
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>D_PAF_LOG.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>D_PAF_LOG.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function
        End Structure
        ''' <summary>
        ''' Serializes through AsString with the given format name.
        ''' </summary>
        Public Function ObjectToString(obj As IMasterfileRetriever, DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function
        ''' <summary>
        ''' Parses str through the public FromString above and returns the new record boxed as
        ''' IMasterfileRetriever. Parse failures surface as the ApplicationException thrown there.
        ''' </summary>
        Public Function StringToObject(str As String, DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return CType(Me.FromString(str, DataFormatString), IMasterfileRetriever)
        End Function
    End Structure
    Partial Public Structure D_PAY_ACCOUNT
        Implements IMasterfileRetriever
        ''' <summary>
        ''' This is set only by the one-argument constructor. A default D_PAY_ACCOUNT has Tag equal
        ''' to Nothing.
        ''' </summary>
        Public Tag as Object
        ''' <summary>
        ''' This dictionary is likewise created only by New(dummy), so a default instance has
        ''' ExtraData as Nothing until that constructor is used.
        ''' </summary>
        Public ExtraData As Dictionary(Of String, Object)
        ''' <summary>
        ''' Nothing in this code sets or reads this flag. Code that changes fields would have to
        ''' maintain it.
        ''' </summary>
        Public IsDirty As Boolean
        ''' <summary>
        ''' The trailing comments give the width and type of each field in the external record. The
        ''' .NET types differ from them, as in this 3-character string here.
        ''' </summary>
        Public PpaDiSsn As String ' CHAR(3)
        ''' <summary>
        ''' This is declared Integer while its comment gives CHAR(1), so any text value must be
        ''' numeric to fit.
        ''' </summary>
        Public PpaSsn0 as Integer ' CHAR(1)
        Public PpaSsn as Integer ' CHAR(9)
        Public PpaYrNo As String ' CHAR(2)
        Public PpaSeqNo as Integer ' FIXED(2)
        Public PpaAcctSeqNo as Integer ' FIXED(2)
        Public PpaAuditDate As Date ' COMPDATE(Y2)
        Public PpaAuditTime as Integer ' COMP(4)
        Public PpaAuditId As String ' CHAR(4)
        Public PpaAcctclass As String ' CHAR(1)
        ''' <summary>
        ''' FIXED(p,s) columns are held as Double, so decimal values such as percentages may not
        ''' round-trip exactly.
        ''' </summary>
        Public PpaPercent as Double ' FIXED(6,6)
        Public PpaUnits as Double ' FIXED(5,3)
        Public PpaFtdPaid as Double ' FIXED(8,2)
        Public PpaFtdUnits as Double ' FIXED(5,3)
        Public PpaActive As String ' CHAR(1)
        Public PpaType As String ' CHAR(1)
        Public PpaSui As String ' CHAR(1)
        Public PpaBen As String ' CHAR(1)
        Public PpaFicaGroup As String ' CHAR(1)
        Public PpaAdj As String ' CHAR(1)
        Public PpaTwin As String ' CHAR(1)
        Public PpaSource As String ' CHAR(2)
        Public PpaMf As String ' CHAR(5)
        ''' <summary>
        ''' Shared across all instances, so every parse through this layout replaces the same stored
        ''' record. Marshal.SizeOf on it depends only on the type, even while its arrays are
        ''' Nothing.
        ''' </summary>
        Private Shared sHPInt As HPStruct = Nothing
        ''' <summary>
        ''' Shared QDBI counterpart of sHPInt, overwritten by each QDBI parse and used for the
        ''' layout size in ByteArrayToString.
        ''' </summary>
        Private Shared sQDBIInt As QDBIStruct = Nothing
        ''' <summary>
        ''' Visual Basic structures cannot declare a parameterless Sub New, so this takes an unused
        ''' argument. Calling New D_PAY_ACCOUNT(Nothing) is what creates Tag and ExtraData.
        ''' </summary>
        Public Sub New(dummy As String)
            Tag = New Object()
            ExtraData = New Dictionary(Of String, Object)
        End Sub

    End Structure
End Class
