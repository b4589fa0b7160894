' Supplies text conversion helpers for the QDBI layout nested in PYH_M_REP_CYCLE.
' ByteArrayToString turns marshaled bytes into a string with one character per byte, and
' StringToByteArray encodes a string as UTF-16.
Imports System.Runtime.InteropServices

Partial Public Class PERPAY
    Partial Public Structure PYH_M_REP_CYCLE
        Implements TELTANORNetBase.IMasterfileRetriever

        Partial Private Structure QDBIStruct

#Region "Private Shared Methods"

            Private Shared Function ByteArrayToString(byteArray() As Byte) As String
                Try

                    'Get length of string
                    Dim sizeOfString As Integer = Marshal.SizeOf(sQDBIInt)

                    'Check for null array
                    If byteArray Is Nothing Then
                        ' A Nothing array yields a run of spaces as long as the marshaled size of
                        ' sQDBIInt, so the result keeps the layout's width.
                        Return New String(Space(1), sizeOfString)
                    End If

                    'Convert bytes to chars
                    Dim fmt As New System.Text.StringBuilder
                    For Each byteCode As Byte In byteArray
                        ' Chr maps each byte to exactly one character, so the string length equals
                        ' the byte count; the StringBuilder avoids creating a new string for every
                        ' byte.
                        fmt.Append(Chr(byteCode))
                    Next

                    'Return converted string
                    Return fmt.ToString()

                Catch ex As System.Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>PYH_M_REP_CYCLE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>PYH_M_REP_CYCLE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

            Private Shared Function StringToByteArray(str As String) As Byte()
                Try
                    ' UnicodeEncoding emits two bytes per character, so "AB" becomes 4 bytes; a
                    ' Nothing argument makes GetBytes throw, and the catch below reports that.
                    Return New System.Text.UnicodeEncoding().GetBytes(str)
                Catch ex As System.Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>PYH_M_REP_CYCLE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>PYH_M_REP_CYCLE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
#End Region

        End Structure
    End Structure
End Class
