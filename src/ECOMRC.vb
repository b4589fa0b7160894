' Holds one supplier record as public fields and reports the unmanaged byte size of the record's
' layout for a chosen data format. GetSize picks one of two shared layout instances by the format
' string and measures it with Marshal.SizeOf. The fields carry a main name, address, phone and tax
' set, a parallel R-prefixed set, and audit stamps.
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase

Partial Public Class ECOMRC

    Public Sub New()
    End Sub

    Partial Public Structure D_ECOM_SUPPLIERS
        Implements IMasterfileRetriever

        ''' <summary>
        ''' Tag and ExtraData stay Nothing when the structure is created with its default
        ''' constructor; only New(dummy) allocates them.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean

        Public EcsuId As String
        Public EcsuId2 As String
        Public EcsuSupplier As String
        Public EcsuFirstName As String
        Public EcsuLastName As String
        Public EcsuName As String
        Public EcsuAddr1 As String
        Public EcsuAddr2 As String
        Public EcsuCity As String
        Public EcsuState As String
        Public EcsuZip As String
        Public EcsuPhoneAc As Integer
        Public EcsuPhoneNo As Integer
        Public EcsuFaxAc As Integer
        Public EcsuFaxNo As Integer
        Public EcsuTaxIdNo As String
        Public EcsuEmail As String
        Public EcsuRfirstName As String
        Public EcsuRlastName As String
        Public EcsuRname As String
        Public EcsuRaddr1 As String
        Public EcsuRaddr2 As String
        Public EcsuRcity As String
        Public EcsuRstate As String
        Public EcsuRzip As String
        Public EcsuRphoneAc As Integer
        Public EcsuRphoneNo As Integer
        Public EcsuRfaxAc As Integer
        Public EcsuRfaxNo As Integer
        Public EcsuRtaxIdNo As String
        Public EcsuRfu As String
        Public EcsuAuditId As String
        Public EcsuAuditDate As Date
        Public EcsuAuditTime As Integer

        ''' <summary>
        ''' These shared instances are created once and serve only as the sample value passed to
        ''' Marshal.SizeOf, so every record reports the same size.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct

        ''' <summary>
        ''' The dummy argument is ignored; it only gives the structure a constructor with a
        ''' parameter, which Visual Basic requires for a structure.
        ''' </summary>
        Public Sub New(dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub

        ''' <summary>
        ''' The value is trimmed and upper-cased first, so "QDBI", "qdbi" or " QDBI" selects
        ''' QDBIStruct. Any other value, including Nothing or "", sizes HPStruct.
        ''' </summary>
        Public Shared Function GetSize(DataFormatString As String) As Integer
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' A layout that cannot be marshaled raises an exception here, which is shown
                    ' in a message box and then rethrown as an ApplicationException carrying the
                    ' original message and stack trace.
                    Return Marshal.SizeOf(Of QDBIStruct)(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>ECOMRC and structure>D_ECOM_SUPPLIERS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>ECOMRC and structure>D_ECOM_SUPPLIERS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    ' This branch's error text uses the label GetSizeMPE, so search for that name
                    ' when tracing HPStruct sizing failures.
                    Return Marshal.SizeOf(Of HPStruct)(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>ECOMRC and structure>D_ECOM_SUPPLIERS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>ECOMRC and structure>D_ECOM_SUPPLIERS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function

    End Structure

End Class
