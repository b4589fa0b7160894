' Reports the unmanaged byte width of a cross-reference record in one of two fixed layouts, chosen
' by a format name, and provides a constructor that allocates the structure's per-instance
' holders. GetSize measures a shared instance of the chosen layout with Marshal.SizeOf.
Imports LorroZo.TELTANORNetBase
Partial Public Class ECOMRC
    Partial Public Structure D_ECOM_SUP_XREF
        Implements IMasterfileRetriever
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean


        ''' <summary>
        ''' Marshal.SizeOf(Object) computes its result from the type's declared layout, so these
        ''' shared instances only need to exist; their field contents do not change the size
        ''' returned.
        ''' </summary>
        Private Shared sHPInt As D_ECOM_SUP_XREF.HPStruct = New D_ECOM_SUP_XREF.HPStruct
        Private Shared sQDBIInt As D_ECOM_SUP_XREF.QDBIStruct = New D_ECOM_SUP_XREF.QDBIStruct

        ''' <summary>
        ''' The name is trimmed and upper-cased first, so "qdbi" or " QDBI" also selects the QDBI
        ''' layout. Any other value, including Nothing or an empty string, returns the HPStruct
        ''' size.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    Return Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    ' A failure is shown in a modal message box and then rethrown wrapped in
                    ' ApplicationException, so the caller still gets an exception, but with the
                    ' original exception type replaced.
                    MsgBox("Error in GetSizeQDBI.  Class>ECOMRC and structure>D_ECOM_SUP_XREF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>ECOMRC and structure>D_ECOM_SUP_XREF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    Return Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>ECOMRC and structure>D_ECOM_SUP_XREF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>ECOMRC and structure>D_ECOM_SUP_XREF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function

        ''' <summary>
        ''' The argument is never read. This constructor is the path that gives Tag and ExtraData
        ''' fresh instances, since a default-initialized structure leaves both as Nothing.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Me.Tag = New Object
            Me.ExtraData = New Dictionary(Of String, Object)
        End Sub

    End Structure

End Class
