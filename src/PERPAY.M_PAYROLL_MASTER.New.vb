Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY

    Partial Public Structure M_PAYROLL_MASTER
        Implements IMasterfileRetriever

#Region " Data Members "
        ''' <summary>
        ''' The constructor sets this to a plain new Object, so it is never Nothing after
        ''' New(dummy).
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
        '+                             PAYROLL MASTER FILE                           +
        '+ File Name: PERPAY
        '+ Record number = DI-SSN                                                   +
        '+ COMMENTS:
        '+   * Tax Table fields are lined up with income code lines.
        '+     When new tax tables are entered, change these values.
        '+   * ATax lines are the same as TAI lines.
        '+   * Names and Addresses are stored in the PERSONNEL database &
        '+     masterfile.
        Public PpmDiSsn As String
        Public PpmSsn0 As Integer
        Public PpmSsn As Integer
        <ArraySize(4)> Public PpmAuditDate() As Date  'dd-mmm-yy
        ''' <summary>
        ''' ArraySize(0) still means one element, index 0.
        ''' </summary>
        <ArraySize(0)> Public PpmAuditId() As String  'employee id of changer
        ''' <summary>
        ''' ArraySize(5) gives six flags, 0 to 5, one more than PpmAtaxAmt and PpmAtaxDs hold.
        ''' </summary>
        <ArraySize(5)> Public PpmAtaxFlag() As String
        Public PpmAccruePayrollFlag As String  'Y=Accrue
        '  Payroll expense against the budget
        '  by paying salary/wages for regular hours worked in the current period and
        '  hours in lieu of which they are being paid in the next period.
        Public PpmAccrueFinalCheck As String 'Y=Accrue final check,
        '  obligating the appropriation against which the individual is only being
        '  paid for accrued compensatory overtime hours and annual leave earned
        '  but not taken.
        Public PpmSecRsNo As String  'Secondary retirement system number

        Public PpmPriUnitCode As String
        Public PpmSecUnitCode As String

        <ArraySize(4)> Public PpmAuditTime() As Integer
        <ArraySize(4)> Public PpmMStat() As String 'M=Married, S=Single, etc
        Public PpmMStat6 As String
        <ArraySize(4)> Public PpmExem() As Integer
        <ArraySize(4)> Public PpmExemA() As Integer
        <ArraySize(4)> Public PpmTaxCc() As String
        <ArraySize(4)> Public PpmExempt() As String 'Flag: Exempt From Taxes
        Public PpmExempt6 As String
        <ArraySize(4)> Public PpmSpecRule() As String
        Public PpmSpecRule6 As String
        <ArraySize(4)> Public PpmSpecAmt() As Double
        <ArraySize(4)> Public PpmAtaxAmt() As Double 'Tax Amount in Dollars
        <ArraySize(4)> Public PpmAtaxDs() As String  'Annual W/H & Override W/H DESCRIPTION

        Public PpmSubCode As String  'substitute code G/L, S/L, Loan, Withhold Accnt #
        Public PpmSuiCode As String  'SUI code for accruals
        'Deposit only account flag
        Public PpmDpoFlag As String 'Value may or may not be null.
        Public PpmPaySchedule As String 'Payroll schedule code
        Public PpmStaDedProfile As String 'Standard Deduction Profile
        '  Can be used to assign default payroll
        '  deductions
        Public PpmBankHoldFlag As String 'Employee Payroll Deposit Method code
        Public PpmBankRfu As String

        Public PpmPendRet As String ' Optional Retirement field
        Public PpmSmfStatus As String
        Public PpmApdPrenoteDate As Date
        '    ENTER DATE OF PRE-NOTE. THIS DATE IS MARKED WHEN PRE-NOTE IS PRINTED.
        Public PpmBankTrType As String 'Type of bank account: Code Tbl BKT
        '  ie. Checking, Savings, etc.
        Public PpmBankAbaNo As String 'bank number
        Public PpmBankAcctNo As String 'account number
        Public PpmCuAcctNo As String 'Credit Union account number

        'Temporary fields Needed to compile program code. Not in the table structure.
        Public PpmCheckSort1 As String
        Public PpmCheckSort2 As String
        Public PpmPcNo As Integer

        Public PpmEicMethod As String
        Public PpmAccruePayroll As String 'Y=Accrue
        Public PpmControlGroup As String
        Public PpmRetSystem As Integer
        Public PpmRsAc As String
        Public PpmRsGroup As String

        ''' <summary>
        ''' Typed Object, so the caller decides what kind of value is stored here and must cast it
        ''' when reading.
        ''' </summary>
        Public PpmRetRate As Object

        Public PpmRetMemberId As String 'retirement system member id (not same as employee id)

        <ArraySize(4)> Public PpmUserDefined() As String

        Public PpmLastCheckDate As Date
        Public PpmLastCheckNum As Integer
        Public PpmLastCheckAmt As Double

        '*** MTD Retirement Totals ***
        <ArraySize(2)> Public PpmMtdRetSGross() As Double
        <ArraySize(2)> Public PpmMtdRetSPaid() As Double

        '*** QTD Retirement Totals ***
        <ArraySize(2)> Public PpmQtdRetSGross() As Double
        <ArraySize(2)> Public PpmQtdRetSPaid() As Double

        '*** FTD Retirement Totals ***
        <ArraySize(2)> Public PpmFtdRetSGross() As Double
        <ArraySize(2)> Public PpmFtdRetSPaid() As Double

        Public PpmMtdHours As Double
        Public PpmMtdDays As Double
        Public PpmMtdGross As Double
        Public PpmFtdHours As Double
        Public PpmFtdDays As Double
        Public PpmFtdGross As Double
        Public PpmFtdSalReserve As Double
        Public PpmDueSalReserve As Double
        <ArraySize(4)> Public PpmOtherTotalsRfu() As Double

        '*** CtdReport Totals ***
        Public PpmCtdGross As Double
        Public PpmCtdCarGross As Double

        '*** CtdWages Totals ***
        <ArraySize(4)> Public PpmCtdImputedGross() As Double
        <ArraySize(4)> Public PpmCtdTaiGross() As Double
        <ArraySize(4)> Public PpmCtdTsa() As Double
        Public PpmCtdDefComp As Double
        <ArraySize(4)> Public PpmCtdNtxGross() As Double
        <ArraySize(4)> Public PpmCtdTaiTax() As Double

        '*** Ctd FICA Totals ***
        Public PpmCtdFicaGross As Double
        Public PpmCtdFica As Double
        Public PpmCtdMedicareGross As Double
        Public PpmCtdMedicare As Double
        Public PpmCtdSurvBen As Double
        Public PpmCtdSdiGross As Double
        Public PpmCtdSdi As Double
        Public PpmCtdSuiGross As Double
        Public PpmCtdSui As Double

        '*** Ctd Retirement Totals ***
        <ArraySize(2)> Public PpmCtdRetSPaid() As Double
        Public PpmCtdDed As Double
        Public PpmCtdEic As Double

        '*** CtdPay Totals ***
        Public PpmCtdNetPay As Double 'Net pay with EIC.
        <ArraySize(2)> Public PpmCtdRetSTs() As Double
        <ArraySize(2)> Public PpmCtdRetSEmpr() As Double
        Public PpmCtdFicaEmpr As Double
        Public PpmCtdMediEmpr As Double

        '*** CtdOther Rfu ***
        <ArraySize(2)> Public PpmCtdRfu() As Double
        ''' <summary>
        ''' ArraySize(1) gives two elements, 0 and 1.
        ''' </summary>
        <ArraySize(1)> Public PpmCtdRfu2() As Double

        Public PpmTai2020Flag As String
        Public PpmTai20202Jobs As String
        Public PpmTai2020RFUFlags As String
        <ArraySize(4)> Public Ppm2020RTaxAmt() As Double
        <ArraySize(4)> Public Ppm2020AWageAmt() As Double
        <ArraySize(4)> Public Ppm2020RWageAmt() As Double

#End Region

        ''' <summary>
        ''' One shared instance of each layout serves every record. They are only passed to
        ''' Marshal.SizeOf, so their field values never affect the result.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct

        ''' <summary>
        ''' Structures cannot declare a parameterless constructor, so this one takes a dummy
        ''' argument that is never read. A record made without it, by Dim or New with no arguments,
        ''' has every array and ExtraData set to Nothing.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object()
            ExtraData = New Dictionary(Of String, Object)
            ' ReDim takes the upper bound, not the count, so ReDim x(4) gives five elements, 0 to
            ' 4. Each bound here must match that field's ArraySize attribute, or the array and the
            ' declared size disagree.
            ReDim PpmAuditDate(4)
            ReDim PpmAuditId(0)
            ReDim PpmAtaxFlag(5)
            ReDim PpmAuditTime(4)
            ReDim PpmMStat(4)
            ReDim PpmExem(4)
            ReDim PpmExemA(4)
            ReDim PpmTaxCc(4)
            ReDim PpmExempt(4)
            ReDim PpmSpecRule(4)
            ReDim PpmSpecAmt(4)
            ReDim PpmAtaxAmt(4)
            ReDim PpmAtaxDs(4)
            ReDim PpmUserDefined(4)
            ReDim PpmMtdRetSGross(2)
            ReDim PpmMtdRetSPaid(2)
            ReDim PpmQtdRetSGross(2)
            ReDim PpmQtdRetSPaid(2)
            ReDim PpmFtdRetSGross(2)
            ReDim PpmFtdRetSPaid(2)
            ReDim PpmOtherTotalsRfu(4)
            ReDim PpmCtdImputedGross(4)
            ReDim PpmCtdTaiGross(4)
            ReDim PpmCtdTsa(4)
            ReDim PpmCtdNtxGross(4)
            ReDim PpmCtdTaiTax(4)
            ReDim PpmCtdRetSPaid(2)
            ReDim PpmCtdRetSTs(2)
            ReDim PpmCtdRetSEmpr(2)
            ReDim PpmCtdRfu(2)
            ReDim PpmCtdRfu2(1)
            ReDim Ppm2020RTaxAmt(4)
            ReDim Ppm2020AWageAmt(4)
            ReDim Ppm2020RWageAmt(4)
        End Sub

        ''' <summary>
        ''' Returns the marshalled size of HPStruct or QDBIStruct, not of M_PAYROLL_MASTER, whose
        ''' arrays and Object fields are references.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer

            ' The name is trimmed and upper-cased before the match, so "qdbi" also selects QDBI.
            ' Nothing, an empty string or any other value falls through to the HP size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    Return Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    ' The message box is shown before the exception is thrown, so execution waits
                    ' for it to be closed. Callers still receive the ApplicationException and must
                    ' handle it.
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>M_PAYROLL_MASTER.  message>" &
                    ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>M_PAYROLL_MASTER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    Return Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    ' This branch's text says GetSizeMPE, so a failure in the HP size shows up
                    ' under that name.
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>M_PAYROLL_MASTER.  message>" &
                    ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>M_PAYROLL_MASTER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If

        End Function

    End Structure 'PAYROLL_MASTER

End Class 'PERPAY
