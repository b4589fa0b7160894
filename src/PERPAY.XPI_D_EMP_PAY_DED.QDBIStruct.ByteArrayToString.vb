' Converts between strings and byte arrays for the QDBI layout: each byte becomes one character,
' and a string becomes UTF-16 bytes. Either helper shows a message box on failure and then
' rethrows the same text as an ApplicationException.
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetShared
Imports System.Data.SqlClient
Imports System.Text

Partial Public Class PERPAY
    Partial Public Structure XPI_D_EMP_PAY_DED
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        Partial Private Structure QDBIStruct
            '===> this piece of code converts a byte array back into the string it represents.
            Private Shared Function ByteArrayToString(byteArray As Byte()) As String
                Try
                    ' The marshaled size of sQDBIInt is only used when no bytes are given.
                    Dim iSize As Integer = Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)

                    If byteArray Is Nothing Then
                        ' A missing array yields a blank record of that size; for example, a size
                        ' of 200 gives 200 spaces.
                        Return New String(CChar(Space(1)), iSize)
                    Else
                        Dim structString As String = ""
                        For Each b As Byte In byteArray
                            ' Chr maps each byte to one character, so the string length equals the
                            ' array length; bytes above 127 depend on the current ANSI code page.
                            structString &= Chr(CInt(b)).ToString()
                        Next
                        Return structString
                    End If
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>XPI_D_EMP_PAY_DED.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>XPI_D_EMP_PAY_DED.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function StringToByteArray(str As String) As Byte()
                Try
                    ' UnicodeEncoding defaults to little-endian UTF-16, two bytes per character,
                    ' so "AB" becomes four bytes.
                    Dim encoding As New System.Text.UnicodeEncoding()
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>XPI_D_EMP_PAY_DED.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>XPI_D_EMP_PAY_DED.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function


        End Structure

    End Structure
End Class
