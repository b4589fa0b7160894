' Converts a D_EMP_COMMENT record to and from fixed-width text in two layouts. Any format name
' other than QDBI uses a 96-character layout, and QDBI uses a 100-character one. The public
' AsString fills one of two private marshaling structures, kept in the fields sHPInt and sQDBIInt,
' from the record's members through QSSHPNET conversion calls; that structure's own AsString then
' copies its bytes out as text. The public FromString goes the other way: the private FromString
' parses the text into a marshaling structure, the result is stored back in the field, and its
' slots are converted into a new record. ObjectToString and StringToObject expose this pair
' through IMasterfileRetriever.
Imports System
Imports System.Runtime.InteropServices
Imports System.Text
Imports LorroZo.TELTANORNetBase
Imports System.Data
Imports System.Data.OleDb

Partial Public Class PERPAY
Partial Public Structure D_EMP_COMMENT
    Implements IMasterfileRetriever
    ' <summary> Contains public properties in VB Types </summary>
    ' <summary> Contains structure for public variables in .NET COBOL COMP form </summary>
    Private Structure HPStruct
        ''' <summary>
        ''' Field widths add up to 96: 2+1+9 for the first SSN group, the same again for the second,
        ''' 2 for the type, 50 for the comment, then five 4-character fields. With no StructLayout
        ''' attribute the fields are marshaled in order and chars as one-byte ANSI, so a width in
        ''' characters is also a width in bytes; changing any SizeConst shifts every later field and
        ''' changes Marshal.SizeOf.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DiSsn() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Ssn0() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend Ssn() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DiSsn2() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Ssn02() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend Ssn2() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend CommentType() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Friend Comment() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend ComDate() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditId() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditDate() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditTime() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend SeqNo() As Char
        ' <summary> Converts structure contents to a string </summary>
        Friend Function AsString() As String
            Try
                ' For this layout the size is 96, so the buffer, the byte array and the resulting
                ' string all hold 96 elements.
                Dim tSize As Integer = Marshal.SizeOf(Me)
                Dim byteArray(Marshal.SizeOf(Me) - 1) As [Byte]
                Dim pTELTANORBuff As IntPtr = Marshal.AllocHGlobal(tSize)
                Try
                    ' StructureToPtr lays each char array into its fixed slot in the unmanaged
                    ' buffer, in declaration order.
                    Marshal.StructureToPtr(Me, pTELTANORBuff, True)
                    Marshal.Copy(pTELTANORBuff, byteArray, 0, tSize)
                Finally
                    ' Freeing in Finally releases the unmanaged buffer even when marshaling or
                    ' copying throws.
                    Marshal.FreeHGlobal(pTELTANORBuff)
                End Try
                ' The string has one character per byte, so a 96-byte record gives a 96-character
                ' string.
                AsString = ByteArrayToString(byteArray)
            Catch ex As Exception
                MsgBox("Error in Internal AsString.  Class>PERPAY and structure>D_EMP_COMMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>D_EMP_COMMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function
        ' <summary> Loads structure from a string </summary>
        Friend Function FromString(str As String) As HPStruct
            ' Pads a shorter str with spaces to 96 characters. StringToHGlobalAnsi converts it to ANSI
            ' bytes, and PtrToStructure reads only the first 96 bytes, so any characters beyond
            ' those are ignored.
            Try
                Dim tStructSize As Integer = Marshal.SizeOf(Me)
                Dim pTELTANORBuff As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(tStructSize)))
                Dim QSSHPStruct As HPStruct
                ' PtrToStructure builds a new HPStruct from the buffer and leaves Me unchanged, so
                ' a caller must keep the returned value, as the public FromString does by
                ' assigning it back to sHPInt.
                QSSHPStruct = Marshal.PtrToStructure(pTELTANORBuff, Me.GetType())
                Marshal.FreeHGlobal(pTELTANORBuff)
                FromString = QSSHPStruct
            Catch ex As Exception
                MsgBox("Error in Internal FromString.  Class>PERPAY and structure>D_EMP_COMMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>D_EMP_COMMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function
        ' <summary> Converts a byteArray to a string </summary>
        Private Shared Function ByteArrayToString(byteArray() As Byte) As String
            Try
                ' The size is taken from the shared field sHPInt because this method is Shared and
                ' has no instance of its own; it has the same layout, so the width is 96.
                Dim tStructSize As Integer = Marshal.SizeOf(sHPInt)
                If byteArray Is Nothing Then
                    ' When the array is null, a full-width string of spaces is returned instead of
                    ' an empty one, so callers still get a record of the expected length.
                    Return New String(Space(1), tStructSize)
                End If
                Dim tQQSSBuff As New StringBuilder
                For Each b As Byte In byteArray
                    ' Each byte becomes exactly one character through Chr, including zero bytes,
                    ' so the output length always equals the byte count.
                    tQQSSBuff.Append(Chr(b))
                Next
                Return (tQQSSBuff.ToString())
            Catch ex As Exception
                MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>D_EMP_COMMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>D_EMP_COMMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function
        ' <summary> Converts a string into a byteArray </summary>
        Private Shared Function StringToByteArray(str As String) As Byte()
            Try
                ' UnicodeEncoding writes two bytes per character, so "AB" gives four bytes, unlike
                ' the one-byte-per-character layout the structure uses.
                Dim ue As New UnicodeEncoding()
                Return ue.GetBytes(str)
            Catch ex As Exception
                MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>D_EMP_COMMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>D_EMP_COMMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function
    End Structure
    ' <summary> Contains structure for public variables in .NET COBOL QDBI form </summary>
    Private Structure QDBIStruct
        ''' <summary>
        ''' Field widths add up to 100: 3 for DiSsn, 9, 2, 50, four 8-character fields for the
        ''' dates, audit id and time, then 4. There is only one SSN group and no Ssn0 slot, and
        ''' DiSsn is one character wider than in the 96-character layout.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend DiSsn() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend Ssn() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend CommentType() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Friend Comment() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend ComDate() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditId() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditDate() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditTime() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend SeqNo() As Char
        ' <summary> Converts structure contents to a string </summary>
        Friend Function AsString() As String
            Try
                ' For this layout the size is 100, so the returned string has 100 characters.
                Dim tSize As Integer = Marshal.SizeOf(Me)
                Dim byteArray(Marshal.SizeOf(Me) - 1) As [Byte]
                Dim pTELTANORBuff As IntPtr = Marshal.AllocHGlobal(tSize)
                Try
                    Marshal.StructureToPtr(Me, pTELTANORBuff, True)
                    Marshal.Copy(pTELTANORBuff, byteArray, 0, tSize)
                Finally
                    Marshal.FreeHGlobal(pTELTANORBuff)
                End Try
                ' The byte-to-character mapping is the same as in HPStruct, so the bytes come out
                ' one for one.
                AsString = ByteArrayToString(byteArray)
            Catch ex As Exception
                MsgBox("Error in Internal AsString.  Class>PERPAY and structure>D_EMP_COMMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>D_EMP_COMMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function
        ' <summary> Loads structure from a string </summary>
        Friend Function FromString(str As String) As QDBIStruct
            ' Pads a shorter str with spaces to 100 characters. Only the first 100 bytes of the ANSI
            ' copy are read.
            Try
                ' The width is 100 here, so a shorter str is padded to 100 before the ANSI copy is
                ' made.
                Dim tStructSize As Integer = Marshal.SizeOf(Me)
                Dim pTELTANORBuff As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(tStructSize)))
                Dim QSSQDBIStruct As QDBIStruct
                ' As in HPStruct, a new value is returned and Me is not changed, so the caller
                ' assigns the result back to sQDBIInt.
                QSSQDBIStruct = Marshal.PtrToStructure(pTELTANORBuff, Me.GetType())
                Marshal.FreeHGlobal(pTELTANORBuff)
                FromString = QSSQDBIStruct
            Catch ex As Exception
                MsgBox("Error in Internal FromString.  Class>PERPAY and structure>D_EMP_COMMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>D_EMP_COMMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function
        ' <summary> Converts a byteArray to a string </summary>
        Private Shared Function ByteArrayToString(byteArray() As Byte) As String
            Try
                ' Sized from the shared sQDBIInt field, so a null array gives 100 spaces.
                Dim tStructSize As Integer = Marshal.SizeOf(sQDBIInt)
                If byteArray Is Nothing Then
                    Return New String(Space(1), tStructSize)
                End If
                Dim tQQSSBuff As New StringBuilder
                For Each b As Byte In byteArray
                    tQQSSBuff.Append(Chr(b))
                Next
                Return (tQQSSBuff.ToString())
            Catch ex As Exception
                MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>D_EMP_COMMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>D_EMP_COMMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function
        ' <summary> Converts a string into a byteArray </summary>
        Private Shared Function StringToByteArray(str As String) As Byte()
            Try
                Dim ue As New UnicodeEncoding()
                Return ue.GetBytes(str)
            Catch ex As Exception
                MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>D_EMP_COMMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>D_EMP_COMMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function
    End Structure
    ' <summary> AsString:  Returns a string according to the format of the structure, one of QDBI or COBOL/Server </summary>
    Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
        ' RetStr is assigned in both branches, and each Catch rethrows, so the Return is only
        ' reached with a value.
        Dim RetStr As String
        ' Trimming and upper-casing let values such as " qdbi " choose the QDBI layout; every
        ' other value, including an empty string, chooses the 96-character layout.
        Select Case Trim(UCase(DataFormatString))
            Case "QDBI"
                Try
                    ' The With block writes into the sQDBIInt field itself, so the converted
                    ' values stay in this instance after the call. Unqualified names such as DiSsn
                    ' are the record's own members, and dotted names are the slots of sQDBIInt.
                    With sQDBIInt
                        ' A null text member is replaced by spaces of the field's width, so each
                        ' conversion call always receives a full-width string; CommentType,
                        ' Comment, AuditId and SeqNo follow the same pattern.
                        If (DiSsn IsNot Nothing) Then
                            'Set it to a three byte string
                            .DiSsn = CType(QSSHPNET.InflateString(DiSsn.PadRight(3), 3, "0", False), Char())
                        Else
                            .DiSsn = CType(QSSHPNET.InflateString(Space(3), 3, "0", False), Char())
                        End If
                        ' The QDBI layout has no Ssn0, DiSsn2, Ssn02 or Ssn2 slots, so those
                        ' members are not written in this branch.
                        .Ssn = CType(QSSHPNET.VarToHPUnsignedNum(Ssn, 9, 0), Char())
                        If (CommentType IsNot Nothing) Then
                            'Set it to a two byte string
                            .CommentType = CType(QSSHPNET.VBStrToHPStr(CommentType.PadRight(2), 2), Char())
                        Else
                            .CommentType = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        If (Comment IsNot Nothing) Then
                            'Set it to a 50 byte string
                            .Comment = CType(QSSHPNET.VBStrToHPStr(Comment.PadRight(50), 50), Char())
                        Else
                            .Comment = CType(QSSHPNET.VBStrToHPStr(Space(50), 50), Char())
                        End If
                        ' In QDBI the dates go through VBDateToHPUnsignedNum into 8-character
                        ' slots, while the other branch uses VBDateToCOMP into 4-character slots.
                        .ComDate = CType(QSSHPNET.VBDateToHPUnsignedNum(ComDate), Char())
                        If (AuditId IsNot Nothing) Then
                            'Set it to an eight byte string
                            .AuditId = CType(QSSHPNET.VBStrToHPStr(AuditId.PadRight(8), 8), Char())
                        Else
                            .AuditId = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        .AuditDate = CType(QSSHPNET.VBDateToHPUnsignedNum(AuditDate), Char())
                        .AuditTime = CType(QSSHPNET.VarToHPUnsignedNum(AuditTime, 8, 0), Char())
                        If (SeqNo IsNot Nothing) Then
                            'Set it to a four byte string
                            .SeqNo = CType(QSSHPNET.VBStrToHPStr(SeqNo.PadRight(4), 4), Char())
                        Else
                            .SeqNo = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                        End If
                        ' Marshals the freshly filled buffer into a 100-character string.
                        RetStr = sQDBIInt.AsString
                    End With
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>D_EMP_COMMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>D_EMP_COMMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            ' This branch covers every format name that is not QDBI and writes all thirteen slots
            ' of sHPInt.
            Case Else
                Try
                    With sHPInt
                        If (DiSsn IsNot Nothing) Then
                            'Set it to a two byte string
                            .DiSsn = CType(QSSHPNET.VBStrToHPStr(DiSsn.PadRight(2), 2), Char())
                        Else
                            .DiSsn = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        ' Ssn0 and Ssn02 are one-digit values that exist only in this layout.
                        .Ssn0 = CType(QSSHPNET.VarToHPUnsignedNum(Ssn0, 1, 0), Char())
                        .Ssn = CType(QSSHPNET.VarToHPUnsignedNum(Ssn, 9, 0), Char())
                        If (DiSsn2 IsNot Nothing) Then
                            'Set it to a two byte string
                            .DiSsn2 = CType(QSSHPNET.VBStrToHPStr(DiSsn2.PadRight(2), 2), Char())
                        Else
                            .DiSsn2 = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        .Ssn02 = CType(QSSHPNET.VarToHPUnsignedNum(Ssn02, 1, 0), Char())
                        .Ssn2 = CType(QSSHPNET.VarToHPUnsignedNum(Ssn2, 9, 0), Char())
                        If (CommentType IsNot Nothing) Then
                            'Set it to a two byte string
                            .CommentType = CType(QSSHPNET.VBStrToHPStr(CommentType.PadRight(2), 2), Char())
                        Else
                            .CommentType = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        If (Comment IsNot Nothing) Then
                            'Set it to a 50 byte string
                            .Comment = CType(QSSHPNET.VBStrToHPStr(Comment.PadRight(50), 50), Char())
                        Else
                            .Comment = CType(QSSHPNET.VBStrToHPStr(Space(50), 50), Char())
                        End If
                        ' The comment date uses the COMP conversion and fills a 4-character slot.
                        .ComDate = CType(QSSHPNET.VBDateToCOMP(ComDate), Char())
                        If (AuditId IsNot Nothing) Then
                            'Set it to a four byte string
                            .AuditId = CType(QSSHPNET.VBStrToHPStr(AuditId.PadRight(4), 4), Char())
                        Else
                            .AuditId = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                        End If
                        .AuditDate = CType(QSSHPNET.VBDateToCOMP(AuditDate), Char())
                        ' AuditTime is converted with a width of 8 into a 4-character slot, the
                        ' same width argument the QDBI branch uses for its 8-character slot.
                        .AuditTime = CType(QSSHPNET.VarToCOMP(AuditTime, 8, 0), Char())
                        If (SeqNo IsNot Nothing) Then
                            'Set it to a four byte string
                            .SeqNo = CType(QSSHPNET.VBStrToHPStr(SeqNo.PadRight(4), 4), Char())
                        Else
                            .SeqNo = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                        End If
                        ' Marshals the freshly filled buffer into a 96-character string.
                        RetStr = sHPInt.AsString
                    End With
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>D_EMP_COMMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>D_EMP_COMMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
        End Select
        ' The string returned here is the one built in whichever layout was selected above.
        Return (RetStr)
    End Function
    ' <summary> Loads the structure from a string </summary>
    Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_EMP_COMMENT
        Try
            ' The results go into this fresh record, not into Me, so callers must use the returned
            ' value; Me keeps only the parsed buffer in sQDBIInt or sHPInt.
            Dim RetStruct As New D_EMP_COMMENT
            ' Layout selection matches AsString, so text written with a given format name is read
            ' back with the same one.
            Select Case Trim(UCase(DataFormatString))
                Case "QDBI"
                    ' The private FromString returns a new structure, and assigning it back to the
                    ' field keeps the parsed buffer in this instance.
                    Me.sQDBIInt = Me.sQDBIInt.FromString(str)
                    With RetStruct
                        ' DiSsn is deflated from three characters to two with the fill "0", the
                        ' reverse of the InflateString call in AsString.
                        .DiSsn = QSSHPNET.DeflateString(CType(sQDBIInt.DiSsn, String), 2, "0", True)
                        .Ssn = QSSHPNET.HPUnsignedNumToVar(CType(sQDBIInt.Ssn, String), 0)
                        ' With only one SSN group in QDBI, DiSsn2 and Ssn2 are read from the same
                        ' DiSsn and Ssn slots as DiSsn and Ssn, and Ssn0 and Ssn02 keep their
                        ' default values.
                        .DiSsn2 = QSSHPNET.DeflateString(CType(sQDBIInt.DiSsn, String), 2, "0", True)
                        .Ssn2 = QSSHPNET.HPUnsignedNumToVar(CType(sQDBIInt.Ssn, String), 0)
                        .CommentType = QSSHPNET.HPStrToVBStr(CType(sQDBIInt.CommentType, String))
                        .Comment = QSSHPNET.HPStrToVBStr(CType(sQDBIInt.Comment, String))
                        ' The dates read back through HPUnsignedNumToVBDate, matching the
                        ' 8-character unsigned number written by AsString.
                        .ComDate = QSSHPNET.HPUnsignedNumToVBDate(CType(sQDBIInt.ComDate, String))
                        .AuditId = QSSHPNET.HPStrToVBStr(CType(sQDBIInt.AuditId, String))
                        .AuditDate = QSSHPNET.HPUnsignedNumToVBDate(CType(sQDBIInt.AuditDate, String))
                        .AuditTime = QSSHPNET.HPUnsignedNumToVar(CType(sQDBIInt.AuditTime, String), 0)
                        .SeqNo = QSSHPNET.HPStrToVBStr(CType(sQDBIInt.SeqNo, String))
                    End With
                Case Else
                    ' The text is read with the 96-character layout, and the parsed buffer is kept
                    ' in sHPInt.
                    Me.sHPInt = Me.sHPInt.FromString(str)
                    With RetStruct
                        .DiSsn = QSSHPNET.HPStrToVBStr(CType(sHPInt.DiSsn, String))
                        .Ssn0 = QSSHPNET.HPUnsignedNumToVar(CType(sHPInt.Ssn0, String), 0)
                        .Ssn = QSSHPNET.HPUnsignedNumToVar(CType(sHPInt.Ssn, String), 0)
                        .DiSsn2 = QSSHPNET.HPStrToVBStr(CType(sHPInt.DiSsn2, String))
                        .Ssn02 = QSSHPNET.HPUnsignedNumToVar(CType(sHPInt.Ssn02, String), 0)
                        .Ssn2 = QSSHPNET.HPUnsignedNumToVar(CType(sHPInt.Ssn2, String), 0)
                        .CommentType = QSSHPNET.HPStrToVBStr(CType(sHPInt.CommentType, String))
                        .Comment = QSSHPNET.HPStrToVBStr(CType(sHPInt.Comment, String))
                        ' The COMP dates read back through COMPToVBDate, matching VBDateToCOMP in
                        ' AsString.
                        .ComDate = QSSHPNET.COMPToVBDate(CType(sHPInt.ComDate, String))
                        .AuditId = QSSHPNET.HPStrToVBStr(CType(sHPInt.AuditId, String))
                        .AuditDate = QSSHPNET.COMPToVBDate(CType(sHPInt.AuditDate, String))
                        ' AuditTime is read back with COMPToVar, the counterpart of VarToCOMP used
                        ' when writing.
                        .AuditTime = QSSHPNET.COMPToVar(CType(sHPInt.AuditTime, String), 0)
                        .SeqNo = QSSHPNET.HPStrToVBStr(CType(sHPInt.SeqNo, String))
                    End With
            End Select
            Return (RetStruct)
        Catch ex As Exception
            ' A message box is shown before the rethrow, and the new ApplicationException carries
            ' the original message and stack trace only as text, with no inner exception attached.
            MsgBox("Error in Public FromString.  Class>PERPAY and structure>D_EMP_COMMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>D_EMP_COMMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
        End Try
    End Function
    ''' <summary>
    ''' The obj argument is not read; the text always comes from this instance's own members in the
    ''' requested layout.
    ''' </summary>
    Public Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
        Return AsString(DataFormatString)
    End Function
    ''' <summary>
    ''' Returns the new record from FromString boxed as IMasterfileRetriever; this instance keeps
    ''' only the parsed buffer.
    ''' </summary>
    Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
        Return FromString(str, DataFormatString)
    End Function
End Structure
End Class
