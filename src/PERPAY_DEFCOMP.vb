Option Strict Off
Option Explicit On
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase.QSSHPNET
Imports LorroZo.TELTANORNetBase
Partial Public Class PERPAY


    Partial Public Structure D_EMP_CRED_COM  '=D-PERS-CRED fields mpe.dc.
        Implements IMasterfileRetriever
        ''' <summary>
        ''' A VB structure cannot declare a parameterless Sub New, so this takes a dummy argument
        ''' and ignores it. Tag and ExtraData are non-null only after this constructor; a default
        ''' instance leaves both Nothing.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Me.Tag = New Object
            Me.ExtraData = New Dictionary(Of String, Object)
        End Sub
#Region "  DECLARATIONS  "
        ''' <summary>
        ''' GetSize measures these instances. Their field values are never read there.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct

        '=D-PERS-CRED
        Public IsDirty As Boolean
#End Region
        ''' <summary>
        ''' GetSize - returns the internal structure size, in bytes, for the given data format.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' The name is trimmed and uppercased before it is compared, as in FromString.
            ' "qdbi" or " QDBI" therefore return the QDBI size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' SizeOf on the shared instance returns the unmanaged size of this structure's
                    ' own QDBI layout, not the credential record's layout.
                    Return Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>D_EMP_CRED_COM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>D_EMP_CRED_COM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    Return Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>D_EMP_CRED_COM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>D_EMP_CRED_COM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If

        End Function


        ''' <summary>
        ''' Tag - an object property.  Exposes a single object to allow user defined storage in the object.
        ''' </summary>
        Public Tag As Object
        ''' <summary>
        ''' Caller-defined extra values. It is a Dictionary, so a repeated key replaces the earlier
        ''' value when set through the indexer.
        ''' </summary>
        Public ExtraData As Dictionary(Of String, Object)


    End Structure

End Class
