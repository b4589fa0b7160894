Partial Public Class BENMGT

    Partial Public Structure M_PLAN_CODE
        Implements TELTANORNetBase.IMasterfileRetriever

        Partial Private Structure QDBIStruct
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim st As Integer = System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)

                    If byteArray Is Nothing Then
                        ' Return a string, made up of the correct number of spaces, equal to the size of the structure.
                        ByteArrayToString = New String(CType(Space(1), Char), st)
                        Exit Function
                    End If

                    Dim oTempStringBuilder As New System.Text.StringBuilder

                    For Each bin As Byte In byteArray
                        oTempStringBuilder.Append(Chr(bin))
                    Next

                    ByteArrayToString = oTempStringBuilder.ToString

                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>BENMGT and structure>M_PLAN_CODE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>BENMGT and structure>M_PLAN_CODE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim encoding As New System.Text.UnicodeEncoding()
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>BENMGT and structure>M_PLAN_CODE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>BENMGT and structure>M_PLAN_CODE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function
        End Structure 'QDBIStruct

    End Structure

End Class
