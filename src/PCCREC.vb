Imports System.Runtime.InteropServices

Partial Public Class PERPAY

    Partial Public Structure PCCREC
        Implements TELTANORNetBase.IMasterfileRetriever

#Region " cTor "
        ''' <summary>
        ''' Structures cannot declare a parameterless Sub New, so this parameter lets initialization
        ''' run. Its value is ignored. A PCCREC made with plain New leaves Tag and ExtraData as
        ''' Nothing.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub
#End Region

        Public Tag As Object
        ''' <summary>
        ''' Copying a PCCREC copies this reference, so copies share one dictionary.
        ''' </summary>
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean

#Region " public_dBase "


        Public PccDiNo As Integer                    'NOTE: digitsOnly

        ''' <summary>
        ''' Nine digits fit in Integer (maximum 2,147,483,647), but leading zeros are dropped:
        ''' 012345678 is stored as 12345678.
        ''' </summary>
        Public PccSsn As Integer                    'NOTE: digitsOnly

        Public PccRecNumber As Integer                    'NOTE: digitsOnly

        Public PccRecType As String

        Public PccSeqNo As Integer                    'NOTE: digitsOnly

        Public PccVersion As String

        Public PccAcctSeqNo As Integer

        Public PccAcctclass As String

        Public PccPercent As Double

        Public PccUnits As Double

        Public PccFtdPaid As Double                  'NOTE: ftdpaid

        Public PccFtdUnits As Double                 'NOTE: ftdunits

        Public PccActive As String

        Public PccType As String

        Public PccSui As String

        Public PccBen As String

        Public PccFicaGroup As String

        Public PccAdj As String

        Public PccTwin As String

        Public PccMf As String

        Public PccExtGross As Double                 'NOTE: This is the group share amount calculated by strategy.

        Public PccAdjAmt As Double                   'NOTE:< This is the sum of amounts subjects produce in addition to a fixed amount. For half days this amount will be 50% of the amount produced for full days in addition to the base.

        Public PccAdjGross As Double

        Public PccAccruedAmount As Double            'NOTE: amount to be later movet into PccExtGross when paid.

        Public PccEarnedAmount As Double             'NOTE: running accumulator of PccExtGross

        Public PccAuditValidFlag As String

        Public PccAuditId As String

        Public PccAuditDate As Date

        Public PccRfu As String

#End Region

#Region "Retrieve_Methods"

        ''' <summary>
        ''' Shared instances are kept only for their marshalled layout when sizing.
        ''' </summary>
        Private Shared sHPInt As HPStruct = New HPStruct
        Private Shared sQDBIInt As QDBIStruct = New QDBIStruct

        ''' <summary>
        ''' "QDBI" selects the QDBI width, and any other value, including Nothing, selects the HP
        ''' width. The name is trimmed and upper-cased before the = test, so case and surrounding
        ''' spaces do not matter.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            Dim iSize As Integer
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    iSize = Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>PCCREC.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString(), MsgBoxStyle.OkOnly)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>PCCREC.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            Else
                Try
                    iSize = Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>PCCREC.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString(), MsgBoxStyle.OkOnly)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>PCCREC.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End If
            Return iSize
        End Function

#End Region

    End Structure

End Class
