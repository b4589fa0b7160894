' Returns the unmanaged byte size of a LIABILITY record for a named data format by measuring
' either the QDBI or the HP marshalled layout. The size comes from Marshal.SizeOf applied to the
' sQDBIInt or sHPInt value. Any failure is first shown to the user in a blocking message box and
' then rethrown as an ApplicationException that carries the same text.
Partial Public Class GLDSYS
    Partial Public Structure LIABILITY
        Implements TELTANORNetBase.IMasterfileRetriever

        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            Dim intSize As Integer
            ' Any value other than "QDBI" (ignoring case and surrounding spaces), including Nothing, takes the HP layout branch.
            If String.Equals(Trim(DataFormatString), "QDBI", StringComparison.OrdinalIgnoreCase) Then
                Try
                    ' Marshal.SizeOf gives the marshalled size, which follows the structure's
                    ' layout and MarshalAs attributes and can differ from its managed size.
                    intSize = Runtime.InteropServices.Marshal.SizeOf(Of QDBIStruct)(sQDBIInt)
                Catch ex As Exception
                    ' The dialog must be dismissed before the exception on the next line is
                    ' thrown.
                    MsgBox("Error in GetSizeQDBI.  Class>GLDSYS and structure>LIABILITY.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString(), MsgBoxStyle.OkOnly)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>GLDSYS and structure>LIABILITY.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            Else
                Try
                    intSize = Runtime.InteropServices.Marshal.SizeOf(Of HPStruct)(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>GLDSYS and structure>LIABILITY.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString(), MsgBoxStyle.OkOnly)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>GLDSYS and structure>LIABILITY.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End If

            ' The result is in bytes; a failure in either branch throws instead of returning.
            Return intSize
        End Function
    End Structure
End Class
