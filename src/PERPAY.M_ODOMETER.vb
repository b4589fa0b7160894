' Converts a fixed-width record of seven character fields between a structure and a string, with
' marshalling doing the layout. QDBIStruct.AsString copies the structure into unmanaged memory,
' reads the bytes back and turns each byte into a character through ByteArrayToString. FromString
' goes the other way: it writes a padded string as ANSI bytes and reads a new structure back over
' them. Both directions rely on the field order and the SizeConst widths, so changing a width or
' reordering fields moves every later field in the string. A failure is shown in a message box and
' then rethrown as an ApplicationException whose text carries the original message and stack
' trace.
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetBase.QSSHPNET


Partial Public Class PERPAY

    Partial Public Structure M_ODOMETER
        Implements TELTANORNetBase.IMasterfileRetriever

        Partial Private Structure HPStruct
            ''' <summary>
            ''' Encodes str as UTF-16 little-endian through UnicodeEncoding, two bytes per character
            ''' with no byte order mark, so "AB" gives four bytes. A Nothing str makes GetBytes
            ''' throw, and that error is shown and rethrown as ApplicationException.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim enc As System.Text.Encoding = New System.Text.UnicodeEncoding
                    Return enc.GetBytes(str)
                Catch ex As System.Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>M_ODOMETER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>M_ODOMETER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure


        ''' <summary>
        ''' Field order and each SizeConst fix the positions in the string, one byte per character:
        ''' DI-NO takes 0–2, YR-NO 3–6, KIND 7–8, NEXT-NO 9–14, AUDIT-ID 15–22, AUDIT-DATE 23–30 and
        ''' AUDIT-TIME 31–38.
        ''' </summary>
        Private Structure QDBIStruct
            'DI-NO
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend DiNo() As Char
            'YR-NO
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend YrNo() As Char
            'KIND
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Kind() As Char
            'NEXT-NO
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend NextNo() As Char
            'AUDIT-ID
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditId() As Char
            'AUDIT-DATE
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditDate() As Char
            'AUDIT-TIME
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditTime() As Char
            'properties/methods
            Friend Function AsString() As String
                Try
                    ' Marshal.SizeOf(Me) is the unmanaged size of the layout, so the managed
                    ' buffer and the unmanaged block are each exactly one record long.
                    Dim BufferSize As Integer = Marshal.SizeOf(Me)
                    Dim Buffer(Marshal.SizeOf(Me) - 1) As Byte
                    Dim RecordPtr As IntPtr = Marshal.AllocHGlobal(BufferSize)
                    Try
                        ' StructureToPtr writes each Char array at its fixed offset, and
                        ' Marshal.Copy then moves the whole block into Buffer.
                        Marshal.StructureToPtr(Me, RecordPtr, True)
                        Marshal.Copy(RecordPtr, Buffer, 0, BufferSize)
                        ' The Finally frees the memory after the bytes are copied out, so Buffer
                        ' holds its own copy. It also frees it when marshalling throws.
                    Finally
                        Marshal.FreeHGlobal(RecordPtr)
                    End Try
                    ' The conversion runs after the Finally and reads only the managed copy, never
                    ' the freed block.
                    AsString = ByteArrayToString(Buffer)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>M_ODOMETER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>M_ODOMETER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim size As Integer = Marshal.SizeOf(Me)
                    ' After ANSI conversion, PtrToStructure reads Marshal.SizeOf(Me) bytes, so a
                    ' shorter str is first padded with spaces to a full 39-character record.
                    ' Characters beyond that are ignored.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    Dim buffer As QDBIStruct
                    ' PtrToStructure builds a new structure from the bytes. Me supplies only the
                    ' type and size, and its own fields stay as they were, so the caller has to
                    ' use the returned value.
                    buffer = CType(Marshal.PtrToStructure(ptr, Me.GetType), QDBIStruct)
                    Marshal.FreeHGlobal(ptr)
                    FromString = buffer
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>M_ODOMETER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>M_ODOMETER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Each byte becomes one character through Chr, so a 39-byte buffer gives a
            ''' 39-character string with every field at the same offset as in the layout.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    ' size is used only when byteArray is Nothing, to return a string of that many
                    ' spaces (the marshalled size of sQDBIInt) instead of an empty one.
                    Dim size As Integer = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        ByteArrayToString = New String(CType(Space(1), Char), size)
                        Return ByteArrayToString
                    End If
                    Dim sb As New System.Text.StringBuilder()
                    For Each b As Byte In byteArray
                        sb.Append(Chr(b))
                    Next
                    ByteArrayToString = sb.ToString()
                Catch ex As System.Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>M_ODOMETER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>M_ODOMETER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Uses the same UTF-16 encoding as the copy in HPStruct. Its output has two bytes per
            ''' character, so it does not produce the one-byte-per-character form that
            ''' ByteArrayToString reads.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim enc As System.Text.Encoding = New System.Text.UnicodeEncoding
                    Return enc.GetBytes(str)
                Catch ex As System.Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>M_ODOMETER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>M_ODOMETER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure

    End Structure


End Class
