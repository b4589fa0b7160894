Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase
Imports System
Imports System.Runtime.InteropServices
Partial Public Class GLDSYS
    Partial Structure EP_PAYMENT : Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)

        Public IsDirty As Boolean
        Public RefDist As String

        Public RefYear As String
        Public No As String
        Public DiNo As String
        Public YrNo As String
        Public DateEnt As Date 'int value in InternalStruct is converted to date in this class
        Public Status As String
        Public DatePaid As Date 'int value in InternalStruct is converted to date in this class
        Public WrNo As String
        Public InvDate As Date 'int value in InternalStruct is converted to date in this class
        Public InvNo As String
        Public Liq As Double
        Public Amount As Double
        Public Batch As Int32
        Public Flag As String
        Public Hold As String
        Public UTrate As Double
        Public UAmount As Double
        Public UOb4 As String
        Public UOb2 As String
        Public Em1099 As String
        Public ReconAmount As Double
        Public ReconObject As String
        Public DiscountPct As Double
        Public OverrideTrans As String

        Public Velposted As String
        Public DiscountFlag As String
        Public Filler As String
        Public ViDi As String
        Public ViVe As String
        Public ViInv As String
        Public VeAddrNo As String
        Public PaymentDueDate As Date 'int value in InternalStruct is converted to date in this class

        Public XDdStatus As String
        Public XDdAuditId As String
        Public XDdAuditDate As Date 'int value in InternalStruct is converted to date in this class
        Public XDdAuditTime As Int32 'int value in InternalStruct is converted to longint in this class
        Public DescRfu As String
        Public AuditDate As Date 'int value in InternalStruct is converted to date in this class
        Public AuditId As String
        Public AuditTime As Int32 'int value in InternalStruct is converted to longint in this class
        Public SeqNo As Int32 'int value in InternalStruct is converted to longint in this class

        ''' <summary>
        ''' GetSize only measures these; their contents do not affect the size.
        ''' </summary>
        Private Shared sHPInt As HPStruct = New HPStruct()
        Private Shared sQDBIInt As QDBIStruct = New QDBIStruct()

        ''' <summary>
        ''' Structures cannot declare a parameterless constructor, so this one takes an argument it
        ''' never reads. A default instance skips it and leaves Tag and ExtraData as Nothing, and
        ''' copies of the structure share the same Dictionary.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub

        ''' <summary>
        ''' Returns the marshaled record length. As in the trimmed, uppercased match in
        ''' D_WARRANT_ADDR.FromString, "QDBI" in any case, " qdbi" included, selects the relational
        ''' layout; any other value gives the native size.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    Return System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    ' Failures are shown in a message box and rethrown as ApplicationException
                    ' without the original exception attached.
                    MsgBox("Error in GetSizeQDBI.  Class>GLDSYS and structure>EP_PAYMENT.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>GLDSYS and structure>EP_PAYMENT.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                End Try
            Else
                Try
                    Return System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>GLDSYS and structure>EP_PAYMENT.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>GLDSYS and structure>EP_PAYMENT.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                End Try
            End If
        End Function

    End Structure
End Class
