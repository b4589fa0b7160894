' Converts education records between structure values and flat fixed-width strings, in two
' layouts: HPStruct and the 164-byte QDBIStruct. Both nested structures repeat the same helpers.
' AsString marshals the value into an unmanaged buffer, copies the bytes out and turns each byte
' into one character. FromString pads the text, copies it to unmanaged ANSI memory and marshals a
' new structure back out of that memory. Each helper shows any error in a message box and then
' throws an ApplicationException.
Imports System.Text
Imports LorroZo.QSSNETShared
Imports LorroZo.TELTANORNetBase
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase.Utilities


Partial Public Class PERPAY

    Partial Public Structure D_EMP_EDUCATION
        Implements IMasterfileRetriever


        Partial Private Structure HPStruct
            ''' <summary>
            ''' Returns one character per marshaled byte, so the string is exactly
            ''' Marshal.SizeOf(HPStruct) characters long, with every field at its fixed offset.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim size As Integer = Marshal.SizeOf(Me)
                    Dim strArr As Byte() = New Byte(Marshal.SizeOf(Me) - 1) {}
                    Dim strPtr As IntPtr = Marshal.AllocHGlobal(size)
                    Try
                        Marshal.StructureToPtr(Me, strPtr, True)
                        ' Copies all size bytes, so zero bytes end up in strArr as well as text
                        ' bytes.
                        Marshal.Copy(strPtr, strArr, 0, size)
                    Finally
                        ' Runs whether or not the marshaling succeeds, so the AllocHGlobal buffer
                        ' is released on both paths.
                        Marshal.FreeHGlobal(strPtr)
                    End Try
                    Return ByteArrayToString(strArr)
                Catch e As Exception
                    ' MsgBox is modal, so the throw waits until the user closes the dialog. The
                    ' new exception carries the original message and stack trace only as text and
                    ' sets no InnerException.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>D_EMP_EDUCATION.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>D_EMP_EDUCATION.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Returns a new structure parsed from str. This instance is left unchanged and is
            ''' used only for its type. A shorter str is first padded with spaces to the record
            ''' size, because PtrToStructure reads that many bytes from the ANSI copy.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    Dim size As Integer = Marshal.SizeOf(Me)
                    ' Nothing is passed on unpadded because PadRight cannot be called on it. A
                    ' longer string is not cut, but PtrToStructure reads only size bytes, so
                    ' characters past the record length are ignored.
                    Dim StrPtr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    ' Me.GetType supplies the target type. The result is a separate value read
                    ' from the buffer, and Me is not changed.
                    Dim strct As HPStruct = _
                        CType(Marshal.PtrToStructure(StrPtr, Me.GetType), HPStruct)
                    ' Frees the StringToHGlobalAnsi copy once its bytes are in strct.
                    Marshal.FreeHGlobal(StrPtr)
                    Return strct
                Catch e As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>D_EMP_EDUCATION.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>D_EMP_EDUCATION.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    ' size is used only for the Nothing case below. It comes from the shared
                    ' sHPInt instance, not from byteArray.
                    Dim size As Integer = Marshal.SizeOf(sHPInt)
                    ' Space(1) converts to its single space character, so Nothing gives a string
                    ' of size spaces, the same length that AsString produces.
                    If byteArray Is Nothing Then Return New String(Space(1), size)
                    Dim str As New StringBuilder
                    For Each b As Byte In byteArray
                        ' Chr maps each byte through the current ANSI code page, the same one
                        ' StringToHGlobalAnsi uses in FromString, so ASCII text round-trips byte
                        ' for byte. For example, byte 65 becomes "A".
                        str.Append(Chr(b))
                    Next
                    Return str.ToString
                Catch e As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>D_EMP_EDUCATION.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>D_EMP_EDUCATION.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' UnicodeEncoding writes two bytes per character, so a 164-character QDBI
                    ' string becomes 328 bytes. That is not the one-byte-per-character form that
                    ' ByteArrayToString reads.
                    Dim encoding As New System.Text.UnicodeEncoding()
                    Return encoding.GetBytes(str)
                Catch e As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>D_EMP_EDUCATION.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>D_EMP_EDUCATION.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End Function

        End Structure

        ''' <summary>
        ''' Pack:=1 leaves no padding, and CharSet.Ansi marshals each Char as one byte. The record
        ''' is therefore the sum of the SizeConst values: 3+9+8+8+8+30+6+8+1+1+1+7+50+8+8+8 = 164
        ''' bytes.
        ''' </summary>
        <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Ansi, Pack:=1)>
        Private Structure QDBIStruct
            ''' <summary>
            ''' Declaration order fixes the byte offsets: DiSsn takes bytes 0-2 and Ssn takes bytes
            ''' 3-11.
            ''' </summary>
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=3)>
            Friend DiSsn() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=9)>
            Friend Ssn() As Char
            ''' <summary>
            ''' DateSubmitted, DateCompleted and Course take bytes 12-19, 20-27 and 28-35.
            ''' </summary>
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend DateSubmitted() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend DateCompleted() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend Course() As Char
            ''' <summary>
            ''' CourseTitle is the widest text field and takes bytes 36-65.
            ''' </summary>
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=30)>
            Friend CourseTitle() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=6)>
            Friend College() As Char
            ''' <summary>
            ''' SemUnits takes bytes 72-79, directly after College at bytes 66-71.
            ''' </summary>
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend SemUnits() As Char
            ''' <summary>
            ''' Request, Eligibility and EligibilityFlag are single bytes at offsets 80, 81 and 82.
            ''' </summary>
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Request() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Eligibility() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend EligibilityFlag() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=7)>
            Friend FlagRfu() As Char
            ''' <summary>
            ''' Rfu takes bytes 90-139, after FlagRfu at bytes 83-89.
            ''' </summary>
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=50)>
            Friend Rfu() As Char
            ''' <summary>
            ''' The three 8-byte audit fields close the record at bytes 140-163.
            ''' </summary>
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend AuditId() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend AuditDate() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend AuditTime() As Char

            ''' <summary>
            ''' Works the same way as HPStruct.AsString and always yields 164 characters, laid out
            ''' at the offsets above.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim size As Integer = Marshal.SizeOf(Me)
                    Dim strArr As Byte() = New Byte(Marshal.SizeOf(Me) - 1) {}
                    Dim strPtr As IntPtr = Marshal.AllocHGlobal(size)
                    Try
                        Marshal.StructureToPtr(Me, strPtr, True)
                        Marshal.Copy(strPtr, strArr, 0, size)
                    Finally
                        Marshal.FreeHGlobal(strPtr)
                    End Try
                    Return ByteArrayToString(strArr)
                Catch e As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>D_EMP_EDUCATION.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>D_EMP_EDUCATION.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' A string shorter than 164 characters, one for each byte of the layout, is
            ''' first padded with spaces.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim size As Integer = Marshal.SizeOf(Me)
                    ' Worked example: "123456789" is padded with 155 spaces. DiSsn then gets
                    ' "123", Ssn gets "456789" followed by three spaces, and every later field is
                    ' all spaces.
                    Dim StrPtr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    Dim strct As QDBIStruct = _
                        CType(Marshal.PtrToStructure(StrPtr, Me.GetType), QDBIStruct)
                    ' Frees the ANSI buffer only after PtrToStructure has copied all 164 bytes
                    ' into strct.
                    Marshal.FreeHGlobal(StrPtr)
                    Return strct
                Catch e As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>D_EMP_EDUCATION.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>D_EMP_EDUCATION.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    ' Reads the shared sQDBIInt only to size the all-space result for Nothing,
                    ' which is 164 characters.
                    Dim size As Integer = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then Return New String(Space(1), size)
                    Dim str As New StringBuilder
                    For Each b As Byte In byteArray
                        ' No trimming or substitution is done, so zero bytes appear as Chr(0)
                        ' characters, not as spaces.
                        str.Append(Chr(b))
                    Next
                    Return str.ToString
                Catch e As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>D_EMP_EDUCATION.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>D_EMP_EDUCATION.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' Produces UTF-16 bytes, two per character, so its output is not the byte
                    ' layout that FromString marshals.
                    Dim encoding As New System.Text.UnicodeEncoding()
                    Return encoding.GetBytes(str)
                Catch e As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>D_EMP_EDUCATION.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>D_EMP_EDUCATION.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End Function

        End Structure

    End Structure

End Class
