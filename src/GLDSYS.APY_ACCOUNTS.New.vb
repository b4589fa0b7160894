' Holds one APY_ACCOUNTS record as a value type with public fields, plus two bookkeeping members,
' Tag and ExtraData, that the string constructor sets up. The shared GetSize method reports the
' unmanaged byte size of either the QDBIStruct or the HPStruct instance, picked by a format
' string. It shows a message box and rethrows if measuring fails.
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetShared

Partial Public Class GLDSYS

    Partial Public Structure APY_ACCOUNTS

        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

#Region " -- structure properties --"

        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean

        Public WrNo As String
        Public DiNo As String
        Public YrNo As String
        Public DatePaid As Date
        Public VeNo As String
        Public VeName As String
        Public RefType As String
        Public RefNo As String
        Public Acctclass As String
        Public Amount As Double
        Public LiabFlag As String
        Public UtFlag As String
        Public InvNo As String
        Public Aa1099Flag As String
        Public DiscountPct As Double
        Public OverrideTrans As String
        Public Velposted As String
        Public DiscountFlag As String
        Public Filler As String
        Public RcTransDate As Date
        Public RcVendorDesc As String
        Public RcVeNo As String
        Public RcObNo As String
        Public RcCheckNo As String
        Public ViDi As String
        Public ViVe As String
        Public ViInv As String
        Public AuditDate As Date
        Public AuditId As String
        Public AuditTime As Integer


#End Region

#Region " -- constructor --"
        ''' <summary>
        ''' VB structures cannot declare a parameterless Sub New, so this overload takes a string it
        ''' never reads. An instance made without it, such as a plain Dim, leaves Tag and ExtraData
        ''' as Nothing, and ExtraData lookups would then fail.
        ''' </summary>
        Public Sub New(ByVal dummy As String)

            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)

        End Sub
#End Region

#Region " -- declares --"
        ''' <summary>
        ''' These shared instances are created once and only passed to Marshal.SizeOf, so their
        ''' field values never affect the result.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct
#End Region

#Region " -- sizeof --"
        Public Shared Function GetSize( _
            ByVal DataFormatString As String) _
        As Integer

            ' The value is trimmed and upper-cased first, so "qdbi" also selects the QDBI size.
            ' Any other value, including an empty string or Nothing, falls through to the HP
            ' size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' Marshal.SizeOf measures the unmanaged layout, which can differ from the
                    ' managed size because of marshaling attributes and padding.
                    Return Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    ' The box appears before the throw, so an interactive user sees the error even
                    ' if a caller catches the exception.
                    MsgBox("Error in GetSizeQDBI.  " _
                        & "Class>GLDSYS and structure>APY_ACCOUNTS.  " _
                        & "message>" & ex.Message.ToString _
                        & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  " _
                        & "Class>GLDSYS and structure>APY_ACCOUNTS.  " _
                        & "message>" & ex.Message.ToString _
                        & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    Return Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    ' This branch's text says GetSizeMPE, which tells its messages apart from the
                    ' QDBI branch.
                    MsgBox("Error in GetSizeMPE.  " _
                        & "Class>GLDSYS and structure>APY_ACCOUNTS.  " _
                        & "message>" & ex.Message.ToString _
                        & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  " _
                        & "Class>GLDSYS and structure>APY_ACCOUNTS.  " _
                        & "message>" & ex.Message.ToString _
                        & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If

        End Function
#End Region

    End Structure

End Class
