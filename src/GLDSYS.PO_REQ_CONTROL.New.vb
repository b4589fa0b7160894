Option Strict Off
Imports TELTANOR.Utilities
Imports TELTANOR.DataSources
Imports TELTANOR.QCS20
Imports System.Data.SqlClient
Imports System.Runtime.InteropServices
Imports System.Runtime.Remoting.Messaging
Imports LorroZo.TELTANORNetBase.QSSHPNET

Partial Public Class GLDSYS
    Partial Public Structure PO_REQ_CONTROL
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever
        ''' <summary>
        ''' Tag and ExtraData are created only by the String constructor. They stay Nothing when the
        ''' structure is made with New PO_REQ_CONTROL.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
        ''' <summary>
        ''' These shared instances are read only for their marshalled size in GetSize.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct
        ''' <summary>
        ''' A Visual Basic structure cannot declare a parameterless constructor, so this overload
        ''' takes an argument it never reads. Every field starts at its default, and it
        ''' creates Tag and ExtraData so they are not Nothing.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' The name is trimmed and upper-cased here, as in PO_REQ_ADDTL.FromString. Any value
            ' that is not then equal to "QDBI" gets the HP size.
            If (Trim(UCase(DataFormatString)) = "QDBI") Then
                Try
                    Return Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                Catch err As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>GLDSYS and structure>PO_REQ_CONTROL.  message>" & (err.Message.ToString & ("<stacktrace>" & err.StackTrace.ToString)))
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>GLDSYS and structure>PO_REQ_CONTROL.  message>" & (err.Message.ToString & ("<stacktrace>" & err.StackTrace.ToString)))
                End Try
            Else
                Try
                    Return Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                Catch err As Exception
                    MsgBox("Error in GetSizeMPE.  Class>GLDSYS and structure>PO_REQ_CONTROL.  message>" & (err.Message.ToString & ("<stacktrace>" & err.StackTrace.ToString)))
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>GLDSYS and structure>PO_REQ_CONTROL.  message>" & (err.Message.ToString & ("<stacktrace>" & err.StackTrace.ToString)))
                End Try
            End If
        End Function
    End Structure    '(PO_REQ_CONTROL)
End Class '(GLDSYS)
