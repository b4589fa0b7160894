' Converts between fixed-width text records and D_ENROLLMENT values, and declares the data fields
' and constructor of D_FIELD_MAP. FromString picks one of two private byte layouts from the format
' string: 123 characters for "QDBI", and 108 characters for every other value. It loads the text
' into the shared sQDBIInt or sHPInt through the layout's own FromString. It then converts each
' fixed-width field with QSSHPNET helpers into a fresh record. The IMasterfileRetriever methods
' pass straight through to FromString and AsString, so callers that know the interface get the
' same layout choice.
Imports LorroZo.TELTANORNetBase
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.ComponentModel

Partial Public Class BDEVOL
    Partial Public Structure D_ENROLLMENT
        Implements IMasterfileRetriever

        ''' <summary>
        ''' Builds and returns a new record and does not change the instance it is called on. It
        ''' does reassign the shared sQDBIInt or sHPInt, so that field holds the last text parsed in
        ''' that layout. Any exception is reported and rethrown as an ApplicationException.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_ENROLLMENT
            Try
                ' The fourteen writes below need rec.Enrollment to hold at least 14 elements; a
                ' shorter array raises an exception that the Catch block reports.
                Dim rec As New D_ENROLLMENT(Nothing)
                ' Case is ignored and spaces are trimmed, so " qdbi " selects the QDBI layout;
                ' Trim also turns Nothing into an empty string, which falls to Case Else.
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        sQDBIInt = sQDBIInt.FromString(str)
                        ' QDBI stores DiNo in three characters, while HP stores it in two. The
                        ' QDBI value goes through DeflateString with 2 and "0", whereas the HP
                        ' branch only uses HPStrToVBStr.
                        rec.DiNo = QSSHPNET.DeflateString(New String(sQDBIInt.DiNo), 2, "0", True)
                        ' The QDBI year field is four characters and goes through QDBIYearToVBStr
                        ' with "XX", while the HP year is two characters read as plain text.
                        rec.YrNo = QSSHPNET.QDBIYearToVBStr(New String(sQDBIInt.YrNo), "XX")
                        rec.Model = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Model))
                        ' HPUnsignedNumToVar is given 0 as its second argument, and CInt narrows
                        ' the result to Integer. An out-of-range result makes CInt throw, and the
                        ' Catch block reports it.
                        rec.SiNo = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.SiNo), 0))
                        ' Layout fields Enrollment_1 to Enrollment_14 fill array slots 0 to 13, so
                        ' slot n holds Enrollment_(n+1).
                        rec.Enrollment(0) = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.Enrollment_1), 0))
                        rec.Enrollment(1) = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.Enrollment_2), 0))
                        rec.Enrollment(2) = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.Enrollment_3), 0))
                        rec.Enrollment(3) = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.Enrollment_4), 0))
                        rec.Enrollment(4) = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.Enrollment_5), 0))
                        rec.Enrollment(5) = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.Enrollment_6), 0))
                        rec.Enrollment(6) = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.Enrollment_7), 0))
                        rec.Enrollment(7) = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.Enrollment_8), 0))
                        rec.Enrollment(8) = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.Enrollment_9), 0))
                        rec.Enrollment(9) = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.Enrollment_10), 0))
                        rec.Enrollment(10) = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.Enrollment_11), 0))
                        rec.Enrollment(11) = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.Enrollment_12), 0))
                        rec.Enrollment(12) = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.Enrollment_13), 0))
                        rec.Enrollment(13) = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.Enrollment_14), 0))
                        rec.AuditId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.AuditId))
                        ' The QDBI audit date is an eight-character field read with
                        ' HPUnsignedNumToVBDate. The HP branch reads a four-character field with
                        ' COMPToVBDate instead, so the two formats are decoded differently.
                        rec.AuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.AuditDate))
                        rec.AuditTime = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.AuditTime), 0))
                    ' Any format string other than "QDBI", including an empty one, is parsed as
                    ' the 108-character HP layout.
                    Case Else
                        sHPInt = sHPInt.FromString(str)
                        rec.DiNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.DiNo))
                        rec.YrNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.YrNo))
                        rec.Model = QSSHPNET.HPStrToVBStr(New String(sHPInt.Model))
                        rec.SiNo = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.SiNo), 0))
                        rec.Enrollment(0) = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.Enrollment_1), 0))
                        rec.Enrollment(1) = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.Enrollment_2), 0))
                        rec.Enrollment(2) = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.Enrollment_3), 0))
                        rec.Enrollment(3) = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.Enrollment_4), 0))
                        rec.Enrollment(4) = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.Enrollment_5), 0))
                        rec.Enrollment(5) = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.Enrollment_6), 0))
                        rec.Enrollment(6) = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.Enrollment_7), 0))
                        rec.Enrollment(7) = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.Enrollment_8), 0))
                        rec.Enrollment(8) = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.Enrollment_9), 0))
                        rec.Enrollment(9) = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.Enrollment_10), 0))
                        rec.Enrollment(10) = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.Enrollment_11), 0))
                        rec.Enrollment(11) = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.Enrollment_12), 0))
                        rec.Enrollment(12) = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.Enrollment_13), 0))
                        rec.Enrollment(13) = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.Enrollment_14), 0))
                        rec.AuditId = QSSHPNET.HPStrToVBStr(New String(sHPInt.AuditId))
                        ' The HP audit date and time are four-character fields decoded by the COMP
                        ' helpers, unlike the unsigned-number helpers used for the other numeric
                        ' fields in this branch.
                        rec.AuditDate = QSSHPNET.COMPToVBDate(New String(sHPInt.AuditDate))
                        rec.AuditTime = CInt(QSSHPNET.COMPToVar(New String(sHPInt.AuditTime), 0))
                End Select
                Return rec
            Catch ex As Exception
                ' The message box is shown before the rethrow, so an error produces a dialog at
                ' this level and again at each caller that handles it the same way. The
                ' ApplicationException carries the original message and stack trace only as text.
                MsgBox("Error in Public FromString.  Class>BDEVOL and structure>D_ENROLLMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>BDEVOL and structure>D_ENROLLMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' The obj argument is not read; the text always comes from this instance's AsString with
        ''' the same format string.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' The record from FromString is returned through the interface, which boxes the structure;
        ''' the instance this is called on is left unchanged.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

#Region "HP Structure. Not public, inline had this at top of file"
        ''' <summary>
        ''' Sequential layout with Pack 1 places the fields back to back with no padding, and the
        ''' Ansi char set marshals each Char as one byte. Summing the sizeconst values gives
        ''' 2+2+2+6+14*6+4+4+4 = 108 bytes.
        ''' </summary>
        <StructLayoutAttribute(LayoutKind.Sequential, CharSet:=CharSet.Ansi, Pack:=1)>
        Private Structure HPStruct
            'DiNo 	str	2
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend DiNo() As Char
            'YrNo 	str	2
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend YrNo() As Char
            'Model 	str	2
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend Model() As Char
            'SiNo 	uns	6
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=6)> _
            Friend SiNo() As Char
            'Enrollment[1] 	uns	6
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=6)> _
            Friend Enrollment_1() As Char
            'Enrollment[2] 	uns	6
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=6)> _
            Friend Enrollment_2() As Char
            'Enrollment[3] 	uns	6
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=6)> _
            Friend Enrollment_3() As Char
            'Enrollment[4] 	uns	6
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=6)> _
            Friend Enrollment_4() As Char
            'Enrollment[5] 	uns	6
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=6)> _
            Friend Enrollment_5() As Char
            'Enrollment[6] 	uns	6
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=6)> _
            Friend Enrollment_6() As Char
            'Enrollment[7] 	uns	6
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=6)> _
            Friend Enrollment_7() As Char
            'Enrollment[8] 	uns	6
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=6)> _
            Friend Enrollment_8() As Char
            'Enrollment[9] 	uns	6
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=6)> _
            Friend Enrollment_9() As Char
            'Enrollment[10] 	uns	6
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=6)> _
            Friend Enrollment_10() As Char
            'Enrollment[11] 	uns	6
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=6)> _
            Friend Enrollment_11() As Char
            'Enrollment[12] 	uns	6
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=6)> _
            Friend Enrollment_12() As Char
            'Enrollment[13] 	uns	6
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=6)> _
            Friend Enrollment_13() As Char
            'Enrollment[14] 	uns	6
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=6)> _
            Friend Enrollment_14() As Char
            'AuditId	str	4
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> _
            Friend AuditId() As Char
            'AuditDate	int	4
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> _
            Friend AuditDate() As Char
            'AuditTime	int	4
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> _
            Friend AuditTime() As Char


            ''' <summary>
            ''' Marshals this layout into unmanaged memory, copies the bytes out, and turns each
            ''' byte into one character. The result therefore has exactly Marshal.SizeOf(Me)
            ''' characters, 108 here.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    'make array to send to string converter
                    Dim iLen As Integer = Marshal.SizeOf(Me)
                    ' The array is sized from the same SizeOf as iLen, so Marshal.Copy fills it
                    ' exactly.
                    Dim arr(Marshal.SizeOf(Me) - 1) As Byte
                    ' The buffer is released in the Finally block below, so it is freed even when
                    ' marshaling or copying throws.
                    Dim iPtr As IntPtr = Marshal.AllocHGlobal(iLen)
                    'Copy to pointer
                    Try
                        ' Writes the Char array fields into the buffer in declared order, each
                        ' truncated or filled to its sizeconst width.
                        Marshal.StructureToPtr(Me, iPtr, True)
                        Marshal.Copy(iPtr, arr, 0, iLen)
                    Finally
                        Marshal.FreeHGlobal(iPtr)
                    End Try
                    ' ByteArrayToString maps bytes one to one, so the byte order of the layout
                    ' becomes the character order of the record text.
                    Return ByteArrayToString(arr)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>BDEVOL and structure>D_ENROLLMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>BDEVOL and structure>D_ENROLLMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Uses Me only for its size and type and returns a new HPStruct, so a caller must keep
            ''' the returned value; calling this does not fill the instance it is called on.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    Dim t As HPStruct
                    Dim iLen As Integer = Marshal.SizeOf(Me)
                    ' Each character becomes one ANSI code-page byte before the layout is read, so
                    ' shorter input is first padded with spaces to one character per record byte.
                    Dim iPtr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(iLen)))
                    Dim obj As Object
                    ' PtrToStructure reads Marshal.SizeOf bytes: 108 for HP, 123 for QDBI. Shorter
                    ' input is padded with spaces to that length, and any extra characters are ignored.
                    obj = Marshal.PtrToStructure(iPtr, Me.GetType)
                    ' For Nothing input, StringToHGlobalAnsi gives a zero pointer and
                    ' PtrToStructure returns Nothing. That case yields a default HPStruct whose
                    ' Char arrays are unset.
                    t = If(obj Is Nothing, New HPStruct, CType(obj, HPStruct))
                    ' The buffer can be freed once PtrToStructure returns, because the struct
                    ' holds its own managed copies of the arrays.
                    Marshal.FreeHGlobal(iPtr)
                    Return t
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>BDEVOL and structure>D_ENROLLMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>BDEVOL and structure>D_ENROLLMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' A Nothing array yields a string of spaces as long as the HP layout, 108 characters.
            ''' Otherwise each byte becomes one character through Chr, so the output length equals
            ''' the array length.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim l As Integer = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then Return New String(CChar(Space(1)), l)
                    Dim str As New StringBuilder
                    For Each byteElem As Byte In byteArray
                        ' Chr maps bytes 128 to 255 through the current ANSI code page, which is
                        ' the same code page StringToHGlobalAnsi uses when FromString reads text
                        ' back.
                        str.Append(Chr(byteElem))
                    Next
                    Return str.ToString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>BDEVOL and structure>D_ENROLLMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>BDEVOL and structure>D_ENROLLMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' UnicodeEncoding produces UTF-16 little-endian bytes, two per character, with no
            ''' preamble. Its output is therefore twice as long as the one-byte-per-character text
            ''' that ByteArrayToString builds.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim encoding As New System.Text.UnicodeEncoding
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>BDEVOL and structure>D_ENROLLMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>BDEVOL and structure>D_ENROLLMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure

#End Region

#Region "QDBI Structure. Not public, inline had this at top of file"
        ''' <summary>
        ''' Same packing rules as the HP layout, but with a three-character DiNo, a four-character
        ''' YrNo and eight-character audit fields. That gives 3+4+2+6+14*6+8+8+8 = 123 bytes.
        ''' </summary>
        <StructLayoutAttribute(LayoutKind.Sequential, CharSet:=CharSet.Ansi, Pack:=1)>
        Private Structure QDBIStruct
            'DiNo 	str	3
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=3)> _
            Friend DiNo() As Char
            'YrNo 	str	4
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> _
            Friend YrNo() As Char
            'Model 	str	2
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend Model() As Char
            'SiNo 	uns	6
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=6)> _
            Friend SiNo() As Char
            'Enrollment[1] 	uns	6
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=6)> _
            Friend Enrollment_1() As Char
            'Enrollment[2] 	uns	6
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=6)> _
            Friend Enrollment_2() As Char
            'Enrollment[3] 	uns	6
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=6)> _
            Friend Enrollment_3() As Char
            'Enrollment[4] 	uns	6
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=6)> _
            Friend Enrollment_4() As Char
            'Enrollment[5] 	uns	6
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=6)> _
            Friend Enrollment_5() As Char
            'Enrollment[6] 	uns	6
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=6)> _
            Friend Enrollment_6() As Char
            'Enrollment[7] 	uns	6
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=6)> _
            Friend Enrollment_7() As Char
            'Enrollment[8] 	uns	6
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=6)> _
            Friend Enrollment_8() As Char
            'Enrollment[9] 	uns	6
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=6)> _
            Friend Enrollment_9() As Char
            'Enrollment[10] 	uns	6
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=6)> _
            Friend Enrollment_10() As Char
            'Enrollment[11] 	uns	6
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=6)> _
            Friend Enrollment_11() As Char
            'Enrollment[12] 	uns	6
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=6)> _
            Friend Enrollment_12() As Char
            'Enrollment[13] 	uns	6
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=6)> _
            Friend Enrollment_13() As Char
            'Enrollment[14] 	uns	6
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=6)> _
            Friend Enrollment_14() As Char
            'AuditId	str	8
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> _
            Friend AuditId() As Char
            'AuditDate	int	8
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> _
            Friend AuditDate() As Char
            'AuditTime	int	8
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> _
            Friend AuditTime() As Char


            ''' <summary>
            ''' Same marshal-and-copy route as the HP AsString, producing exactly 123 characters for
            ''' this layout.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    'make array to send to string converter
                    Dim iLen As Integer = Marshal.SizeOf(Me)
                    Dim arr(Marshal.SizeOf(Me) - 1) As Byte
                    Dim iPtr As IntPtr = Marshal.AllocHGlobal(iLen)
                    'Copy to pointer
                    Try
                        ' Fields are written in declaration order, so the record text follows the
                        ' field order of this structure.
                        Marshal.StructureToPtr(Me, iPtr, True)
                        Marshal.Copy(iPtr, arr, 0, iLen)
                    Finally
                        Marshal.FreeHGlobal(iPtr)
                    End Try
                    Return ByteArrayToString(arr)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>BDEVOL and structure>D_ENROLLMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>BDEVOL and structure>D_ENROLLMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Like the HP version, it returns a new QDBIStruct built from the padded text and
            ''' leaves Me untouched; Me supplies only the size and type.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim t As QDBIStruct
                    Dim iLen As Integer = Marshal.SizeOf(Me)
                    ' Each character becomes one ANSI code-page byte, so shorter input is padded
                    ' with spaces to 123 characters for QDBI; extra characters are ignored.
                    Dim iPtr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(iLen)))
                    Dim obj As Object
                    ' Reads 123 bytes from the padded buffer into the fixed-width Char arrays, in
                    ' field order.
                    obj = Marshal.PtrToStructure(iPtr, Me.GetType)
                    ' A zero pointer from Nothing input makes PtrToStructure return Nothing, and a
                    ' default QDBIStruct with unset arrays is used instead.
                    t = If(obj Is Nothing, New QDBIStruct, CType(obj, QDBIStruct))
                    Marshal.FreeHGlobal(iPtr)
                    Return t
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>BDEVOL and structure>D_ENROLLMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>BDEVOL and structure>D_ENROLLMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Identical to the HP version except that the all-space result for a Nothing array is
            ''' 123 characters long, taken from the size of sQDBIInt.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim l As Integer = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then Return New String(CChar(Space(1)), l)

                    Dim str As New StringBuilder
                    For Each byteElem As Byte In byteArray
                        str.Append(Chr(byteElem))
                    Next
                    Return str.ToString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>BDEVOL and structure>D_ENROLLMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>BDEVOL and structure>D_ENROLLMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Produces two UTF-16 bytes per character, so its output does not match the
            ''' one-byte-per-character records handled by the marshaling methods.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim encoding As New System.Text.UnicodeEncoding
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>BDEVOL and structure>D_ENROLLMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>BDEVOL and structure>D_ENROLLMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure
#End Region

    End Structure

    Partial Public Structure D_FIELD_MAP
        Implements IMasterfileRetriever
        ''' <summary>
        ''' Tag object to hold user data.
        ''' </summary>
        Public Tag As Object
        ''' <summary>
        ''' A dictionary of additional data properties.
        ''' </summary>
        <Browsable(False)>
        Public ExtraData As Dictionary(Of String, Object)

        ''' <summary>
        ''' A plain flag with no logic in this file; any code that tracks changes must set and clear
        ''' it itself.
        ''' </summary>
        Public IsDirty As Boolean

        ''' <summary>
        ''' DiNo, YrNo and FldNo, and their counterparts DiNo2, YrNo2 and FldNo2, are held as text.
        ''' The three values below are stored as strings too, with no conversion in this file.
        ''' </summary>
        Public DiNo As String
        Public YrNo As String
        Public FldNo As String
        Public DiNo2 As String
        Public YrNo2 As String
        Public FldNo2 As String
        Public FldVal As String
        Public NextYrVal1 As String
        Public NextYrVal2 As String
        Public ReportVal As String
        Public AuditId As String
        ''' <summary>
        ''' The audit fields follow the same pattern as D_ENROLLMENT: a text id, a DateTime date and
        ''' an Integer time.
        ''' </summary>
        Public AuditDate As DateTime
        Public AuditTime As Integer

        ''' <summary>
        ''' One instance of each layout is shared by every D_FIELD_MAP value; it is created up front
        ''' so that its size and its FromString are available without a record.
        ''' </summary>
        Private Shared sHPInt As HPStruct = New HPStruct
        Private Shared sQDBIInt As QDBIStruct = New QDBIStruct

        ''' <summary>
        ''' Structures cannot declare a parameterless Sub New, so the unused dummy argument gives
        ''' callers a way to get Tag and ExtraData allocated. A D_FIELD_MAP made any other way
        ''' leaves both as Nothing.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            ' A fresh Object ensures Tag is never Nothing after this constructor, while ExtraData
            ' starts as an empty dictionary ready for keyed values.
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub

    End Structure

End Class  'BDEVOL
