' Converts between a byte image of the nested QDBIStruct layout and a string, and from a string to
' UTF-16 bytes. Each method catches any failure, shows a message box, and then throws an
' ApplicationException that carries the original message and stack trace as text.
Imports LorroZo.TELTANORNetBase
Imports System.Runtime.InteropServices


Partial Public Class PERPAY

    Partial Public Structure STT_D_SUBSTITUTE
        Implements IMasterfileRetriever
        Partial Private Structure QDBIStruct
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String

                Try
                    Dim leng As Integer = Marshal.SizeOf(sQDBIInt)

                    ' A Nothing array returns a string of spaces as long as the marshalled size of
                    ' the shared sQDBIInt instance, so callers still get a full-width record.
                    If byteArray Is Nothing Then
                        Return New String(CChar(Space(1)), leng)
                    End If
                    Dim sb As New System.Text.StringBuilder
                    For Each b As Byte In byteArray
                        ' Chr turns each byte into one character, so the output is as long as the
                        ' array. Bytes above 127 are mapped through the current ANSI code page.
                        sb.Append(Chr(b))
                    Next b
                    Return sb.ToString()
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>STT_D_SUBSTITUTE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>STT_D_SUBSTITUTE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()

                Try
                    Dim uEncoder As New System.Text.UnicodeEncoding()
                    ' The result is UTF-16 little-endian, two bytes per character, so this is not
                    ' the inverse of ByteArrayToString: "AB" gives four bytes, not two.
                    Return uEncoder.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>STT_D_SUBSTITUTE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>STT_D_SUBSTITUTE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

        End Structure
    End Structure


End Class
