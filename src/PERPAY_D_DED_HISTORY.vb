' Holds one deduction history record as public fields, including parallel per-deduction arrays for
' schedules, codes, amounts, balances and percentages. The constructor allocates those arrays, and
' GetSize reports a record's byte length for a data format. It gets that length by marshaling the
' size of one of two shared layout structures, chosen by the format name.
Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase
Imports LorroZo.Util
Imports LorroZo.Typ

Partial Public Class PERPAY

#Region "Masterfile - D_DED_HISTORY"
Partial Public Structure D_DED_HISTORY
    Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

    Public Tag As Object 'User settable property
    Public ExtraData As Dictionary(Of String, Object) 'User settable property
    Public IsDirty As Boolean

    Public PdhDiSsn As String
    Public PdhSsn0 As Integer
    Public PdhSsn As Integer
    Public PdhWrNo As Integer
    Public PdhDatePaid As Date
    Public PdhDatePerStart As Date
    Public PdhDatePerEnd As Date
    Public PdhDateChanged As Date
    Public PdhAuditTime As Integer
    Public PdhOperId As String
    Public PdhSeq As String
    <ArraySize(5)> Public PdhDedSched() As String
    <ArraySize(5)> Public PdhDedCode() As Integer
    <ArraySize(5)> Public PdhEmpeAmt() As Double
    <ArraySize(5)> Public PdhEmprAmt() As Double
    Public PdhRule1 As String
    Public PdhDecBal1 As String
    Public PdhFlagRfu1 As String
    Public PdhRule2 As String
    Public PdhDecBal2 As String
    Public PdhFlagRfu2 As String
    Public PdhRule3 As String
    Public PdhDecBal3 As String
    Public PdhFlagRfu3 As String
    Public PdhRule4 As String
    Public PdhDecBal4 As String
    Public PdhFlagRfu4 As String
    Public PdhRule5 As String
    Public PdhDecBal5 As String
    Public PdhFlagRfu5 As String
    Public PdhRule6 As String
    Public PdhDecBal6 As String
    Public PdhFlagRfu6 As String
    <ArraySize(5)> Public PdhSubj() As Integer
    <ArraySize(5)> Public PdhType() As String
    <ArraySize(5)> Public PdhBalAmt() As Double
    <ArraySize(5)> Public PdhEmpePct() As Double
    <ArraySize(5)> Public PdhEmprPct() As Double

    ''' <summary>
    ''' These shared instances are only passed to Marshal.SizeOf in GetSize, so their layouts alone
    ''' set the reported record sizes.
    ''' </summary>
    Private Shared sHPInt As HPStruct = New HPStruct
    Private Shared sQDBIInt As QDBIStruct = New QDBIStruct

    ''' <summary>
    ''' The parameter is never read. This constructor allocates the arrays, which a default instance
    ''' leaves as Nothing, and it gives Tag and ExtraData fresh objects.
    ''' </summary>
    Public Sub New(ByVal dummy As String)
        Tag = New Object
        ExtraData = New Dictionary(Of String, Object)
        ' ReDim with an upper bound of 5 gives six elements, indices 0 through 5, for each
        ' per-deduction array.
        ReDim PdhDedSched(5)
        ReDim PdhDedCode(5)
        ReDim PdhEmpeAmt(5)
        ReDim PdhEmprAmt(5)
        ReDim PdhSubj(5)
        ReDim PdhType(5)
        ReDim PdhBalAmt(5)
        ReDim PdhEmpePct(5)
        ReDim PdhEmprPct(5)
    End Sub

    ''' <summary>
    ''' The name is trimmed and upper-cased before the comparison, so " qdbi " selects the QDBI
    ''' layout. Any other value, including an empty string, falls through to the HPStruct size.
    ''' </summary>
    Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
        If Trim(UCase(DataFormatString)) = "QDBI" Then
            Try
                Return Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
            Catch ex As Exception
                ' The message box blocks until it is dismissed, and only then is the exception
                ' thrown to the caller.
                Dim Msg As MsgBoxResult = MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>D_DED_HISTORY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>D_DED_HISTORY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        Else
            Try
                Return Runtime.InteropServices.Marshal.SizeOf(sHPInt)
            Catch ex As Exception
                Dim Msg As MsgBoxResult = MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>D_DED_HISTORY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>D_DED_HISTORY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End If
    End Function

End Structure
#End Region

End Class
