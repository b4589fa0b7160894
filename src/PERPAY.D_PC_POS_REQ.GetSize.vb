' Returns the unmanaged byte size that Marshal.SizeOf reports for either sQDBIInt or sHPInt,
' chosen by a format string; on failure it shows a message box and then throws an
' ApplicationException.
Partial Public Class PERPAY


#Region "Master Files"

    Partial Public Structure D_PC_POS_REQ
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        Public Shared Function GetSize(DataFormatString As String) As Integer

            ' get the size of the HP or QDBI file based on the database copy

            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' Marshal.SizeOf gives the unmanaged layout size, which can differ from the
                    ' managed size, and throws if the value is Nothing or not marshalable.
                    Return System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                Catch ex As System.Exception
                    ' The message box blocks until it is closed; the same text is then thrown so
                    ' callers still see the failure.
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>D_PC_POS_REQ.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New System.ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>D_PC_POS_REQ.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            Else
                Try
                    Return System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                Catch ex As System.Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>D_PC_POS_REQ.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New System.ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>D_PC_POS_REQ.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End If

        End Function

    End Structure

#End Region


End Class
