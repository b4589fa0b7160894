' Holds per-instance state for M_DEGREE_TYPE and reports the byte length of one record in either
' the QDBI or the HP layout. GetSize measures shared instances of the two layout structures with
' Marshal.SizeOf, so no record has to be built first.
Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY

#Region " M_DEGREE_TYPE "

    Partial Public Structure M_DEGREE_TYPE
        Implements IMasterfileRetriever

        ''' <summary>
        ''' Tag and ExtraData stay Nothing in a default-initialized structure; only the String
        ''' constructor creates them.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)

        Public IsDirty As Boolean

        ''' <summary>
        ''' These shared instances serve every GetSize call and are used only to measure their
        ''' marshaled size.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct

        ''' <summary>
        ''' The argument is ignored. A VB Structure cannot declare its own parameterless Sub New, so
        ''' this overload is the way to get Tag and ExtraData created.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object()
            ExtraData = New Dictionary(Of String, Object)
        End Sub

        ''' <summary>
        ''' For example, " qdbi " returns the QDBI size, while "QDB" or an empty string returns the
        ''' HP size.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer

            ' Only "QDBI", after trimming and upper-casing, picks that layout. Any other value,
            ' Nothing included, returns the HP size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    GetSize = System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>M_DEGREE_TYPE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>M_DEGREE_TYPE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            Else
                Try
                    GetSize = System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>M_DEGREE_TYPE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>M_DEGREE_TYPE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End If

        End Function

    End Structure

#End Region

End Class
