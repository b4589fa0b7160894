' Decodes one raw position record string into a D_PC_POSITION value, choosing between two layouts
' by a format name. FromString first hands the string to a layout-specific parser (sQDBIInt or
' sHPInt), then copies each parsed field into a fresh D_PC_POSITION through the QSSHPNET
' conversion helpers. The helpers turn raw text and numbers into display strings, numbers and
' dates. The two branches fill the same target fields, with a few exceptions noted below, so
' callers get one shape whichever format produced the data. Any failure is shown in a message box
' and then rethrown as an ApplicationException.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase
Partial Public Class PERPAY
	
    Partial Public Structure D_PC_POSITION
        Implements TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Returns a new D_PC_POSITION built from str and leaves the data fields of the instance it
        ''' is called on untouched, apart from sQDBIInt or sHPInt. Because this is a Structure, a
        ''' caller wanting to keep the result must assign it, for example pos = pos.FromString(raw,
        ''' "QDBI"). DataFormatString picks the layout, and str must match the layout that the
        ''' chosen parser expects.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_PC_POSITION
            ' Everything, including the parser call and every conversion, sits inside one Try. Any
            ' helper that throws on a malformed field aborts the whole record, so a half-filled
            ' tmp is never returned.
            Try

                ' The target is built fresh from the Nothing-argument constructor, so fields a
                ' branch does not assign keep whatever that constructor gives them. For example,
                ' Rfu is not assigned in the QDBI branch. The array slots written below (BenMaskX1
                ' and BenMaskX2 indexes 0 to 31, BonusCode 0 to 4) must already exist on tmp, or
                ' the indexed writes throw and fall into the Catch.
                Dim tmp As New D_PC_POSITION(Nothing)

                ' The format name is upper-cased and trimmed before matching, so "qdbi", " QDBI "
                ' and "Qdbi" all select the QDBI branch. Every other value falls to Case Else and
                ' is treated as the HP layout, including an empty string and any misspelling such
                ' as "QDB".
                Select Case Trim(UCase(DataFormatString))

                    ' QDBI layout: numbers go through HPUnsignedNumToVar or QDBISignedNumToVar,
                    ' and dates through HPUnsignedNumToVBDate. The district and year keys get
                    ' their own converters rather than plain string copying.
                    Case "QDBI"
                        'QDBI
                        sQDBIInt = sQDBIInt.FromString(str)

                        ' RefDi is passed through DeflateString with 2, "0" and True rather than
                        ' HPStrToVBStr, which the HP branch uses for the same field. Changing
                        ' these arguments alters how the key text comes out for QDBI records only.
                        tmp.RefDi = TELTANORNetBase.QSSHPNET.DeflateString(sQDBIInt.RefDi, 2, "0", True)
                        ' The year is converted by QDBIYearToVBStr with the literal "XX" as its
                        ' second argument. The HP branch copies RefYear as plain text instead, so
                        ' the two formats can yield differently shaped year strings.
                        tmp.RefYear = TELTANORNetBase.QSSHPNET.QDBIYearToVBStr(sQDBIInt.RefYear, "XX")
                        ' Code is read as an unsigned number with a final argument of 0, the same
                        ' as CodeFm, JobCat, JobCode, Location, SupPos, WorkCalendar and
                        ' MaxOverlapDays. Code and CodeFm share that argument with the HP branch.
                        tmp.Code = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.Code, 0)
                        ' The "from" key trio (RefDiFm, RefYearFm, CodeFm) uses exactly the same
                        ' converters and arguments as RefDi, RefYear and Code above. Keep the two
                        ' trios in step if one changes.
                        tmp.RefDiFm = TELTANORNetBase.QSSHPNET.DeflateString(sQDBIInt.RefDiFm, 2, "0", True)
                        tmp.RefYearFm = TELTANORNetBase.QSSHPNET.QDBIYearToVBStr(sQDBIInt.RefYearFm, "XX")
                        tmp.CodeFm = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.CodeFm, 0)
                        tmp.Dist = TELTANORNetBase.QSSHPNET.DeflateString(sQDBIInt.RefDi, 2, "0", True)
                        tmp.Year = TELTANORNetBase.QSSHPNET.QDBIYearToVBStr(sQDBIInt.RefYear, "XX")
                        tmp.SchedDi = TELTANORNetBase.QSSHPNET.DeflateString(sQDBIInt.RefDi, 2, "0", True)
                        tmp.SchedYr = TELTANORNetBase.QSSHPNET.QDBIYearToVBStr(sQDBIInt.RefYear, "XX")
                        ' Text fields such as SchedNo go through HPStrToVBStr in both branches, so
                        ' text handling is shared and only numeric and date handling differs by
                        ' format.
                        tmp.SchedNo = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.SchedNo)
                        ' QDBI dates are decoded with HPUnsignedNumToVBDate, while the HP branch
                        ' uses COMPToVBDate for the same fields. The same applies to EffDate,
                        ' StartDate, EndDate, BoardDate, ApplOpenDate and ApplCloseDate.
                        tmp.AuditDate = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.AuditDate)
                        ' AuditTime is read as an unsigned number here but through COMPToVar in
                        ' the HP branch. Both use a final argument of 0.
                        tmp.AuditTime = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.AuditTime, 0)
                        tmp.AuditId = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.AuditId)
                        tmp.EffDate = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.EffDate)
                        tmp.StartDate = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.StartDate)
                        tmp.EndDate = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.EndDate)
                        tmp.BoardDate = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.BoardDate)
                        tmp.Name = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.Name)
                        tmp.NameAbbr = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.NameAbbr)
                        tmp.Location = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.Location, 0)
                        tmp.Notice = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.Notice)
                        ' Signed amounts use QDBISignedNumToVar with a final argument of 2,
                        ' matching the final argument given to COMP3ToVar for PayRate in the HP
                        ' branch. BudgetPay, BudgetBenefits, Bonus, PerDiem, MonthsYear, DaysYear,
                        ' HoursDay and SSAmount follow the same pattern.
                        tmp.PayRate = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PayRate, 2)
                        tmp.BudgetPay = QSSHPNET.QDBISignedNumToVar(sQDBIInt.BudgetPay, 2)
                        tmp.BudgetBenefits = QSSHPNET.QDBISignedNumToVar(sQDBIInt.BudgetBenefits, 2)
                        tmp.Rfu6 = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.Rfu6)
                        tmp.DaysWeek = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.DaysWeek)
                        tmp.Shift = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.Shift)
                        tmp.PayType = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.PayType)
                        ' JobFte, BonusPct and FteMultiplier use a final argument of 4 instead of
                        ' 2. The HP branch gives those same three fields 4 as well, so this value
                        ' must be changed in both branches together.
                        tmp.JobFte = QSSHPNET.QDBISignedNumToVar(sQDBIInt.JobFte, 4)
                        tmp.JobCat = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.JobCat, 0)
                        tmp.JobCode = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.JobCode, 0)
                        tmp.SchedRange = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.SchedRange)
                        tmp.SchedStep = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.SchedStep)
                        tmp.CalcFlag = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.CalcFlag)
                        tmp.ExperienceType = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.ExperienceType)
                        tmp.ApplOpenDate = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.ApplOpenDate)
                        tmp.ApplCloseDate = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.ApplCloseDate)
                        tmp.SeniorityClass = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.SeniorityClass)
                        tmp.Bonus = QSSHPNET.QDBISignedNumToVar(sQDBIInt.Bonus, 2)
                        tmp.BonusPct = QSSHPNET.QDBISignedNumToVar(sQDBIInt.BonusPct, 4)
                        tmp.PerDiem = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PerDiem, 2)
                        tmp.SplitFlag = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.SplitFlag)
                        tmp.Rfu2 = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.Rfu2)
                        tmp.SupDiNo = TELTANORNetBase.QSSHPNET.DeflateString(sQDBIInt.RefDi, 2, "0", True)
                        tmp.SupPos = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.SupPos, 0)
                        tmp.Rfu3 = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.Rfu3)
                        tmp.ContractType = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.ContractType)
                        tmp.WorkCalendar = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.WorkCalendar, 0)
                        tmp.PositionStatus = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.PositionStatus)
                        tmp.RolloverStatus = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.RolloverStatus)
                        tmp.MonthsYear = QSSHPNET.QDBISignedNumToVar(sQDBIInt.MonthsYear, 2)
                        tmp.DaysYear = QSSHPNET.QDBISignedNumToVar(sQDBIInt.DaysYear, 2)
                        tmp.HoursDay = QSSHPNET.QDBISignedNumToVar(sQDBIInt.HoursDay, 2)
                        ' The parser exposes BenMaskX1 as 32 separately named members, _1 to _32.
                        ' They are copied one by one into array slots 0 to 31, so member _n lands
                        ' in index n-1; for example, BenMaskX1_32 goes to BenMaskX1(31).
                        tmp.BenMaskX1(0) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.BenMaskX1_1)
                        tmp.BenMaskX1(1) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.BenMaskX1_2)
                        tmp.BenMaskX1(2) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.BenMaskX1_3)
                        tmp.BenMaskX1(3) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.BenMaskX1_4)
                        tmp.BenMaskX1(4) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.BenMaskX1_5)
                        tmp.BenMaskX1(5) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.BenMaskX1_6)
                        tmp.BenMaskX1(6) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.BenMaskX1_7)
                        tmp.BenMaskX1(7) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.BenMaskX1_8)
                        tmp.BenMaskX1(8) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.BenMaskX1_9)
                        tmp.BenMaskX1(9) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.BenMaskX1_10)
                        tmp.BenMaskX1(10) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.BenMaskX1_11)
                        tmp.BenMaskX1(11) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.BenMaskX1_12)
                        tmp.BenMaskX1(12) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.BenMaskX1_13)
                        tmp.BenMaskX1(13) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.BenMaskX1_14)
                        tmp.BenMaskX1(14) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.BenMaskX1_15)
                        tmp.BenMaskX1(15) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.BenMaskX1_16)
                        tmp.BenMaskX1(16) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.BenMaskX1_17)
                        tmp.BenMaskX1(17) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.BenMaskX1_18)
                        tmp.BenMaskX1(18) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.BenMaskX1_19)
                        tmp.BenMaskX1(19) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.BenMaskX1_20)
                        tmp.BenMaskX1(20) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.BenMaskX1_21)
                        tmp.BenMaskX1(21) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.BenMaskX1_22)
                        tmp.BenMaskX1(22) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.BenMaskX1_23)
                        tmp.BenMaskX1(23) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.BenMaskX1_24)
                        tmp.BenMaskX1(24) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.BenMaskX1_25)
                        tmp.BenMaskX1(25) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.BenMaskX1_26)
                        tmp.BenMaskX1(26) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.BenMaskX1_27)
                        tmp.BenMaskX1(27) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.BenMaskX1_28)
                        tmp.BenMaskX1(28) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.BenMaskX1_29)
                        tmp.BenMaskX1(29) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.BenMaskX1_30)
                        tmp.BenMaskX1(30) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.BenMaskX1_31)
                        tmp.BenMaskX1(31) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.BenMaskX1_32)
                        ' FteMultiplier uses a final argument of 4, the same as JobFte, so the two
                        ' can be compared or combined on the same scale.
                        tmp.FteMultiplier = QSSHPNET.QDBISignedNumToVar(sQDBIInt.FteMultiplier, 4)
                        tmp.JobSharingRule = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.JobSharingRule)
                        tmp.UsePosForBens = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.UsePosForBens)
                        tmp.OpenProjFlag = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.OpenProjFlag)
                        tmp.FlagRfu = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.FlagRfu)
                        tmp.Comment = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.Comment)
                        ' The five BonusCode_1 to BonusCode_5 members fill array slots 0 to 4 with
                        ' the same one-off mapping used for the mask arrays.
                        tmp.BonusCode(0) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.BonusCode_1)
                        tmp.BonusCode(1) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.BonusCode_2)
                        tmp.BonusCode(2) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.BonusCode_3)
                        tmp.BonusCode(3) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.BonusCode_4)
                        tmp.BonusCode(4) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.BonusCode_5)
                        ' BenMaskX2 follows the same rule as BenMaskX1: 32 named members go into
                        ' slots 0 to 31, with _n stored at index n-1.
                        tmp.BenMaskX2(0) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.BenMaskX2_1)
                        tmp.BenMaskX2(1) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.BenMaskX2_2)
                        tmp.BenMaskX2(2) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.BenMaskX2_3)
                        tmp.BenMaskX2(3) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.BenMaskX2_4)
                        tmp.BenMaskX2(4) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.BenMaskX2_5)
                        tmp.BenMaskX2(5) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.BenMaskX2_6)
                        tmp.BenMaskX2(6) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.BenMaskX2_7)
                        tmp.BenMaskX2(7) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.BenMaskX2_8)
                        tmp.BenMaskX2(8) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.BenMaskX2_9)
                        tmp.BenMaskX2(9) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.BenMaskX2_10)
                        tmp.BenMaskX2(10) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.BenMaskX2_11)
                        tmp.BenMaskX2(11) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.BenMaskX2_12)
                        tmp.BenMaskX2(12) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.BenMaskX2_13)
                        tmp.BenMaskX2(13) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.BenMaskX2_14)
                        tmp.BenMaskX2(14) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.BenMaskX2_15)
                        tmp.BenMaskX2(15) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.BenMaskX2_16)
                        tmp.BenMaskX2(16) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.BenMaskX2_17)
                        tmp.BenMaskX2(17) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.BenMaskX2_18)
                        tmp.BenMaskX2(18) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.BenMaskX2_19)
                        tmp.BenMaskX2(19) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.BenMaskX2_20)
                        tmp.BenMaskX2(20) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.BenMaskX2_21)
                        tmp.BenMaskX2(21) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.BenMaskX2_22)
                        tmp.BenMaskX2(22) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.BenMaskX2_23)
                        tmp.BenMaskX2(23) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.BenMaskX2_24)
                        tmp.BenMaskX2(24) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.BenMaskX2_25)
                        tmp.BenMaskX2(25) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.BenMaskX2_26)
                        tmp.BenMaskX2(26) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.BenMaskX2_27)
                        tmp.BenMaskX2(27) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.BenMaskX2_28)
                        tmp.BenMaskX2(28) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.BenMaskX2_29)
                        tmp.BenMaskX2(29) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.BenMaskX2_30)
                        tmp.BenMaskX2(30) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.BenMaskX2_31)
                        tmp.BenMaskX2(31) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.BenMaskX2_32)
                        ' MaxOverlapDays is decoded identically in both branches, as an unsigned
                        ' number with 0.
                        tmp.MaxOverlapDays = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.MaxOverlapDays, 0)
                        ' SSType, SSFteFactor and SSAmount are assigned only in the QDBI branch,
                        ' and Rfu only in the HP branch. Any field present in one layout keeps the
                        ' constructor default when the other layout is read.
                        tmp.SSType = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.SSType)
                        ' SSFteFactor is copied as text here, while the neighbouring SSAmount is
                        ' decoded as a signed number.
                        tmp.SSFteFactor = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.SSFteFactor)
                        tmp.SSAmount = QSSHPNET.QDBISignedNumToVar(sQDBIInt.SSAmount, 2)

                    ' HP layout: any format name other than QDBI lands here. Numbers and dates are
                    ' decoded with the COMP helpers, and key fields are copied as plain text.
                    Case Else

                        'HP

                        sHPInt = sHPInt.FromString(str)

                        ' Here RefDi, RefYear and their "from" copies are taken verbatim as text
                        ' through HPStrToVBStr, with no DeflateString or year conversion.
                        tmp.RefDi = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.RefDi)
                        tmp.RefYear = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.RefYear)
                        tmp.Code = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(sHPInt.Code, 0)
                        tmp.RefDiFm = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.RefDiFm)
                        tmp.RefYearFm = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.RefYearFm)
                        tmp.CodeFm = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(sHPInt.CodeFm, 0)
                        ' Dist and Year are read from their own members as unsigned numbers with
                        ' 0. SchedDi and SchedYr are likewise read from their own members, as
                        ' text.
                        tmp.Dist = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(sHPInt.Dist, 0)
                        tmp.Year = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(sHPInt.Year, 0)
                        tmp.SchedDi = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.SchedDi)
                        tmp.SchedYr = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.SchedYr)
                        tmp.SchedNo = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.SchedNo)
                        ' Audit and other dates go through COMPToVBDate. Audit time and the
                        ' numeric codes go through COMPToVar with a final argument of 0.
                        tmp.AuditDate = TELTANORNetBase.QSSHPNET.COMPToVBDate(sHPInt.AuditDate)
                        tmp.AuditTime = TELTANORNetBase.QSSHPNET.COMPToVar(sHPInt.AuditTime, 0)
                        tmp.AuditId = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.AuditId)
                        tmp.EffDate = TELTANORNetBase.QSSHPNET.COMPToVBDate(sHPInt.EffDate)
                        tmp.StartDate = TELTANORNetBase.QSSHPNET.COMPToVBDate(sHPInt.StartDate)
                        tmp.EndDate = TELTANORNetBase.QSSHPNET.COMPToVBDate(sHPInt.EndDate)
                        tmp.BoardDate = TELTANORNetBase.QSSHPNET.COMPToVBDate(sHPInt.BoardDate)
                        tmp.Name = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.Name)
                        tmp.NameAbbr = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.NameAbbr)
                        ' Location, JobCat, JobCode and WorkCalendar use COMPToVar here, while the
                        ' QDBI branch uses HPUnsignedNumToVar for them. All of these calls keep
                        ' the final argument 0.
                        tmp.Location = TELTANORNetBase.QSSHPNET.COMPToVar(sHPInt.Location, 0)
                        tmp.Notice = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.Notice)
                        ' COMP3ToVar takes two numbers. The last one matches the QDBI branch's
                        ' argument for the same field (2 here), while the middle one varies by
                        ' field. PayRate, Bonus, MonthsYear, DaysYear and HoursDay get 5;
                        ' BudgetPay and BudgetBenefits get 9.
                        tmp.PayRate = TELTANORNetBase.QSSHPNET.COMP3ToVar(sHPInt.PayRate, 5, 2)
                        tmp.BudgetPay = TELTANORNetBase.QSSHPNET.COMP3ToVar(sHPInt.BudgetPay, 9, 2)
                        tmp.BudgetBenefits = TELTANORNetBase.QSSHPNET.COMP3ToVar(sHPInt.BudgetBenefits, 9, 2)
                        tmp.Rfu6 = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.Rfu6)
                        tmp.DaysWeek = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.DaysWeek)
                        tmp.Shift = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.Shift)
                        tmp.PayType = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.PayType)
                        ' JobFte, BonusPct and FteMultiplier use the pair 3 and 4. The trailing 4
                        ' agrees with the QDBI branch's argument for these fields.
                        tmp.JobFte = TELTANORNetBase.QSSHPNET.COMP3ToVar(sHPInt.JobFte, 3, 4)
                        tmp.JobCat = TELTANORNetBase.QSSHPNET.COMPToVar(sHPInt.JobCat, 0)
                        tmp.JobCode = TELTANORNetBase.QSSHPNET.COMPToVar(sHPInt.JobCode, 0)
                        tmp.SchedRange = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.SchedRange)
                        tmp.SchedStep = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.SchedStep)
                        tmp.CalcFlag = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.CalcFlag)
                        tmp.ExperienceType = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.ExperienceType)
                        tmp.ApplOpenDate = TELTANORNetBase.QSSHPNET.COMPToVBDate(sHPInt.ApplOpenDate)
                        tmp.ApplCloseDate = TELTANORNetBase.QSSHPNET.COMPToVBDate(sHPInt.ApplCloseDate)
                        tmp.SeniorityClass = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.SeniorityClass)
                        tmp.Bonus = TELTANORNetBase.QSSHPNET.COMP3ToVar(sHPInt.Bonus, 5, 2)
                        tmp.BonusPct = TELTANORNetBase.QSSHPNET.COMP3ToVar(sHPInt.BonusPct, 3, 4)
                        tmp.PerDiem = TELTANORNetBase.QSSHPNET.COMPToVar(sHPInt.PerDiem, 2)
                        tmp.SplitFlag = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.SplitFlag)
                        tmp.Rfu2 = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.Rfu2)
                        ' SupDiNo is copied as text from its own member, and SupPos is read as an
                        ' unsigned number with 0.
                        tmp.SupDiNo = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.SupDiNo)
                        tmp.SupPos = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(sHPInt.SupPos, 0)
                        tmp.Rfu3 = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.Rfu3)
                        tmp.ContractType = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.ContractType)
                        tmp.WorkCalendar = TELTANORNetBase.QSSHPNET.COMPToVar(sHPInt.WorkCalendar, 0)
                        tmp.PositionStatus = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.PositionStatus)
                        tmp.RolloverStatus = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.RolloverStatus)
                        tmp.MonthsYear = TELTANORNetBase.QSSHPNET.COMP3ToVar(sHPInt.MonthsYear, 5, 2)
                        tmp.DaysYear = TELTANORNetBase.QSSHPNET.COMP3ToVar(sHPInt.DaysYear, 5, 2)
                        tmp.HoursDay = TELTANORNetBase.QSSHPNET.COMP3ToVar(sHPInt.HoursDay, 5, 2)
                        ' The 32 named BenMaskX1 members again map to array indexes 0 to 31,
                        ' member _n to index n-1, exactly as in the QDBI branch.
                        tmp.BenMaskX1(0) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.BenMaskX1_1)
                        tmp.BenMaskX1(1) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.BenMaskX1_2)
                        tmp.BenMaskX1(2) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.BenMaskX1_3)
                        tmp.BenMaskX1(3) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.BenMaskX1_4)
                        tmp.BenMaskX1(4) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.BenMaskX1_5)
                        tmp.BenMaskX1(5) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.BenMaskX1_6)
                        tmp.BenMaskX1(6) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.BenMaskX1_7)
                        tmp.BenMaskX1(7) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.BenMaskX1_8)
                        tmp.BenMaskX1(8) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.BenMaskX1_9)
                        tmp.BenMaskX1(9) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.BenMaskX1_10)
                        tmp.BenMaskX1(10) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.BenMaskX1_11)
                        tmp.BenMaskX1(11) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.BenMaskX1_12)
                        tmp.BenMaskX1(12) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.BenMaskX1_13)
                        tmp.BenMaskX1(13) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.BenMaskX1_14)
                        tmp.BenMaskX1(14) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.BenMaskX1_15)
                        tmp.BenMaskX1(15) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.BenMaskX1_16)
                        tmp.BenMaskX1(16) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.BenMaskX1_17)
                        tmp.BenMaskX1(17) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.BenMaskX1_18)
                        tmp.BenMaskX1(18) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.BenMaskX1_19)
                        tmp.BenMaskX1(19) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.BenMaskX1_20)
                        tmp.BenMaskX1(20) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.BenMaskX1_21)
                        tmp.BenMaskX1(21) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.BenMaskX1_22)
                        tmp.BenMaskX1(22) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.BenMaskX1_23)
                        tmp.BenMaskX1(23) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.BenMaskX1_24)
                        tmp.BenMaskX1(24) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.BenMaskX1_25)
                        tmp.BenMaskX1(25) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.BenMaskX1_26)
                        tmp.BenMaskX1(26) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.BenMaskX1_27)
                        tmp.BenMaskX1(27) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.BenMaskX1_28)
                        tmp.BenMaskX1(28) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.BenMaskX1_29)
                        tmp.BenMaskX1(29) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.BenMaskX1_30)
                        tmp.BenMaskX1(30) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.BenMaskX1_31)
                        tmp.BenMaskX1(31) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.BenMaskX1_32)
                        ' FteMultiplier uses the same 3 and 4 arguments as JobFte and BonusPct.
                        tmp.FteMultiplier = TELTANORNetBase.QSSHPNET.COMP3ToVar(sHPInt.FteMultiplier, 3, 4)
                        tmp.JobSharingRule = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.JobSharingRule)
                        tmp.UsePosForBens = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.UsePosForBens)
                        tmp.OpenProjFlag = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.OpenProjFlag)
                        tmp.FlagRfu = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.FlagRfu)
                        tmp.Comment = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.Comment)
                        ' The five bonus codes and the 32 BenMaskX2 members below use the same
                        ' 1-based-name to 0-based-index mapping as the QDBI branch.
                        tmp.BonusCode(0) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.BonusCode_1)
                        tmp.BonusCode(1) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.BonusCode_2)
                        tmp.BonusCode(2) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.BonusCode_3)
                        tmp.BonusCode(3) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.BonusCode_4)
                        tmp.BonusCode(4) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.BonusCode_5)
                        tmp.BenMaskX2(0) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.BenMaskX2_1)
                        tmp.BenMaskX2(1) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.BenMaskX2_2)
                        tmp.BenMaskX2(2) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.BenMaskX2_3)
                        tmp.BenMaskX2(3) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.BenMaskX2_4)
                        tmp.BenMaskX2(4) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.BenMaskX2_5)
                        tmp.BenMaskX2(5) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.BenMaskX2_6)
                        tmp.BenMaskX2(6) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.BenMaskX2_7)
                        tmp.BenMaskX2(7) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.BenMaskX2_8)
                        tmp.BenMaskX2(8) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.BenMaskX2_9)
                        tmp.BenMaskX2(9) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.BenMaskX2_10)
                        tmp.BenMaskX2(10) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.BenMaskX2_11)
                        tmp.BenMaskX2(11) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.BenMaskX2_12)
                        tmp.BenMaskX2(12) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.BenMaskX2_13)
                        tmp.BenMaskX2(13) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.BenMaskX2_14)
                        tmp.BenMaskX2(14) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.BenMaskX2_15)
                        tmp.BenMaskX2(15) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.BenMaskX2_16)
                        tmp.BenMaskX2(16) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.BenMaskX2_17)
                        tmp.BenMaskX2(17) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.BenMaskX2_18)
                        tmp.BenMaskX2(18) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.BenMaskX2_19)
                        tmp.BenMaskX2(19) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.BenMaskX2_20)
                        tmp.BenMaskX2(20) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.BenMaskX2_21)
                        tmp.BenMaskX2(21) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.BenMaskX2_22)
                        tmp.BenMaskX2(22) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.BenMaskX2_23)
                        tmp.BenMaskX2(23) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.BenMaskX2_24)
                        tmp.BenMaskX2(24) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.BenMaskX2_25)
                        tmp.BenMaskX2(25) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.BenMaskX2_26)
                        tmp.BenMaskX2(26) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.BenMaskX2_27)
                        tmp.BenMaskX2(27) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.BenMaskX2_28)
                        tmp.BenMaskX2(28) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.BenMaskX2_29)
                        tmp.BenMaskX2(29) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.BenMaskX2_30)
                        tmp.BenMaskX2(30) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.BenMaskX2_31)
                        tmp.BenMaskX2(31) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.BenMaskX2_32)
                        tmp.MaxOverlapDays = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(sHPInt.MaxOverlapDays, 0)
                        ' Rfu is filled only for the HP layout, and this branch assigns none of
                        ' the SS fields.
                        tmp.Rfu = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.Rfu)

                End Select

                ' Reached only after every assignment in the chosen branch has succeeded. The
                ' caller receives a complete value, never a partially converted one.
                Return tmp
            Catch ex As Exception

                ' The message box pops up before the exception is rethrown, so in an interactive
                ' session the call blocks until the user dismisses it. The text names the class
                ' and structure and carries the inner message and stack trace.
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>D_PC_POSITION.  message>" _
                        & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                ' A new ApplicationException is raised whose message embeds the same text. Only
                ' its string constructor is used, so the original exception is not attached as
                ' InnerException. Callers that need the detail must read it from the message, and
                ' must catch ApplicationException rather than the original exception type.
                Throw New System.ApplicationException("Error in Public FromString.  Class>PERPAY and structure>D_PC_POSITION.  message>" _
                        & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

            End Try

        End Function

    End Structure
End Class
