' Converts BC_XREF records between a structure of fixed-width character arrays and a string
' holding one character per byte, for the HP and QDBI layouts. AsString marshals the structure
' into an unmanaged buffer, copies the bytes out and maps each byte to one character through
' ByteArrayToString. FromString reverses this with StringToHGlobalAnsi and PtrToStructure. The
' QDBI layout is 47 bytes: RefDi 3, No 10, FaIdNo 10, then AuditDate, AuditTime and AuditId at 8
' each. Both methods return a new value and leave Me unchanged, so a caller must assign the
' result, as CATEGORY's public FromString does with its shared sQDBIInt.
Partial Public Class FASSET

    Partial Public Structure BC_XREF
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever


        ''' <summary>
        ''' HP Image structure
        ''' </summary>
        ''' <remarks></remarks>
        Partial Private Structure HPStruct

            ''' <summary>
            ''' Friendly version of ToString which returns a binary string.
            ''' </summary>
            ''' <returns></returns>
            ''' <remarks></remarks>
            Friend Function AsString() As String
                Try
                    ' Marshal.SizeOf measures the unmanaged layout, not the managed one: with the
                    ' Ansi char set each ByValArray Char element takes one byte, so the size is
                    ' the sum of the SizeConst values.
                    Dim nSize As Integer = Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim byteArray(Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
                    ' The buffer comes from the unmanaged heap and is released in the Finally
                    ' below, so it is freed whether or not the copy succeeds.
                    Dim ptrForMarshal As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(nSize)

                    Try
                        ' StructureToPtr writes the fields in declaration order with no gaps, each
                        ' Char converted to one ANSI byte.
                        Runtime.InteropServices.Marshal.StructureToPtr(Me, ptrForMarshal, True)
                        Runtime.InteropServices.Marshal.Copy(ptrForMarshal, byteArray, 0, nSize)
                    Finally
                        Runtime.InteropServices.Marshal.FreeHGlobal(ptrForMarshal)
                    End Try

                    ' ByteArrayToString maps each byte to one character, so the returned string is
                    ' exactly nSize characters long.
                    AsString = ByteArrayToString(byteArray)
                Catch ex As Exception
                    ' A failure is first shown in a modal message box, which blocks until
                    ' dismissed. It is then rethrown as an ApplicationException whose text carries
                    ' the original message and stack trace; the original exception is not attached
                    ' as InnerException.
                    MsgBox("Error in Internal AsString.  Class>FASSET and structure>BC_XREF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>FASSET and structure>BC_XREF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function
            ''' <summary>
            ''' Friendly version of FromString.  Takes a binary string.
            ''' </summary>
            ''' <param name="str">Binary String representation.</param>
            ''' <returns></returns>
            ''' <remarks></remarks>
            Friend Function FromString(ByVal str As String) As BC_XREF.HPStruct
                Try
                    Dim nSize As Integer = Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' StringToHGlobalAnsi copies str as single-byte characters plus a terminating
                    ' null, and PtrToStructure then reads Marshal.SizeOf bytes from its start, so
                    ' a shorter str is first padded with spaces to one full record.
                    Dim ptr As IntPtr = Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(nSize)))
                    ' PtrToStructure reads only the first nSize bytes, so anything past one record
                    ' in a longer str is ignored. A Nothing str skips the padding and reaches
                    ' StringToHGlobalAnsi unchanged.
                    Dim returnValue As BC_XREF.HPStruct = DirectCast(Runtime.InteropServices.Marshal.PtrToStructure(ptr, Me.GetType()), BC_XREF.HPStruct)
                    ' Freeing here is possible because PtrToStructure has already copied the bytes
                    ' into new managed arrays in returnValue.
                    Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    ' Me is not altered; the decoded record exists only in this return value.
                    FromString = returnValue
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>FASSET and structure>BC_XREF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>FASSET and structure>BC_XREF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Converts a Byte array to a String of the correct size
            ''' </summary>
            ''' <param name="byteArray">Byte array to convert</param>
            ''' <returns>String</returns>
            ''' <remarks></remarks>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    ' nSize matters only for a Nothing array, which yields one full record of
                    ' spaces.
                    Dim nSize As Integer = Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        ByteArrayToString = New String(Space(1), nSize)
                        Exit Function
                    Else
                        Dim bld As New Text.StringBuilder
                        For Each b As Byte In byteArray
                            ' Bytes 0 to 127 become the same ASCII character. Higher bytes go
                            ' through the current ANSI code page, the same kind of conversion
                            ' StringToHGlobalAnsi applies when the string is read back.
                            bld.Append(Chr(b))
                        Next
                        ByteArrayToString = bld.ToString
                    End If

                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>FASSET and structure>BC_XREF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>FASSET and structure>BC_XREF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Converts a String to a Byte Array
            ''' </summary>
            ''' <param name="str">String to convert.</param>
            ''' <returns>Byte()</returns>
            ''' <remarks></remarks>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' UnicodeEncoding gives UTF-16 little-endian, two bytes per character, with no
                    ' byte order mark from GetBytes. A 47-character record therefore becomes 94
                    ' bytes. A Nothing str makes GetBytes throw, and that error is wrapped below.
                    Dim enc As System.Text.Encoding = New System.Text.UnicodeEncoding
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>FASSET and structure>BC_XREF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>FASSET and structure>BC_XREF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure

        ''' <summary>
        ''' QDBI Structure
        ''' </summary>
        ''' <remarks></remarks>
        <Runtime.InteropServices.StructLayout(Runtime.InteropServices.LayoutKind.Sequential, CharSet:=Runtime.InteropServices.CharSet.Ansi)>
        Private Structure QDBIStruct
            ''' <summary>
            ''' Reference DI No. (3-Display-5-Packed10)
            ''' </summary>
            ''' <remarks></remarks>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> Friend RefDi() As Char
            ''' <summary>
            ''' CATEGORY Code (10-structure-1-Unsigned10)
            ''' </summary>
            ''' <remarks></remarks>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Friend No() As Char
            ''' <summary>
            ''' Property Record reference (10-DIFF1-Display-Zoned10)
            ''' </summary>
            ''' <remarks></remarks>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Friend FaIdNo() As Char
            ''' <summary>
            ''' UNSIGNED YYYYMMDD (8-NOSTRUCTURE-DIFF3-DECIMAL0)
            ''' </summary>
            ''' <remarks></remarks>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditDate() As Char
            ''' <summary>
            ''' Audit Time (8-NOSTRUCTURE-DIFF3-DECIMAL0 HHMMSSCC)
            ''' </summary>
            ''' <remarks></remarks>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditTime() As Char
            ''' <summary>
            ''' Audit ID (8-Display-5-UserID-UNSIGNED)
            ''' </summary>
            ''' <remarks></remarks>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditId() As Char

            ''' <summary>
            ''' Friendly version of ToString which returns a binary string.
            ''' </summary>
            ''' <returns></returns>
            ''' <remarks></remarks>
            Friend Function AsString() As String
                Try
                    ' For this layout SizeOf gives 3 + 10 + 10 + 8 + 8 + 8 = 47 bytes.
                    Dim nSize As Integer = Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim byteArray(Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptrForMarshal As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(nSize)

                    Try
                        ' The arrays are written in declaration order, so RefDi fills bytes 0 to
                        ' 2, No 3 to 12, FaIdNo 13 to 22, AuditDate 23 to 30, AuditTime 31 to 38
                        ' and AuditId 39 to 46.
                        Runtime.InteropServices.Marshal.StructureToPtr(Me, ptrForMarshal, True)
                        Runtime.InteropServices.Marshal.Copy(ptrForMarshal, byteArray, 0, nSize)
                    Finally
                        Runtime.InteropServices.Marshal.FreeHGlobal(ptrForMarshal)
                    End Try

                    ' The 47-character result keeps the byte offsets above as character positions.
                    AsString = ByteArrayToString(byteArray)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>FASSET and structure>BC_XREF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>FASSET and structure>BC_XREF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function
            ''' <summary>
            ''' Friendly version of FromString.  Takes a binary string.
            ''' </summary>
            ''' <param name="str">Binary String representation.</param>
            ''' <returns></returns>
            ''' <remarks></remarks>
            Friend Function FromString(ByVal str As String) As BC_XREF.QDBIStruct
                Try
                    Dim nSize As Integer = Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' A string shorter than 47 characters is first padded with spaces; the
                    ' audit fields are its last 24.
                    Dim ptr As IntPtr = Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(nSize)))
                    ' Example: a 40-character str gains 7 trailing spaces, so AuditTime keeps its
                    ' last 6 characters, followed by one space, and AuditId is all spaces.
                    Dim returnValue As BC_XREF.QDBIStruct = DirectCast(Runtime.InteropServices.Marshal.PtrToStructure(ptr, Me.GetType()), BC_XREF.QDBIStruct)
                    ' The pointer is released only after PtrToStructure has copied the bytes into
                    ' the returned structure.
                    Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    FromString = returnValue
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>FASSET and structure>BC_XREF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>FASSET and structure>BC_XREF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Converts a Byte array to a String of the correct size
            ''' </summary>
            ''' <param name="byteArray">Byte array to convert</param>
            ''' <returns>String</returns>
            ''' <remarks></remarks>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    ' SizeOf(sQDBIInt) is the 47-byte QDBI record, so a Nothing array yields 47
                    ' spaces.
                    Dim nSize As Integer = Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        ByteArrayToString = New String(Space(1), nSize)
                        Exit Function
                    Else
                        Dim bld As New Text.StringBuilder
                        For Each b As Byte In byteArray
                            ' Each byte gives exactly one character, so a 47-byte array becomes a
                            ' 47-character string.
                            bld.Append(Chr(b))
                        Next
                        ByteArrayToString = bld.ToString
                    End If

                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>FASSET and structure>BC_XREF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>FASSET and structure>BC_XREF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Converts a String to a Byte Array
            ''' </summary>
            ''' <param name="str">String to convert.</param>
            ''' <returns>Byte()</returns>
            ''' <remarks></remarks>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim enc As System.Text.Encoding = New System.Text.UnicodeEncoding
                    ' The UTF-16 result has two bytes per character, unlike the single byte per
                    ' character that ByteArrayToString reads.
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>FASSET and structure>BC_XREF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>FASSET and structure>BC_XREF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure

    End Structure

End Class
