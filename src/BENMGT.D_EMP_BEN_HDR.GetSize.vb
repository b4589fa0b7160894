' Reports the unmanaged byte size of one of two record layouts for D_EMP_BEN_HDR, chosen by a
' format string, and shows then rethrows any error.
Partial Public Class BENMGT

#Region "D_EMP_BEN_HDR Table Structure, Class and Interface"
    Partial Public Structure D_EMP_BEN_HDR
        Implements TELTANORNetBase.IMasterfileRetriever

        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' Matching ignores case and surrounding spaces, so " qdbi " picks the QDBI layout; any
            ' other string, including an empty one, falls through to the MPE/iX layout.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' Marshal.SizeOf gives the marshaled size, which can differ from the managed
                    ' size.
                    Return Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    ' A message box appears before the throw, and the new exception carries only
                    ' the original's text.
                    MsgBox("Error in GetSizeQDBI.  Class>BENMGT and structure>D_EMP_BEN_HDR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>BENMGT and structure>D_EMP_BEN_HDR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else ' Default to MPE/iX
                Try
                    Return Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>BENMGT and structure>D_EMP_BEN_HDR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>BENMGT and structure>D_EMP_BEN_HDR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function

    End Structure
#End Region

End Class
