' Converts the HPStruct nested in PERPAY.D_BFTE_CTL_MONTH to and from a fixed-length string that
' holds its raw marshaled layout. AsString copies the structure into unmanaged memory, reads back
' SizeOf bytes, and ByteArrayToString turns each byte into one character. FromString reverses this
' by writing the string back as ANSI bytes and marshaling them into a new HPStruct. Each method
' shows any failure in a message box and then throws an ApplicationException with the original
' message and stack trace.
Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY

    Partial Public Structure D_BFTE_CTL_MONTH
        Implements IMasterfileRetriever

        Partial Private Structure HPStruct

            Friend Function AsString() As String
                Try

                    Dim size As Integer = Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' The upper bound is SizeOf minus one, so the array holds exactly SizeOf
                    ' bytes, matching the block copied at the Copy call.
                    Dim arr(Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(size)
                    ' The Finally frees the unmanaged block even if marshaling or copying throws,
                    ' so no allocation outlives the call.
                    Try
                        Runtime.InteropServices.Marshal.StructureToPtr(Me, ptr, True)
                        Runtime.InteropServices.Marshal.Copy(ptr, arr, 0, size)
                    Finally
                        Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    End Try

                    Return ByteArrayToString(arr)

                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>D_BFTE_CTL_MONTH.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>D_BFTE_CTL_MONTH.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function

            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    Dim size As Integer
                    size = Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' StringToHGlobalAnsi writes one ANSI byte per character plus a trailing null.
                    ' PtrToStructure then reads SizeOf bytes, so a shorter str is first padded with
                    ' spaces to that many characters, the length AsString produces.
                    Dim ptr As IntPtr = Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    ' PtrToStructure reads only SizeOf bytes from the buffer, so any characters in
                    ' str beyond that length are ignored.
                    Dim st As HPStruct = CType(Runtime.InteropServices.Marshal.PtrToStructure(ptr, Me.GetType), HPStruct)
                    Runtime.InteropServices.Marshal.FreeHGlobal(ptr)

                    ' Returns a new structure built from the string and leaves the instance it was
                    ' called on unchanged.
                    Return st

                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>D_BFTE_CTL_MONTH.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>D_BFTE_CTL_MONTH.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function

            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    ' A Nothing array produces a string of spaces as long as SizeOf(sHPInt)
                    ' instead of failing.
                    Dim allocCount = Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        Return New String(" "c, allocCount)
                    Else
                        Dim s As System.Text.StringBuilder = New System.Text.StringBuilder
                        ' Each byte is appended as exactly one character, so a 40-byte structure
                        ' gives a 40-character string, the length FromString pads to.
                        For Each b As Byte In byteArray
                            s.Append(Chr(b))
                        Next
                        Return s.ToString()
                    End If
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>D_BFTE_CTL_MONTH.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>D_BFTE_CTL_MONTH.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim encoding As New System.Text.UnicodeEncoding
                    ' UnicodeEncoding writes two bytes per character, so "AB" gives four bytes,
                    ' unlike the one byte per character that AsString and FromString use.
                    Return encoding.GetBytes(str)

                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>D_BFTE_CTL_MONTH.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>D_BFTE_CTL_MONTH.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function

        End Structure

    End Structure
End Class
