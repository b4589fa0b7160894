Imports System.Runtime.InteropServices

Partial Public Class PERPAY
    Partial Public Structure XPI_D_BELRERA_RET_PCB
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

#Region "Fields"

        Public Tag As Object
        ''' <summary>
        ''' Holds extra information about specific record instance
        ''' </summary>
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
        ''' <summary>
        ''' District Number
        ''' </summary>
        Public PicbDiNo As String
        ''' <summary>
        ''' Pay Year
        ''' </summary>
        Public PicbYrNo As String
        ''' <summary>
        ''' Employee Id
        ''' </summary>
        Public PicbIdNo As String
        Public PicbSsn0 As String
        ''' <summary>
        ''' Social Security Number
        ''' </summary>
        Public PicbSsn As String
        ''' <summary>
        ''' Warrant Pay Record Number
        ''' </summary>
        Public PicbWrNo As String
        ''' <summary>
        ''' Employee Distribution Number
        ''' </summary>
        Public PicbDist As String
        Public PicbSsn20 As String
        Public PicbSsn2 As String
        ''' <summary>
        ''' Warrant Number
        ''' </summary>
        Public PicbWarrant As String
        ''' <summary>
        ''' Position Number
        ''' </summary>
        Public PicbPosition As String
        ''' <summary>
        ''' Position Job Code
        ''' </summary>
        Public PicbJobCode As String
        ''' <summary>
        ''' Position Sequence Number
        ''' </summary>
        Public PicbSeqNo As String
        ''' <summary>
        ''' Normal Contract Rate; duplicated in breakdowns
        ''' </summary>
        Public PicbRate As Double
        ''' <summary>
        ''' Normal Contract Units as originally keyed; duplicated in breakdowns
        ''' </summary>
        Public PicbUnits As Double
        ''' <summary>
        ''' Rate Type (See Position Data for Definitions)
        ''' </summary>
        Public PicbRateType As String
        ''' <summary>
        ''' 9 Codes - Position Data
        ''' </summary>
        Public PicbUnitType As String
        ''' <summary>
        ''' Pay Rate Formula (C=CYCLE, Y=YEAR)
        ''' </summary>
        Public PicbPayType As String
        ''' <summary>
        ''' Pay Deduction Profile (1-10)
        ''' </summary>
        Public PicbStaDedProfile As String
        ''' <summary>
        ''' Pay Schedule (See CODTAB Schedules)
        ''' </summary>
        Public PicbPaySchedule As String
        ''' <summary>
        ''' Payroll Beginning Date (CYYMMDD; "0" prefix on first pay date of a contract entry)
        ''' </summary>
        Public PicbPayrollBeg As String
        ''' <summary>
        ''' Payroll Ending Date (CYYMMDD; "0" prefix on last pay date of a contract entry)
        ''' </summary>
        Public PicbPayrollEnd As String
        ''' <summary>
        ''' Preset Pay Base (Pay Dollars w/out centavos; optional info for operators)
        ''' </summary>
        Public PicbRetBase As Double
        ''' <summary>
        ''' Codes defining allowed Retirement codes; Normally $ allowed
        ''' Can modify to exclude $ or to allow only $.
        ''' Really only has a function for Prime PERPOST files. If $ allowed
        ''' code precedes each listed code; otherwise, $ is prohibited.
        ''' </summary>
        Public PicbRetCodes As String
        Public PicbDateBegin As Date
        Public PicbDateEnd As Date
        ''' <summary>
        ''' Fixed Annual Contract Full Pay [FTE Contract Amounts]
        ''' </summary>
        Public PicbContractPay As Double
        ''' <summary>
        ''' Contract Control ("A" = Pay Actual; Blank = Estimate Pay)
        ''' Indicates if the full pay [FTE] amount should be used, or
        ''' should the pay be adjusted to match the actual [actual units].
        ''' </summary>
        Public PicbContractCtrl As String
        ''' <summary>
        ''' Fixed Annual Contract PAy Adjustment [FTE Contract Amounts]
        ''' </summary>
        Public PicbContractAdj As Double
        ''' <summary>
        ''' Work Schedule
        ''' </summary>
        Public PicbWorkSched As String
        ''' <summary>
        ''' Position Data User Field
        ''' </summary>
        Public PicbUserField As String
        ''' <summary>
        ''' Contract Active Status
        ''' </summary>
        Public PicbActive As String
        ''' <summary>
        ''' Contract Disposition Code
        ''' </summary>
        Public PicbDisposition As String
        ''' <summary>
        ''' The cue for this variable came from field 71-73 of the OLD
        ''' FABD position data.  It is blank except for the Education
        ''' Initiative (EI/ISP) code [001-175].
        ''' Valid codes and associated instructional unit values are in
        ''' the Position Data program.
        ''' </summary>
        Public PicbSui As String
        ''' <summary>
        ''' Benefit Program
        ''' </summary>
        Public PicbBen As String
        ''' <summary>
        ''' FICA Amount Group
        ''' </summary>
        Public PicbFicaGroup As String
        ''' <summary>
        ''' Alternate Positive Amounts
        ''' </summary>
        Public PicbPosFlag As String
        ''' <summary>
        ''' Overtime/Shift Differential Indicator
        ''' </summary>
        Public PicbOvertimeType As String
        ''' <summary>
        ''' Pay Unit Code
        ''' </summary>
        Public PicbPU As String
        ''' <summary>
        ''' History Source Code
        ''' </summary>
        Public PicbSource As String
        ''' <summary>
        ''' Master File Indicator
        ''' </summary>
        Public PicbMf As String
        ''' <summary>
        ''' Tax Exempt Gross Amount
        ''' </summary>
        Public PicbExtGross As Double
        ''' <summary>
        ''' Pay Adjustment Amount
        ''' </summary>
        Public PicbAdjAmt As Double
        ''' <summary>
        ''' Pay Adjustment Gross Amount
        ''' </summary>
        Public PicbAdjGross As Double
        ''' <summary>
        ''' Alternate Pay Cycle
        ''' </summary>
        Public PicbPayCycle As String
        ''' <summary>
        ''' Pay Deferral
        ''' </summary>
        Public PicbPayDefer As String
        ''' <summary>
        ''' Payroll Class
        ''' </summary>
        Public PicbPayClass As String
        ''' <summary>
        ''' Payroll Number
        ''' </summary>
        Public PicbPayrollNumber As String
        ''' <summary>
        ''' No-Pay Reason Code
        ''' </summary>
        Public PicbNoPaid As String
        ''' <summary>
        ''' No-Work Reason Code
        ''' </summary>
        Public PicbNoWork As String
        ''' <summary>
        ''' Maximum Subject Dollar Information
        ''' </summary>
        Public PicbMaxSubj As Integer
        ''' <summary>
        ''' Pay Subject Indicators
        ''' </summary>
        <ArraySize(19)> Public PicbSubj() As String
        ''' <summary>
        ''' Retirement Adjustment Dollars
        ''' </summary>
        Public PicbRetAdj As Object
        ''' <summary>
        ''' Retirement Code
        ''' </summary>
        <ArraySize(1)> Public PicbRetRule() As Integer
        ''' <summary>
        ''' Retirement Option Code
        ''' </summary>
        <ArraySize(1)> Public PicbRetOpt() As String
        ''' <summary>
        ''' Subject Gross Amount
        ''' </summary>
        <ArraySize(1)> Public PicbRetSGross() As Double
        ''' <summary>
        ''' Subject Paid Amount
        ''' </summary>
        <ArraySize(1)> Public PicbRetSPaid() As Double
        ''' <summary>
        ''' Subject Teacher Service Amount
        ''' </summary>
        <ArraySize(1)> Public PicbRetSTs() As Double
        ''' <summary>
        ''' Subject Employer Contribution Amount
        ''' </summary>
        <ArraySize(1)> Public PicbRetSEmpr() As Double
        ''' <summary>
        ''' Retroactive Subject Gross Amount
        ''' </summary>
        <ArraySize(1)> Public PicbRetroSGross() As Double
        ''' <summary>
        ''' Retroactive Subject Paid Amount
        ''' </summary>
        <ArraySize(1)> Public PicbRetroSPaid() As Double
        ''' <summary>
        ''' Unmodified Subject Gross Amount
        ''' </summary>
        <ArraySize(1)> Public PicbUnmodSGross() As Double
        ''' <summary>
        ''' Unmodified Subject Pay Amount
        ''' </summary>
        <ArraySize(1)> Public PicbUnmodSPaid() As Double
        ''' <summary>
        ''' OBSOLETE - RFU
        ''' </summary>
        Public PicbBalOfContract As String
        ''' <summary>
        ''' Reserved For Future Use
        ''' </summary>
        Public PicbRfu1 As String
        ''' <summary>
        ''' Position Sequence Number
        ''' Used only when there are two or more similar lines on the
        ''' contract with exactly the same period dates within an
        ''' E-code/Position Number. This is keyed and generated.
        ''' </summary>
        Public PicbPosSeqNo As String
        ''' <summary>
        ''' Position Data record OLD increments to one long field
        ''' Overflows to the next record when needeed
        ''' </summary>
        Public PicbJobCodePcf As String
        Public PicbPayBaseOver As String
        Public PicbRetBaseOver As String
        ''' <summary>
        ''' Rate Per Hour
        ''' </summary>
        Public PicbRateHr As Double
        ''' <summary>
        ''' Rate Per Day
        ''' </summary>
        Public PicbRateDa As Double
        ''' <summary>
        ''' Transfer Scheduled Step
        ''' </summary>
        Public PicbSched As String
        ''' <summary>
        ''' Salary Range
        ''' </summary>
        Public PicbRange As String
        ''' <summary>
        ''' Salary Step
        ''' </summary>
        Public PicbStep As String
        ''' <summary>
        ''' Number Of Days Worked Per Year
        ''' </summary>
        Public PicbDaysYear As Double
        ''' <summary>
        ''' Number Of Hours Worked Per Day
        ''' </summary>
        Public PicbHoursDay As Double
        ''' <summary>
        ''' Number Of Months Worked Per Year
        ''' </summary>
        Public PicbMonthsYear As Double
        ''' <summary>
        ''' Full Time Equivalency Unit
        ''' </summary>
        Public PicbFte As Double
        ''' <summary>
        ''' Work Calendar
        ''' </summary>
        Public PicbWorkCalendar As String
        ''' <summary>
        ''' Salary Range Work Location - Salary Index
        ''' </summary>
        Public PicbWorkLocation As String
        ''' <summary>
        ''' Salary Range Work Location - Business Unit
        ''' </summary>
        Public PicbBuNo As String
        ''' <summary>
        ''' Classification
        ''' </summary>
        Public PicbClass As String
        ''' <summary>
        ''' Linkage Code
        ''' </summary>
        Public PicbLinkage As String
        ''' <summary>
        ''' Contract Line Begin Date
        ''' </summary>
        Public PicbDateStartPcf As Date
        ''' <summary>
        ''' Contract Line End Date
        ''' </summary>
        Public PicbDateEndPcf As Date
        ''' <summary>
        ''' Base Pay
        ''' </summary>
        Public PicbBasePay As Double
        ''' <summary>
        ''' Base Retirement
        ''' </summary>
        Public PicbBaseRet As Double
        ''' <summary>
        ''' Bonus Pay
        ''' </summary>
        Public PicbPayBonus As Double
        ''' <summary>
        ''' Bonus Retirement
        ''' </summary>
        Public PicbRetBonus As Double
        ''' <summary>
        ''' FTE Distribution
        ''' </summary>
        <ArraySize(7)> Public PicbFteCode() As String
        ''' <summary>
        ''' Bonus Pay Percentage
        ''' </summary>
        Public PicbPayBonusPercent As Double
        ''' <summary>
        ''' Bonus Pay Amount (Percentage)
        ''' </summary>
        Public PicbPayBonusPctAmt As Double
        ''' <summary>
        ''' Bonus Retirement Amount (Percentage)
        ''' </summary>
        Public PicbRetBonusPctAmt As Double
        ''' <summary>
        ''' Bonus Code ($, 2-8)
        ''' </summary>
        <ArraySize(9)> Public PicbBonusCode() As String
        ''' <summary>
        ''' Bonus Pay
        ''' </summary>
        <ArraySize(9)> Public PicbBonusPay() As Double
        ''' <summary>
        ''' Bonus Retirement
        ''' </summary>
        <ArraySize(9)> Public PicbBonusRet() As Double
        ''' <summary>
        ''' Audit ID information
        ''' </summary>
        Public PicbAuditId As String
        Public PicbAuditDate As Date
        Public PicbAuditTime As Integer

        ''' <summary>
        ''' Shared instances with default values; GetSize measures their marshaled length to get the
        ''' record size for each format.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct

#End Region

        ''' <summary>
        ''' VB structures cannot declare a parameterless Sub New, so the argument exists only to
        ''' allow a constructor, and its value is ignored. An instance made with Dim or a plain New
        ''' skips this code, leaving Tag, ExtraData and every array as Nothing.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
            ' ReDim takes an upper bound, so 19 gives 20 elements, indexes 0 to 19. This matches
            ' ArraySize(19) on the field, so change the two together.
            ReDim PicbSubj(19)
            ' A bound of 1 gives two elements, indexes 0 and 1, matching ArraySize(1) on each
            ' retirement array below.
            ReDim PicbRetRule(1)
            ReDim PicbRetOpt(1)
            ReDim PicbRetSGross(1)
            ReDim PicbRetSPaid(1)
            ReDim PicbRetSTs(1)
            ReDim PicbRetSEmpr(1)
            ReDim PicbRetroSGross(1)
            ReDim PicbRetroSPaid(1)
            ReDim PicbUnmodSGross(1)
            ReDim PicbUnmodSPaid(1)
            ' A bound of 7 gives eight FTE distribution slots, matching ArraySize(7).
            ReDim PicbFteCode(7)
            ' A bound of 9 gives ten elements. Bonus code, pay and retirement all use this size
            ' and match ArraySize(9).
            ReDim PicbBonusCode(9)
            ReDim PicbBonusPay(9)
            ReDim PicbBonusRet(9)
        End Sub

        ''' <summary>
        ''' Returns the marshaled record length for a file format. Only "QDBI", after trimming and
        ''' upper-casing, selects the index layout. Any other value, Nothing included, gets the HP
        ''' layout size.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            Dim iret As Integer

            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' If the layout cannot be marshaled, the error is shown and then thrown. A
                    ' caller therefore never receives a default zero size in place of a real one.
                    iret = Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>XPI_D_BELRERA_RET_PCB.  " & _
                                            "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY " & _
                                        "and structure>XPI_D_BELRERA_RET_PCB.  " & _
                                            "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    ' Every format other than QDBI reaches this branch, so adding a new format
                    ' means adding a test above it.
                    iret = Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>XPI_D_BELRERA_RET_PCB.  " & _
                                            "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY " & _
                                        "and structure>XPI_D_BELRERA_RET_PCB.  " & _
                                            "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
            Return iret
        End Function

    End Structure

End Class
