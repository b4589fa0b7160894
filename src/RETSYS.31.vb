' Converts a retiree master record between its typed fields and one of two fixed-width character
' records, and declares the fields of a rates record. Public AsString picks a layout from the
' format name, fills the matching buffer field by field with helpers such as VBStrToHPStr,
' marshals that buffer to bytes and turns each byte into one character. Public FromString runs the
' same path backwards: the text is marshalled into a buffer, and each buffer field is converted
' back into a typed field of a new D_RET_MASTER. Every call for a format writes the whole of its
' buffer, sHPInt or sQDBIInt, so earlier contents never reach the result. ObjectToString and
' StringToObject only forward to these two methods.
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetBase.QSSHPNET
Imports LorroZo.TELTANORNetBase.SPDBEng

Partial Public Class RETSYS

#Region "Retired - Converter"
    Partial Public Structure D_RET_MASTER
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

#Region "Variables/Properties"

        '***************************************************************************************************
        '*** WARNING:  Id bytes cannot align on 4 byte boundaries.
        '*** All fields must perfectly fill up their byte boundary.
        '*** This includes the Audit Time.  Audit Time bytes are:  ss mm hh 00
        '***************************************************************************************************
#End Region

#Region "String Overload Methods"

        ''' <summary>
        ''' Fixed-width HP record of 46 one-byte characters, laid out in declaration order. Each
        ''' field is a Char array marshalled by value with the length given in SizeConst, so the
        ''' record length is the sum of those lengths: 1+9+2+10+8+2+2+4+4+4 = 46.
        ''' </summary>
        Private Structure HPStruct

#Region "Variables/Properties"
            ''' <summary>
            ''' Character offsets in the marshalled record: DrmSsn0 0, DrmSsn 1-9, DrmDiNo 10-11,
            ''' DrmLastName 12-21, DrmFirstName 22-29, DrmMidInit 30-31, DrmStatus 32-33, DrmAuditId
            ''' 34-37, DrmAuditDate 38-41, DrmAuditTime 42-45. Changing any SizeConst shifts every
            ''' later field and changes the record length.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend DrmSsn0() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=9)> Friend DrmSsn() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend DrmDiNo() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Friend DrmLastName() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend DrmFirstName() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend DrmMidInit() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend DrmStatus() As Char
            ''' <summary>
            ''' The audit id holds only 4 characters here, but 8 in the QDBI record.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend DrmAuditId() As Char
            ''' <summary>
            ''' The audit date and time are filled with COMP values from VBDateToCOMP and VarToCOMP
            ''' rather than with text, 4 positions each.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend DrmAuditDate() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend DrmAuditTime() As Char
#End Region

#Region "String Overload Methods"
            ''' <summary>
            ''' Marshals the fields into unmanaged memory and reads the raw bytes back. The buffer
            ''' is freed in the Finally block even when the copy fails. The bytes are then widened
            ''' one to one into a string, so the result is 46 characters long.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim Size As Integer = Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim Buf(Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(Size)
                    Try
                        ' Writes the by-value Char arrays into their fixed slots. It relies on
                        ' every array already being assigned, which the public AsString does for
                        ' each field before calling this.
                        Runtime.InteropServices.Marshal.StructureToPtr(Me, ptr, True)
                        Runtime.InteropServices.Marshal.Copy(ptr, Buf, 0, Size)
                    Finally
                        Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    End Try
                    ' One character per byte, so offsets in the returned string match the byte
                    ' offsets listed on the fields.
                    AsString = ByteArrayToString(Buf)
                Catch ex As Exception
                    ' The error is reported twice: first in a message box, then rethrown as an
                    ' ApplicationException. Its text holds the original message and stack trace,
                    ' but the original exception is not attached as the inner exception.
                    MsgBox("Error in Internal AsString.  Class>" & NameOf(RETSYS) & " and structure>" & NameOf(D_RET_MASTER) & ".  message>" & ex.Message.ToString &
                           "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>" & NameOf(RETSYS) & " and structure>" & NameOf(D_RET_MASTER) & ".  message>" & ex.Message.ToString &
                           "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Builds a new HPStruct from text and leaves the receiver unchanged, so callers must
            ''' assign the result back. The receiver is used only for its size and type.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    Dim size As Integer = Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' StringToHGlobalAnsi converts the text to the system ANSI code page in newly
                    ' allocated memory. Text longer than the record is not cut; only its first
                    ' size bytes are read.
                    Dim intPtr As IntPtr = Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    ' PtrToStructure reads SizeOf bytes (46 here) from the buffer, so a shorter
                    ' str was padded with spaces to the full record length.
                    Dim retStruct As HPStruct = DirectCast(Runtime.InteropServices.Marshal.PtrToStructure(intPtr, [GetType]()), HPStruct)
                    ' The structure now holds its own managed copies of the arrays, so the
                    ' unmanaged text can be freed.
                    Runtime.InteropServices.Marshal.FreeHGlobal(intPtr)
                    FromString = retStruct
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>" & NameOf(RETSYS) & " and structure>" & NameOf(D_RET_MASTER) & ".  message>" & ex.Message.ToString &
                           "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>" & NameOf(RETSYS) & " and structure>" & NameOf(D_RET_MASTER) & ".  message>" & ex.Message.ToString &
                           "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Turns each byte into the character with that code through Chr, keeping the string
            ''' length equal to the byte count.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    ' The record size is used only for the Nothing case, which yields a blank
                    ' record of 46 spaces.
                    Dim Len As Integer = Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then Return New String(CType(Space(1), Char), Len)
                    Dim result As String = ""
                    For Each b As Byte In byteArray
                        ' Building the string by repeated concatenation makes a new string for
                        ' each byte, which is acceptable for records of this size.
                        result += Chr(b).ToString

                    Next
                    Return result
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>" & NameOf(RETSYS) & " and structure>" & NameOf(D_RET_MASTER) & ".  message>" & ex.Message.ToString &
                           "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>" & NameOf(RETSYS) & " and structure>" & NameOf(D_RET_MASTER) & ".  message>" & ex.Message.ToString &
                           "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' UnicodeEncoding produces UTF-16 little-endian, two bytes per character, so a
            ''' 46-character string gives 92 bytes. This differs from the one-byte-per-character
            ''' form read and written by the methods above.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim encoding As New System.Text.UnicodeEncoding
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>" & NameOf(RETSYS) & " and structure>" & NameOf(D_RET_MASTER) & ".  message>" & ex.Message.ToString &
                           "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>" & NameOf(RETSYS) & " and structure>" & NameOf(D_RET_MASTER) & ".  message>" & ex.Message.ToString &
                           "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
#End Region

        End Structure

        ''' <summary>
        ''' Fixed-width QDBI record of 58 one-byte characters: 9+3+10+8+2+2+8+8+8. It has no leading
        ''' DrmSsn0 position, its DrmDiNo is one character wider than in the HP record, and its
        ''' audit id, date and time take 8 positions each.
        ''' </summary>
        Private Structure QDBIStruct

#Region "Variables/Properties"
            ''' <summary>
            ''' Character offsets: DrmSsn 0-8, DrmDiNo 9-11, DrmLastName 12-21, DrmFirstName 22-29,
            ''' DrmMidInit 30-31, DrmStatus 32-33, DrmAuditId 34-41, DrmAuditDate 42-49,
            ''' DrmAuditTime 50-57.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=9)> Friend DrmSsn() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> Friend DrmDiNo() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Friend DrmLastName() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend DrmFirstName() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend DrmMidInit() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend DrmStatus() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend DrmAuditId() As Char
            ''' <summary>
            ''' The date and time are written as unsigned numbers of 8 positions by
            ''' VBDateToHPUnsignedNum and VarToHPUnsignedNum, not in COMP form as in the HP record.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend DrmAuditDate() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend DrmAuditTime() As Char
#End Region

#Region "String Overload Methods"
            ''' <summary>
            ''' Same marshalling path as the HP version, giving a 58-character string with one
            ''' character per byte.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim Size As Integer = Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim Buf(Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(Size)
                    Try
                        Runtime.InteropServices.Marshal.StructureToPtr(Me, ptr, True)
                        Runtime.InteropServices.Marshal.Copy(ptr, Buf, 0, Size)
                    Finally
                        Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    End Try
                    AsString = ByteArrayToString(Buf)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>" & NameOf(RETSYS) & " and structure>" & NameOf(D_RET_MASTER) & ".  message>" & ex.Message.ToString &
                           "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>" & NameOf(RETSYS) & " and structure>" & NameOf(D_RET_MASTER) & ".  message>" & ex.Message.ToString &
                           "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Returns a new QDBIStruct and leaves the receiver unchanged. Text shorter than 58
            ''' characters is padded with spaces before it is read.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim size As Integer = Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim intPtr As IntPtr = Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    ' PtrToStructure reads SizeOf bytes (58 here) from the buffer, so a shorter
                    ' str was padded with spaces to the full record length.
                    Dim retStruct As QDBIStruct = DirectCast(Runtime.InteropServices.Marshal.PtrToStructure(intPtr, [GetType]()), QDBIStruct)
                    Runtime.InteropServices.Marshal.FreeHGlobal(intPtr)
                    FromString = retStruct
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>" & NameOf(RETSYS) & " and structure>" & NameOf(D_RET_MASTER) & ".  message>" & ex.Message.ToString &
                           "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>" & NameOf(RETSYS) & " and structure>" & NameOf(D_RET_MASTER) & ".  message>" & ex.Message.ToString &
                           "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    ' For a Nothing array, this yields 58 spaces, the QDBI record length.
                    Dim Len As Integer = Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then Return New String(CType(Space(1), Char), Len)
                    Dim result As String = ""
                    For Each b As Byte In byteArray
                        result += Chr(b).ToString

                    Next
                    Return result
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>" & NameOf(RETSYS) & " and structure>" & NameOf(D_RET_MASTER) & ".  message>" & ex.Message.ToString &
                           "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>" & NameOf(RETSYS) & " and structure>" & NameOf(D_RET_MASTER) & ".  message>" & ex.Message.ToString &
                           "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Yields two UTF-16 bytes per character, so it does not match the 58-byte record form.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim encoding As New System.Text.UnicodeEncoding
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>" & NameOf(RETSYS) & " and structure>" & NameOf(D_RET_MASTER) & ".  message>" & ex.Message.ToString &
                           "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>" & NameOf(RETSYS) & " and structure>" & NameOf(D_RET_MASTER) & ".  message>" & ex.Message.ToString &
                           "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
#End Region

        End Structure

#End Region

#Region "Small Buffers - internal"
#End Region

#Region "String Overload Methods"
        ''' <summary>
        ''' The format name is trimmed and upper-cased before matching, so " qdbi " selects the QDBI
        ''' record. Every other value, including "HP" and an empty string, falls to the HP record.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements IMasterfileRetriever.AsString
            '***************************************************************************************************
            '*** Purpose:  Return the Data in the appropriate format (Hp or QDBI).
            '*** Wrinkle: retiree naming convention:  HP, QDBI.  Jobsnet naming convention: HP, QDBI.
            '***************************************************************************************************
            '*** Case DataFormatString
            Select Case Trim(UCase(DataFormatString))
                ' Every one of the nine QDBI fields is assigned below, so nothing left in sQDBIInt
                ' from an earlier call reaches the output.
                Case "QDBI"
                    '*** Initialize the internal qdbi buffer
                    Try
                        ' With writes straight into the sQDBIInt buffer, which keeps these values
                        ' after the call returns.
                        With sQDBIInt
                            ' A field that is Nothing becomes all spaces of the field's width.
                            ' PadRight only lengthens a value and never shortens it, so the width
                            ' passed to the helper is what fixes the final size.
                            If DrmSsn IsNot Nothing Then
                                .DrmSsn = VBStrToHPStr(DrmSsn.PadRight(9), 9)
                            Else
                                .DrmSsn = VBStrToHPStr(Space(9), 9)
                            End If
                            If DrmDiNo IsNot Nothing Then
                                ' The QDBI district number takes 3 positions, so it goes through
                                ' InflateString with a width of 3 and "0" as the fill argument
                                ' instead of VBStrToHPStr. FromString reverses this with
                                ' DeflateString and a width of 2.
                                .DrmDiNo = InflateString(DrmDiNo.PadRight(3), 3, "0", False)
                            Else
                                .DrmDiNo = InflateString(Space(3), 3, "0", False)
                            End If
                            If DrmLastName IsNot Nothing Then
                                .DrmLastName = VBStrToHPStr(DrmLastName.PadRight(10), 10)
                            Else
                                .DrmLastName = VBStrToHPStr(Space(10), 10)
                            End If
                            If DrmFirstName IsNot Nothing Then
                                .DrmFirstName = VBStrToHPStr(DrmFirstName.PadRight(8), 8)
                            Else
                                .DrmFirstName = VBStrToHPStr(Space(8), 8)
                            End If
                            If DrmMidInit IsNot Nothing Then
                                .DrmMidInit = VBStrToHPStr(DrmMidInit.PadRight(2), 2)
                            Else
                                .DrmMidInit = VBStrToHPStr(Space(2), 2)
                            End If
                            If DrmStatus IsNot Nothing Then
                                .DrmStatus = VBStrToHPStr(DrmStatus.PadRight(2), 2)
                            Else
                                .DrmStatus = VBStrToHPStr(Space(2), 2)
                            End If
                            If DrmAuditId IsNot Nothing Then
                                ' The QDBI audit id is 8 wide, against 4 in the HP case below.
                                .DrmAuditId = VBStrToHPStr(DrmAuditId.PadRight(8), 8)
                            Else
                                .DrmAuditId = VBStrToHPStr(Space(8), 8)
                            End If
                            ' The audit date and time are not checked for Nothing like the text
                            ' fields are. They are converted to unsigned numbers, with the time
                            ' given 8 positions and 0 as the last argument.
                            .DrmAuditDate = VBDateToHPUnsignedNum(DrmAuditDate)
                            .DrmAuditTime = VarToHPUnsignedNum(DrmAuditTime, 8, 0)
                        End With
                        ' Marshals the buffer that was just filled into its 58-character form.
                        Return sQDBIInt.AsString()
                    Catch ex As Exception
                        MsgBox("Error in public AsString.  Class>" & NameOf(RETSYS) & " and structure>" & NameOf(D_RET_MASTER) & ".  message>" & ex.Message.ToString &
                               "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>" & NameOf(RETSYS) & " and structure>" & NameOf(D_RET_MASTER) & ".  message>" & ex.Message.ToString &
                               "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
                ' The HP record is the default for any format name other than QDBI.
                Case Else
                    '*** Initialize the internal hp buffer
                    Try
                        ' All ten HP fields are assigned below, so the buffer's earlier contents
                        ' never reach the output.
                        With sHPInt
                            ' DrmSsn0 exists only in the HP record. Its single position is blank
                            ' when the field is Nothing.
                            If DrmSsn0 IsNot Nothing Then
                                .DrmSsn0 = VBStrToHPStr(DrmSsn0.PadRight(1), 1)
                            Else
                                .DrmSsn0 = VBStrToHPStr(Space(1), 1)
                            End If
                            If DrmSsn IsNot Nothing Then
                                .DrmSsn = VBStrToHPStr(DrmSsn.PadRight(9), 9)
                            Else
                                .DrmSsn = VBStrToHPStr(Space(9), 9)
                            End If
                            If DrmDiNo IsNot Nothing Then
                                ' The HP district number is 2 plain characters, with no inflation.
                                .DrmDiNo = VBStrToHPStr(DrmDiNo.PadRight(2), 2)
                            Else
                                .DrmDiNo = VBStrToHPStr(Space(2), 2)
                            End If
                            If DrmLastName IsNot Nothing Then
                                .DrmLastName = VBStrToHPStr(DrmLastName.PadRight(10), 10)
                            Else
                                .DrmLastName = VBStrToHPStr(Space(10), 10)
                            End If
                            If DrmFirstName IsNot Nothing Then
                                .DrmFirstName = VBStrToHPStr(DrmFirstName.PadRight(8), 8)
                            Else
                                .DrmFirstName = VBStrToHPStr(Space(8), 8)
                            End If
                            If DrmMidInit IsNot Nothing Then
                                .DrmMidInit = VBStrToHPStr(DrmMidInit.PadRight(2), 2)
                            Else
                                .DrmMidInit = VBStrToHPStr(Space(2), 2)
                            End If
                            If DrmStatus IsNot Nothing Then
                                .DrmStatus = VBStrToHPStr(DrmStatus.PadRight(2), 2)
                            Else
                                .DrmStatus = VBStrToHPStr(Space(2), 2)
                            End If
                            If DrmAuditId IsNot Nothing Then
                                ' Only 4 positions are given to the audit id here, against 8 in
                                ' the QDBI record.
                                .DrmAuditId = VBStrToHPStr(DrmAuditId.PadRight(4), 4)
                            Else
                                .DrmAuditId = VBStrToHPStr(Space(4), 4)
                            End If
                            ' The date and time use COMP conversions. The time is passed 6 as its
                            ' digit count, inside 4 byte positions.
                            .DrmAuditDate = VBDateToCOMP(DrmAuditDate)
                            .DrmAuditTime = VarToCOMP(DrmAuditTime, 6, 0)
                        End With
                        ' Produces the 46-character HP string.
                        Return sHPInt.AsString()
                    Catch ex As Exception
                        MsgBox("Error in public AsString.  Class>" & NameOf(RETSYS) & " and structure>" & NameOf(D_RET_MASTER) & ".  message>" & ex.Message.ToString &
                               "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>" & NameOf(RETSYS) & " and structure>" & NameOf(D_RET_MASTER) & ".  message>" & ex.Message.ToString &
                               "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
            End Select
        End Function

        ''' <summary>
        ''' The inverse of AsString. It picks the same layout from the same trimmed, upper-cased
        ''' format name and returns a new structure, leaving this instance's own fields unchanged.
        ''' Only the buffer of the chosen format is overwritten.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_RET_MASTER
            '***************************************************************************************************
            '*** Purpose:  Populate the database data from the input hp or qdbi string.
            '*** Wrinkle: retiree naming convention:  HP, QDBI.  Jobsnet naming convention: HP, QDBI.
            '***************************************************************************************************
            Try
                ' Starts from a fresh record so that fields the chosen layout does not carry keep
                ' whatever that constructor gives them. For QDBI input, this applies to DrmSsn0.
                FromString = New D_RET_MASTER(Nothing)
                '*** Case DataFormatString
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        ' The nested FromString returns a new buffer instead of filling the
                        ' receiver, so the result is assigned back to sQDBIInt before its fields
                        ' are read.
                        sQDBIInt = sQDBIInt.FromString(str)
                        With FromString
                            .DrmSsn = HPStrToVBStr(sQDBIInt.DrmSsn)
                            ' Turns the 3-position QDBI district number back into the 2-character
                            ' form held by the HP record, with "0" as the fill argument.
                            .DrmDiNo = DeflateString(sQDBIInt.DrmDiNo, 2, "0", True)
                            .DrmLastName = HPStrToVBStr(sQDBIInt.DrmLastName)
                            .DrmFirstName = HPStrToVBStr(sQDBIInt.DrmFirstName)
                            .DrmMidInit = HPStrToVBStr(sQDBIInt.DrmMidInit)
                            .DrmStatus = HPStrToVBStr(sQDBIInt.DrmStatus)
                            .DrmAuditId = HPStrToVBStr(sQDBIInt.DrmAuditId)
                            ' The date and time are read back as unsigned numbers, the same form
                            ' AsString wrote for QDBI. The time is then converted to Integer.
                            .DrmAuditDate = HPUnsignedNumToVBDate(sQDBIInt.DrmAuditDate)
                            .DrmAuditTime = CType(HPUnsignedNumToVar(sQDBIInt.DrmAuditTime, 0), Integer)
                        End With
                    Case Else
                        ' The HP record is read for every format name other than QDBI, just as in
                        ' AsString.
                        sHPInt = sHPInt.FromString(str)
                        With FromString
                            .DrmSsn0 = HPStrToVBStr(sHPInt.DrmSsn0)
                            .DrmSsn = HPStrToVBStr(sHPInt.DrmSsn)
                            .DrmDiNo = HPStrToVBStr(sHPInt.DrmDiNo)
                            .DrmLastName = HPStrToVBStr(sHPInt.DrmLastName)
                            .DrmFirstName = HPStrToVBStr(sHPInt.DrmFirstName)
                            .DrmMidInit = HPStrToVBStr(sHPInt.DrmMidInit)
                            .DrmStatus = HPStrToVBStr(sHPInt.DrmStatus)
                            .DrmAuditId = HPStrToVBStr(sHPInt.DrmAuditId)
                            ' These COMP fields are decoded with the COMP counterparts of the
                            ' conversions used when writing.
                            .DrmAuditDate = COMPToVBDate(sHPInt.DrmAuditDate)
                            .DrmAuditTime = CType(COMPToVar(sHPInt.DrmAuditTime, 0), Integer)
                        End With
                End Select
            Catch ex As Exception
                ' Any failure during parsing or conversion is shown in a message box, then
                ' rethrown as an ApplicationException. The partly filled result is not returned.
                MsgBox("Error in Public FromString.  Class>" & NameOf(RETSYS) & " and structure>" & NameOf(D_RET_MASTER) & ".  message>" & ex.Message.ToString &
                       "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>" & NameOf(RETSYS) & " and structure>" & NameOf(D_RET_MASTER) & ".  message>" & ex.Message.ToString &
                       "<stacktrace>" & ex.StackTrace.ToString)
            End Try

        End Function

        ''' <summary>
        ''' The string always comes from this instance's own fields through AsString; the obj
        ''' argument is not read.
        ''' </summary>
        Function ObjectToString(ByVal obj As LorroZo.TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function
        ''' <summary>
        ''' Returns a new D_RET_MASTER, boxed as the interface, built from str. This instance is not
        ''' changed.
        ''' </summary>
        Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As LorroZo.TELTANORNetBase.IMasterfileRetriever Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

#End Region

    End Structure
#End Region

#Region "Structure - STRS_RATES, Retiree"
    Partial Public Structure D_STRS_RATES
        Implements IMasterfileRetriever
        ' H* 1 FILE: STRS_RATES, VSAM
        ' H* 2 LENGTH: 96
        ' H*  03 10 DSR_KEY0
        ' H*   05 12 DSR_DI-NO         X(02)
        ' H*   05 14 DSR_DIST-NO       X(02)
        ' H*  03 16 DSR_DATA
        ' H*   05 18 DSR_RATE-ID       X(04)
        ' H*   05 22 DSR_RATE-ID-TYPE  X(02)
        ' H*    88 23 DSR-CONTRIBUTION-RATE  VALUE "CR".
        ' H*    88 23 DSR-MINIMUM-RATE       VALUE "MR".
        ' H*   05 24 DSR-DATES.
        ' H*    07 26 DSR-BEGIN-DATE COMP
        ' H*      88 27 DSR-NO-BEGIN-DATE VALUE ZEROS.
        ' H*    07 30 DSR-END-DATE   COMP
        ' H*      88 31 DSR-NO-END-DATE   VALUE ZEROS.
        ' H*   05 34 DSR-EE-RATE     COMP-3 PIC S9(05)V9(04).
        ' H*   05 39 DSR-ER-NORMAL-RATE   COMP-3 PIC S9(05)V9(04).
        ' H*   05 42 DSR-ER-REDWLD-RATE   COMP-3 PIC S9(05)V9(04).
        ' H*   05 43 DSR-RFU-RATES      OCCURS 5 TIMES.
        ' H*    07 45 DSR-RFU-AMT1 COMP-3 PIC S9(09)V9(02).
        ' H*   05 43 DSR-MAX-RATE-TYPE-ORD X(01).
        ' H*    88 45 DSR-MAX-RATE-TYPE1 VALUE 1.
        ' H*    88 45 DSR-MAX-RATE-TYPE2 VALUE 2.
        ' H*   05 43 DSR-MAX-AMOUNT-ORD   X(01).
        ' H*    88 45 DSR-MAX-RATE-ORD1 VALUE 1.
        ' H*    88 45 DSR-MAX-RATE-ORD2 VALUE 2.
        ' H*   05 43 DSR-RFU-X36    X(36).
        ' H*  02 45 DSR-RFU-AMOUNTS OCCURS 5 TIMES.
        ' H*   04 45 DSR-MAX-AMOUNT OCCURS 01 TIMES COMP-3 PIC S9(11)V99.
        ' H*  03 46 DSR-STRS_RATES-CHG-AUDIT.
        ' H*   05 16 DSR-STRS_RATES-CHG-AUDIT-ID       X(08).
        ' H*   05 20 DSR-STRS_RATES-CHG-AUDIT-DATE     X(04).
        ' H*   05 24 DSR-STRS_RATES-CHG-AUDIT-TIME COMP-Z.
        ' H*    07 24 DSR-STRS_RATES-CHG-AUDIT-

#Region "Variables/Properties"
        ''' <summary>
        ''' Public member with no fixed type, not used in this record's shown code.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Collections.Generic.Dictionary(Of String, Object)   '*** Used only in databases for application specific code (i.e.=In POS database, allow *only* CREDITS!)
        ''' <summary>
        ''' Public flag for whether the record has changed. Nothing in this record's shown code sets
        ''' or reads it.
        ''' </summary>
        Public IsDirty As Boolean
        'Retiree Field(s)
        Dim DsrDiNo As String
        ''' <summary>
        ''' The district and rate identifiers are held as plain strings. The record description
        ''' above gives them 2, 4 and 2 characters.
        ''' </summary>
        Dim DsrDistNo As String
        Dim DsrRateId As String
        Dim DsrRateIdType As String
        ''' <summary>
        ''' Dates are held as .NET Date values, although the record description gives them in COMP
        ''' form.
        ''' </summary>
        Dim DsrBeginDate As Date
        Dim DsrEndDate As Date
        ''' <summary>
        ''' The rates are typed as Object. The record description lists them as packed decimals with
        ''' four implied decimal places.
        ''' </summary>
        Dim DsrEeRate As Object
        Dim DsrErNormalRate As Object
        Dim DsrErRedwldRate As Object
        ''' <summary>
        ''' VBFixedArray takes an upper bound, so 2 gives indexes 0 to 2, three slots. The attribute
        ''' does not allocate the array, so it stays Nothing until it is assigned.
        ''' </summary>
        <VBFixedArray(2), ArraySize(2)> Dim DsrMaxRateType() As String
        <VBFixedArray(2), ArraySize(2)> Dim DsrMaxAmount() As Double
        Dim DsrRfuX36 As String
        ''' <summary>
        ''' An upper bound of 5 gives six slots, 0 to 5. These arrays are also Nothing until they
        ''' are assigned.
        ''' </summary>
        <VBFixedArray(5), ArraySize(5)> Dim DsrRfuRates() As Object
        <VBFixedArray(5), ArraySize(5)> Dim DsrRfuAmounts() As Double
        Dim DsrAuditId As String
        ''' <summary>
        ''' The audit date is a Date here, and the audit time is an Integer, as in D_RET_MASTER,
        ''' where FromString converts the time to Integer.
        ''' </summary>
        Dim DsrAuditDate As Date
        Dim DsrAuditTime As Integer
        '***************************************************************************************************
        '*** WARNING:  Id bytes cannot align on 4 byte boundaries.
        '*** All fields must perfectly fill up their byte boundary.
        '*** This includes the Audit Time.  Audit Time bytes are:  ss mm hh 00
        '***************************************************************************************************
#End Region

    End Structure
#End Region

End Class
