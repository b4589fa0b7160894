' Decodes one raw job-history record string into a PHST_D_JOB_HIST value, choosing between two
' record layouts by a format name. The QDBI format is parsed through the sQDBIInt layout member
' and every other format through sHPInt. In each case the layout's own FromString splits the text
' into raw fields, then each field is converted by a QSSHPNET helper into a string, Integer,
' Double or date on a fresh result. The layout member used is overwritten on each call and keeps
' the last parsed record afterward. Any failure is shown in a message box and rethrown as an
' ApplicationException.
Option Strict Off
Option Explicit On
Imports System.Data.OleDb
Imports LorroZo.TELTANORNetBase.Interfaces
Imports LorroZo.TELTANORNetBase
Partial Public Class PERPAY
#Region "Structures"

#Region "Historical Master Files"
    Partial Public Structure PHST_D_JOB_HIST
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

#Region "QSSNETInterface"
        ''' <summary>
        ''' str is the raw record text and DataFormatString picks how it is read. The method returns
        ''' a new value and does not fill the instance it is called on, apart from replacing the
        ''' sQDBIInt or sHPInt member with the parsed layout. Callers therefore use the return
        ''' value, as in rec = rec.FromString(line, "QDBI").
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As PHST_D_JOB_HIST
            ' The Try spans both branches, so a failure in layout parsing or in any single field
            ' conversion abandons the whole record; no partly filled result is ever returned.
            Try
                ' tRet is built with the Nothing-argument constructor rather than a default
                ' structure value. The indexed writes below need HoursDayWeek, UserField and Flag
                ' to already hold at least 7, 5 and 20 slots; if they do not, the resulting index
                ' or null error ends in the Catch.
                Dim tRet As PHST_D_JOB_HIST = New PHST_D_JOB_HIST(Nothing)
                ' Matching ignores case and surrounding blanks: " qdbi " becomes "QDBI" and takes
                ' the first branch. Every other value, including an empty string, Nothing or a
                ' name such as "HP", falls through to Case Else.
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        ' The layout's FromString cuts str into raw field values, and the result
                        ' is stored back into the member so each field below can be read from it.
                        ' Each field is then converted by type: HPStrToVBStr for text,
                        ' HPUnsignedNumToVar or QDBISignedNumToVar for numbers, and
                        ' HPUnsignedNumToVBDate for dates.
                        sQDBIInt = sQDBIInt.FromString(str)
                        ' The key fields here go through DeflateString with 2, "0" and True, not
                        ' the plain text conversion the Else branch uses for SsnDiNo.
                        tRet.SsnDiNo = QSSHPNET.DeflateString(sQDBIInt.SsnDiNo, 2, "0", True)
                        ' The helper returns a loosely typed value. CType to Integer throws an
                        ' OverflowException when the number is outside the Integer range, and that
                        ' error ends in the Catch like any other field error.
                        tRet.Ssn = CType(QSSHPNET.HPUnsignedNumToVar(sQDBIInt.Ssn, 0), Integer)
                        tRet.PosDiNo = QSSHPNET.DeflateString(sQDBIInt.SsnDiNo, 2, "0", True)
                        tRet.Position = CType(QSSHPNET.HPUnsignedNumToVar(sQDBIInt.Position, 0), Integer)
                        tRet.DiNo = QSSHPNET.HPStrToVBStr(sQDBIInt.SsnDiNo)
                        ' YearNo has its own QDBI year helper, called with the "XX" argument,
                        ' while the Else branch reads YearNo as plain text.
                        tRet.YearNo = QSSHPNET.QDBIYearToVBStr(sQDBIInt.YearNo, "XX")
                        tRet.LastName = QSSHPNET.HPStrToVBStr(sQDBIInt.LastName)
                        tRet.FirstName = QSSHPNET.HPStrToVBStr(sQDBIInt.FirstName)
                        tRet.MidInit = QSSHPNET.HPStrToVBStr(sQDBIInt.MidInit)
                        tRet.EmpType = QSSHPNET.HPStrToVBStr(sQDBIInt.EmpType)
                        tRet.BargUnitNo = QSSHPNET.HPStrToVBStr(sQDBIInt.BargUnitNo)
                        tRet.ReportCode = QSSHPNET.HPStrToVBStr(sQDBIInt.ReportCode)
                        tRet.ReportCodeName = QSSHPNET.HPStrToVBStr(sQDBIInt.ReportCodeName)
                        tRet.ReportCodeNameAbbr = QSSHPNET.HPStrToVBStr(sQDBIInt.ReportCodeNameAbbr)
                        tRet.ContractType = QSSHPNET.HPStrToVBStr(sQDBIInt.ContractType)
                        tRet.PosName = QSSHPNET.HPStrToVBStr(sQDBIInt.PosName)
                        tRet.PosNameAbbr = QSSHPNET.HPStrToVBStr(sQDBIInt.PosNameAbbr)
                        ' All dates in this branch come from the unsigned-number date helper, so
                        ' each date field must be stored that way in the QDBI layout.
                        tRet.PosStartDate = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.PosStartDate)
                        tRet.PosEndDate = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.PosEndDate)
                        tRet.PosComment = QSSHPNET.HPStrToVBStr(sQDBIInt.PosComment)
                        tRet.JobCat = CType(QSSHPNET.HPUnsignedNumToVar(sQDBIInt.JobCat, 0), Integer)
                        tRet.JobCatName = QSSHPNET.HPStrToVBStr(sQDBIInt.JobCatName)
                        tRet.JobCatNameAbbr = QSSHPNET.HPStrToVBStr(sQDBIInt.JobCatNameAbbr)
                        tRet.JobCode = CType(QSSHPNET.HPUnsignedNumToVar(sQDBIInt.JobCode, 0), Integer)
                        tRet.JobCodeName = QSSHPNET.HPStrToVBStr(sQDBIInt.JobCodeName)
                        tRet.JobCodeNameAbbr = QSSHPNET.HPStrToVBStr(sQDBIInt.JobCodeNameAbbr)
                        tRet.Location = CType(QSSHPNET.HPUnsignedNumToVar(sQDBIInt.Location, 0), Integer)
                        tRet.LocationName = QSSHPNET.HPStrToVBStr(sQDBIInt.LocationName)
                        tRet.LocationNameAbbr = QSSHPNET.HPStrToVBStr(sQDBIInt.LocationNameAbbr)
                        ' The second argument is paired across the two branches. Fte,
                        ' FteMultiplier, PercentOfPos and EoFte pass 4 here and 4 again as the
                        ' last argument in the Else branch, while the hours, days and money fields
                        ' pass 2. Changing one branch without the other would make the same field
                        ' read differently depending on the format.
                        tRet.Fte = CType(QSSHPNET.QDBISignedNumToVar(sQDBIInt.Fte, 4), Double)
                        tRet.FteMultiplier = CType(QSSHPNET.QDBISignedNumToVar(sQDBIInt.FteMultiplier, 4), Double)
                        tRet.FteStartDate = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.FteStartDate)
                        tRet.EmpPosStartDate = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.EmpPosStartDate)
                        tRet.EmpPosEndDate = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.EmpPosEndDate)
                        tRet.EmpPosComment = QSSHPNET.HPStrToVBStr(sQDBIInt.EmpPosComment)
                        tRet.PercentOfPos = CType(QSSHPNET.QDBISignedNumToVar(sQDBIInt.PercentOfPos, 4), Double)
                        tRet.HoursDay = CType(QSSHPNET.QDBISignedNumToVar(sQDBIInt.HoursDay, 2), Double)
                        ' The raw fields HoursDayWeek_1 to HoursDayWeek_7 go into array slots 0 to
                        ' 6, so each one-based suffix is one more than its array index.
                        tRet.HoursDayWeek(0) = CType(QSSHPNET.QDBISignedNumToVar(sQDBIInt.HoursDayWeek_1, 2), Double)
                        tRet.HoursDayWeek(1) = CType(QSSHPNET.QDBISignedNumToVar(sQDBIInt.HoursDayWeek_2, 2), Double)
                        tRet.HoursDayWeek(2) = CType(QSSHPNET.QDBISignedNumToVar(sQDBIInt.HoursDayWeek_3, 2), Double)
                        tRet.HoursDayWeek(3) = CType(QSSHPNET.QDBISignedNumToVar(sQDBIInt.HoursDayWeek_4, 2), Double)
                        tRet.HoursDayWeek(4) = CType(QSSHPNET.QDBISignedNumToVar(sQDBIInt.HoursDayWeek_5, 2), Double)
                        tRet.HoursDayWeek(5) = CType(QSSHPNET.QDBISignedNumToVar(sQDBIInt.HoursDayWeek_6, 2), Double)
                        tRet.HoursDayWeek(6) = CType(QSSHPNET.QDBISignedNumToVar(sQDBIInt.HoursDayWeek_7, 2), Double)
                        tRet.DaysYear = CType(QSSHPNET.QDBISignedNumToVar(sQDBIInt.DaysYear, 2), Double)
                        tRet.MonthsYear = CType(QSSHPNET.QDBISignedNumToVar(sQDBIInt.MonthsYear, 2), Double)
                        tRet.WorkCalDays = CType(QSSHPNET.QDBISignedNumToVar(sQDBIInt.WorkCalDays, 2), Double)
                        tRet.SalarySched = QSSHPNET.HPStrToVBStr(sQDBIInt.SalarySched)
                        tRet.RangeOrClass = QSSHPNET.HPStrToVBStr(sQDBIInt.RangeOrClass)
                        tRet.Step = QSSHPNET.HPStrToVBStr(sQDBIInt.Step)
                        tRet.CellAmount = CType(QSSHPNET.QDBISignedNumToVar(sQDBIInt.CellAmount, 2), Double)
                        tRet.AdvDate = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.AdvDate)
                        tRet.AdvSalarySched = QSSHPNET.HPStrToVBStr(sQDBIInt.AdvSalarySched)
                        tRet.AdvRangeOrClass = QSSHPNET.HPStrToVBStr(sQDBIInt.AdvRangeOrClass)
                        tRet.AdvStep = QSSHPNET.HPStrToVBStr(sQDBIInt.AdvStep)
                        tRet.AdvCellAmount = CType(QSSHPNET.QDBISignedNumToVar(sQDBIInt.AdvCellAmount, 2), Double)
                        tRet.Seniority = QSSHPNET.HPStrToVBStr(sQDBIInt.Seniority)
                        tRet.SeniorityName = QSSHPNET.HPStrToVBStr(sQDBIInt.SeniorityName)
                        tRet.SeniorityNameAbbr = QSSHPNET.HPStrToVBStr(sQDBIInt.SeniorityNameAbbr)
                        tRet.SeniorityHours = CType(QSSHPNET.QDBISignedNumToVar(sQDBIInt.SeniorityHours, 2), Double)
                        tRet.PerDiemDays = CType(QSSHPNET.QDBISignedNumToVar(sQDBIInt.PerDiemDays, 2), Double)
                        tRet.PayRateEo = CType(QSSHPNET.QDBISignedNumToVar(sQDBIInt.PayRateEo, 2), Double)
                        tRet.PayRatePpp = CType(QSSHPNET.QDBISignedNumToVar(sQDBIInt.PayRatePpp, 2), Double)
                        tRet.AnnualBase = CType(QSSHPNET.QDBISignedNumToVar(sQDBIInt.AnnualBase, 2), Double)
                        tRet.AddtlPay = CType(QSSHPNET.QDBISignedNumToVar(sQDBIInt.AddtlPay, 2), Double)
                        tRet.DegreePay = CType(QSSHPNET.QDBISignedNumToVar(sQDBIInt.DegreePay, 2), Double)
                        tRet.PercentBonus = CType(QSSHPNET.QDBISignedNumToVar(sQDBIInt.PercentBonus, 2), Double)
                        tRet.PerDiemBonus = CType(QSSHPNET.QDBISignedNumToVar(sQDBIInt.PerDiemBonus, 2), Double)
                        tRet.LongBonus = CType(QSSHPNET.QDBISignedNumToVar(sQDBIInt.LongBonus, 2), Double)
                        tRet.OtherBonus = CType(QSSHPNET.QDBISignedNumToVar(sQDBIInt.OtherBonus, 2), Double)
                        tRet.PafDate = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.PafDate)
                        tRet.PafId = QSSHPNET.HPStrToVBStr(sQDBIInt.PafId)
                        tRet.PafName = QSSHPNET.HPStrToVBStr(sQDBIInt.PafName)
                        tRet.PafNameAbbr = QSSHPNET.HPStrToVBStr(sQDBIInt.PafNameAbbr)
                        tRet.HireDate = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.HireDate)
                        tRet.TermDate = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.TermDate)
                        tRet.TermNo = QSSHPNET.HPStrToVBStr(sQDBIInt.TermNo)
                        tRet.TermName = QSSHPNET.HPStrToVBStr(sQDBIInt.TermName)
                        tRet.TermNameAbbr = QSSHPNET.HPStrToVBStr(sQDBIInt.TermNameAbbr)
                        tRet.EffectiveDate = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.EffectiveDate)
                        ' UserField_1 through UserField_5 land in slots 0 through 4, again shifted
                        ' down by one.
                        tRet.UserField(0) = QSSHPNET.HPStrToVBStr(sQDBIInt.UserField_1)
                        tRet.UserField(1) = QSSHPNET.HPStrToVBStr(sQDBIInt.UserField_2)
                        tRet.UserField(2) = QSSHPNET.HPStrToVBStr(sQDBIInt.UserField_3)
                        tRet.UserField(3) = QSSHPNET.HPStrToVBStr(sQDBIInt.UserField_4)
                        tRet.UserField(4) = QSSHPNET.HPStrToVBStr(sQDBIInt.UserField_5)
                        tRet.AdjStartDate = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.AdjStartDate)
                        tRet.EffDate = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.EffDate)
                        tRet.EoFte = CType(QSSHPNET.QDBISignedNumToVar(sQDBIInt.EoFte, 4), Double)
                        tRet.MaGroup = QSSHPNET.HPStrToVBStr(sQDBIInt.MaGroup)
                        tRet.W4ControlGroup = QSSHPNET.HPStrToVBStr(sQDBIInt.W4ControlGroup)
                        tRet.PayHourlyRate = CType(QSSHPNET.QDBISignedNumToVar(sQDBIInt.PayHourlyRate, 2), Double)
                        tRet.PayBaseRet = CType(QSSHPNET.QDBISignedNumToVar(sQDBIInt.PayBaseRet, 2), Double)
                        tRet.Rfu = QSSHPNET.HPStrToVBStr(sQDBIInt.Rfu)
                        ' The twenty flag fields are copied as text into Flag(0) to Flag(19); no
                        ' flag is interpreted here.
                        tRet.Flag(0) = QSSHPNET.HPStrToVBStr(sQDBIInt.Flag_1)
                        tRet.Flag(1) = QSSHPNET.HPStrToVBStr(sQDBIInt.Flag_2)
                        tRet.Flag(2) = QSSHPNET.HPStrToVBStr(sQDBIInt.Flag_3)
                        tRet.Flag(3) = QSSHPNET.HPStrToVBStr(sQDBIInt.Flag_4)
                        tRet.Flag(4) = QSSHPNET.HPStrToVBStr(sQDBIInt.Flag_5)
                        tRet.Flag(5) = QSSHPNET.HPStrToVBStr(sQDBIInt.Flag_6)
                        tRet.Flag(6) = QSSHPNET.HPStrToVBStr(sQDBIInt.Flag_7)
                        tRet.Flag(7) = QSSHPNET.HPStrToVBStr(sQDBIInt.Flag_8)
                        tRet.Flag(8) = QSSHPNET.HPStrToVBStr(sQDBIInt.Flag_9)
                        tRet.Flag(9) = QSSHPNET.HPStrToVBStr(sQDBIInt.Flag_10)
                        tRet.Flag(10) = QSSHPNET.HPStrToVBStr(sQDBIInt.Flag_11)
                        tRet.Flag(11) = QSSHPNET.HPStrToVBStr(sQDBIInt.Flag_12)
                        tRet.Flag(12) = QSSHPNET.HPStrToVBStr(sQDBIInt.Flag_13)
                        tRet.Flag(13) = QSSHPNET.HPStrToVBStr(sQDBIInt.Flag_14)
                        tRet.Flag(14) = QSSHPNET.HPStrToVBStr(sQDBIInt.Flag_15)
                        tRet.Flag(15) = QSSHPNET.HPStrToVBStr(sQDBIInt.Flag_16)
                        tRet.Flag(16) = QSSHPNET.HPStrToVBStr(sQDBIInt.Flag_17)
                        tRet.Flag(17) = QSSHPNET.HPStrToVBStr(sQDBIInt.Flag_18)
                        tRet.Flag(18) = QSSHPNET.HPStrToVBStr(sQDBIInt.Flag_19)
                        tRet.Flag(19) = QSSHPNET.HPStrToVBStr(sQDBIInt.Flag_20)
                        tRet.RecordId1 = QSSHPNET.HPStrToVBStr(sQDBIInt.RecordId1)
                        tRet.RecordId2 = QSSHPNET.HPStrToVBStr(sQDBIInt.RecordId2)
                        tRet.AuditAddId = QSSHPNET.HPStrToVBStr(sQDBIInt.AuditAddId)
                        ' Audit dates use the same unsigned date helper, while the audit times are
                        ' read as whole numbers with 0 as the second argument and cast to Integer.
                        tRet.AuditAddDate = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.AuditAddDate)
                        tRet.AuditAddTime = CType(QSSHPNET.HPUnsignedNumToVar(sQDBIInt.AuditAddTime, 0), Integer)
                        tRet.AuditChangeId = QSSHPNET.HPStrToVBStr(sQDBIInt.AuditChangeId)
                        tRet.AuditChangeDate = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.AuditChangeDate)
                        tRet.AuditChangeTime = CType(QSSHPNET.HPUnsignedNumToVar(sQDBIInt.AuditChangeTime, 0), Integer)

                    ' Reached for any format other than QDBI. The layout is read through sHPInt,
                    ' and most numeric and date fields are decoded with COMP helpers instead of
                    ' the helpers used in the QDBI branch.
                    Case Else
                        ' This is the same parsing step as in the QDBI branch, but into the sHPInt
                        ' member, so a call that takes this branch leaves sQDBIInt as it was.
                        sHPInt = sHPInt.FromString(str)
                        ' In this branch SsnDiNo, PosDiNo and DiNo each come from their own raw
                        ' field as plain text, with no padding step.
                        tRet.SsnDiNo = QSSHPNET.HPStrToVBStr(sHPInt.SsnDiNo)
                        ' Ssn0 is set only in this branch; a QDBI record leaves Ssn0 at whatever
                        ' the constructor gave it.
                        tRet.Ssn0 = CType(QSSHPNET.HPUnsignedNumToVar(sHPInt.Ssn0, 0), Integer)
                        tRet.Ssn = CType(QSSHPNET.HPUnsignedNumToVar(sHPInt.Ssn, 0), Integer)
                        tRet.PosDiNo = QSSHPNET.HPStrToVBStr(sHPInt.PosDiNo)
                        tRet.Position = CType(QSSHPNET.HPUnsignedNumToVar(sHPInt.Position, 0), Integer)
                        tRet.DiNo = QSSHPNET.HPStrToVBStr(sHPInt.DiNo)
                        tRet.YearNo = QSSHPNET.HPStrToVBStr(sHPInt.YearNo)
                        tRet.LastName = QSSHPNET.HPStrToVBStr(sHPInt.LastName)
                        tRet.FirstName = QSSHPNET.HPStrToVBStr(sHPInt.FirstName)
                        tRet.MidInit = QSSHPNET.HPStrToVBStr(sHPInt.MidInit)
                        tRet.EmpType = QSSHPNET.HPStrToVBStr(sHPInt.EmpType)
                        tRet.BargUnitNo = QSSHPNET.HPStrToVBStr(sHPInt.BargUnitNo)
                        tRet.ReportCode = QSSHPNET.HPStrToVBStr(sHPInt.ReportCode)
                        tRet.ReportCodeName = QSSHPNET.HPStrToVBStr(sHPInt.ReportCodeName)
                        tRet.ReportCodeNameAbbr = QSSHPNET.HPStrToVBStr(sHPInt.ReportCodeNameAbbr)
                        tRet.ContractType = QSSHPNET.HPStrToVBStr(sHPInt.ContractType)
                        tRet.PosName = QSSHPNET.HPStrToVBStr(sHPInt.PosName)
                        tRet.PosNameAbbr = QSSHPNET.HPStrToVBStr(sHPInt.PosNameAbbr)
                        ' Most dates in this branch are decoded by COMPToVBDate rather than by the
                        ' unsigned-number helper used for QDBI records.
                        tRet.PosStartDate = QSSHPNET.COMPToVBDate(sHPInt.PosStartDate)
                        tRet.PosEndDate = QSSHPNET.COMPToVBDate(sHPInt.PosEndDate)
                        tRet.PosComment = QSSHPNET.HPStrToVBStr(sHPInt.PosComment)
                        ' The 0 passed to COMPToVar matches the 0 used for JobCat in the QDBI
                        ' branch, and the result is cast to Integer under the same overflow rule.
                        tRet.JobCat = CType(QSSHPNET.COMPToVar(sHPInt.JobCat, 0), Integer)
                        tRet.JobCatName = QSSHPNET.HPStrToVBStr(sHPInt.JobCatName)
                        tRet.JobCatNameAbbr = QSSHPNET.HPStrToVBStr(sHPInt.JobCatNameAbbr)
                        tRet.JobCode = CType(QSSHPNET.COMPToVar(sHPInt.JobCode, 0), Integer)
                        tRet.JobCodeName = QSSHPNET.HPStrToVBStr(sHPInt.JobCodeName)
                        tRet.JobCodeNameAbbr = QSSHPNET.HPStrToVBStr(sHPInt.JobCodeNameAbbr)
                        tRet.Location = CType(QSSHPNET.COMPToVar(sHPInt.Location, 0), Integer)
                        tRet.LocationName = QSSHPNET.HPStrToVBStr(sHPInt.LocationName)
                        tRet.LocationNameAbbr = QSSHPNET.HPStrToVBStr(sHPInt.LocationNameAbbr)
                        ' COMP3ToVar takes two numbers. For every COMP3ToVar call in this branch,
                        ' the last number equals what the QDBI branch passes for the same field: 4
                        ' for Fte, FteMultiplier and PercentOfPos, and 2 for the others. The
                        ' middle number varies by field: 3 here, 5 for WorkCalDays and
                        ' SeniorityHours, and 9 for the pay and bonus amounts.
                        tRet.Fte = CType(QSSHPNET.COMP3ToVar(sHPInt.Fte, 3, 4), Double)
                        tRet.FteMultiplier = CType(QSSHPNET.COMP3ToVar(sHPInt.FteMultiplier, 3, 4), Double)
                        tRet.FteStartDate = QSSHPNET.COMPToVBDate(sHPInt.FteStartDate)
                        tRet.EmpPosStartDate = QSSHPNET.COMPToVBDate(sHPInt.EmpPosStartDate)
                        tRet.EmpPosEndDate = QSSHPNET.COMPToVBDate(sHPInt.EmpPosEndDate)
                        tRet.EmpPosComment = QSSHPNET.HPStrToVBStr(sHPInt.EmpPosComment)
                        tRet.PercentOfPos = CType(QSSHPNET.COMP3ToVar(sHPInt.PercentOfPos, 3, 4), Double)
                        ' Hours and day counts here use COMPToVar rather than COMP3ToVar, although
                        ' WorkCalDays a few lines down uses COMP3ToVar. Each call must match how
                        ' its field is stored in the record.
                        tRet.HoursDay = CType(QSSHPNET.COMPToVar(sHPInt.HoursDay, 2), Double)
                        tRet.HoursDayWeek(0) = CType(QSSHPNET.COMPToVar(sHPInt.HoursDayWeek_1, 2), Double)
                        tRet.HoursDayWeek(1) = CType(QSSHPNET.COMPToVar(sHPInt.HoursDayWeek_2, 2), Double)
                        tRet.HoursDayWeek(2) = CType(QSSHPNET.COMPToVar(sHPInt.HoursDayWeek_3, 2), Double)
                        tRet.HoursDayWeek(3) = CType(QSSHPNET.COMPToVar(sHPInt.HoursDayWeek_4, 2), Double)
                        tRet.HoursDayWeek(4) = CType(QSSHPNET.COMPToVar(sHPInt.HoursDayWeek_5, 2), Double)
                        tRet.HoursDayWeek(5) = CType(QSSHPNET.COMPToVar(sHPInt.HoursDayWeek_6, 2), Double)
                        tRet.HoursDayWeek(6) = CType(QSSHPNET.COMPToVar(sHPInt.HoursDayWeek_7, 2), Double)
                        tRet.DaysYear = CType(QSSHPNET.COMPToVar(sHPInt.DaysYear, 2), Double)
                        tRet.MonthsYear = CType(QSSHPNET.COMPToVar(sHPInt.MonthsYear, 2), Double)
                        tRet.WorkCalDays = CType(QSSHPNET.COMP3ToVar(sHPInt.WorkCalDays, 5, 2), Double)
                        tRet.SalarySched = QSSHPNET.HPStrToVBStr(sHPInt.SalarySched)
                        tRet.RangeOrClass = QSSHPNET.HPStrToVBStr(sHPInt.RangeOrClass)
                        tRet.Step = QSSHPNET.HPStrToVBStr(sHPInt.Step)
                        tRet.CellAmount = CType(QSSHPNET.COMP3ToVar(sHPInt.CellAmount, 9, 2), Double)
                        tRet.AdvDate = QSSHPNET.COMPToVBDate(sHPInt.AdvDate)
                        tRet.AdvSalarySched = QSSHPNET.HPStrToVBStr(sHPInt.AdvSalarySched)
                        tRet.AdvRangeOrClass = QSSHPNET.HPStrToVBStr(sHPInt.AdvRangeOrClass)
                        tRet.AdvStep = QSSHPNET.HPStrToVBStr(sHPInt.AdvStep)
                        tRet.AdvCellAmount = CType(QSSHPNET.COMP3ToVar(sHPInt.AdvCellAmount, 9, 2), Double)
                        tRet.Seniority = QSSHPNET.HPStrToVBStr(sHPInt.Seniority)
                        tRet.SeniorityName = QSSHPNET.HPStrToVBStr(sHPInt.SeniorityName)
                        tRet.SeniorityNameAbbr = QSSHPNET.HPStrToVBStr(sHPInt.SeniorityNameAbbr)
                        tRet.SeniorityHours = CType(QSSHPNET.COMP3ToVar(sHPInt.SeniorityHours, 5, 2), Double)
                        tRet.PerDiemDays = CType(QSSHPNET.COMPToVar(sHPInt.PerDiemDays, 2), Double)
                        tRet.PayRateEo = CType(QSSHPNET.COMP3ToVar(sHPInt.PayRateEo, 9, 2), Double)
                        tRet.PayRatePpp = CType(QSSHPNET.COMP3ToVar(sHPInt.PayRatePpp, 9, 2), Double)
                        tRet.AnnualBase = CType(QSSHPNET.COMP3ToVar(sHPInt.AnnualBase, 9, 2), Double)
                        tRet.AddtlPay = CType(QSSHPNET.COMP3ToVar(sHPInt.AddtlPay, 9, 2), Double)
                        tRet.DegreePay = CType(QSSHPNET.COMP3ToVar(sHPInt.DegreePay, 9, 2), Double)
                        tRet.PercentBonus = CType(QSSHPNET.COMP3ToVar(sHPInt.PercentBonus, 9, 2), Double)
                        tRet.PerDiemBonus = CType(QSSHPNET.COMP3ToVar(sHPInt.PerDiemBonus, 9, 2), Double)
                        tRet.LongBonus = CType(QSSHPNET.COMP3ToVar(sHPInt.LongBonus, 9, 2), Double)
                        tRet.OtherBonus = CType(QSSHPNET.COMP3ToVar(sHPInt.OtherBonus, 9, 2), Double)
                        tRet.PafDate = QSSHPNET.COMPToVBDate(sHPInt.PafDate)
                        tRet.PafId = QSSHPNET.HPStrToVBStr(sHPInt.PafId)
                        tRet.PafName = QSSHPNET.HPStrToVBStr(sHPInt.PafName)
                        tRet.PafNameAbbr = QSSHPNET.HPStrToVBStr(sHPInt.PafNameAbbr)
                        tRet.HireDate = QSSHPNET.COMPToVBDate(sHPInt.HireDate)
                        tRet.TermDate = QSSHPNET.COMPToVBDate(sHPInt.TermDate)
                        tRet.TermNo = QSSHPNET.HPStrToVBStr(sHPInt.TermNo)
                        tRet.TermName = QSSHPNET.HPStrToVBStr(sHPInt.TermName)
                        tRet.TermNameAbbr = QSSHPNET.HPStrToVBStr(sHPInt.TermNameAbbr)
                        tRet.EffectiveDate = QSSHPNET.COMPToVBDate(sHPInt.EffectiveDate)
                        tRet.UserField(0) = QSSHPNET.HPStrToVBStr(sHPInt.UserField_1)
                        tRet.UserField(1) = QSSHPNET.HPStrToVBStr(sHPInt.UserField_2)
                        tRet.UserField(2) = QSSHPNET.HPStrToVBStr(sHPInt.UserField_3)
                        tRet.UserField(3) = QSSHPNET.HPStrToVBStr(sHPInt.UserField_4)
                        tRet.UserField(4) = QSSHPNET.HPStrToVBStr(sHPInt.UserField_5)
                        ' Unlike the earlier dates in this branch, AdjStartDate and EffDate use
                        ' HPUnsignedNumToVBDate, the same helper the QDBI branch uses. Any change
                        ' to how these two fields are stored needs the calls changed here as well.
                        tRet.AdjStartDate = QSSHPNET.HPUnsignedNumToVBDate(sHPInt.AdjStartDate)
                        tRet.EffDate = QSSHPNET.HPUnsignedNumToVBDate(sHPInt.EffDate)
                        ' Likewise, EoFte, PayHourlyRate and PayBaseRet use HPSignedNumToVar
                        ' rather than a COMP helper. They pass 4 for EoFte and 2 for the two
                        ' rates, matching the QDBI branch.
                        tRet.EoFte = CType(QSSHPNET.HPSignedNumToVar(sHPInt.EoFte, 4), Double)
                        tRet.MaGroup = QSSHPNET.HPStrToVBStr(sHPInt.MaGroup)
                        tRet.W4ControlGroup = QSSHPNET.HPStrToVBStr(sHPInt.W4ControlGroup)
                        tRet.PayHourlyRate = CType(QSSHPNET.HPSignedNumToVar(sHPInt.PayHourlyRate, 2), Double)
                        tRet.PayBaseRet = CType(QSSHPNET.HPSignedNumToVar(sHPInt.PayBaseRet, 2), Double)
                        tRet.Rfu = QSSHPNET.HPStrToVBStr(sHPInt.Rfu)
                        tRet.Flag(0) = QSSHPNET.HPStrToVBStr(sHPInt.Flag_1)
                        tRet.Flag(1) = QSSHPNET.HPStrToVBStr(sHPInt.Flag_2)
                        tRet.Flag(2) = QSSHPNET.HPStrToVBStr(sHPInt.Flag_3)
                        tRet.Flag(3) = QSSHPNET.HPStrToVBStr(sHPInt.Flag_4)
                        tRet.Flag(4) = QSSHPNET.HPStrToVBStr(sHPInt.Flag_5)
                        tRet.Flag(5) = QSSHPNET.HPStrToVBStr(sHPInt.Flag_6)
                        tRet.Flag(6) = QSSHPNET.HPStrToVBStr(sHPInt.Flag_7)
                        tRet.Flag(7) = QSSHPNET.HPStrToVBStr(sHPInt.Flag_8)
                        tRet.Flag(8) = QSSHPNET.HPStrToVBStr(sHPInt.Flag_9)
                        tRet.Flag(9) = QSSHPNET.HPStrToVBStr(sHPInt.Flag_10)
                        tRet.Flag(10) = QSSHPNET.HPStrToVBStr(sHPInt.Flag_11)
                        tRet.Flag(11) = QSSHPNET.HPStrToVBStr(sHPInt.Flag_12)
                        tRet.Flag(12) = QSSHPNET.HPStrToVBStr(sHPInt.Flag_13)
                        tRet.Flag(13) = QSSHPNET.HPStrToVBStr(sHPInt.Flag_14)
                        tRet.Flag(14) = QSSHPNET.HPStrToVBStr(sHPInt.Flag_15)
                        tRet.Flag(15) = QSSHPNET.HPStrToVBStr(sHPInt.Flag_16)
                        tRet.Flag(16) = QSSHPNET.HPStrToVBStr(sHPInt.Flag_17)
                        tRet.Flag(17) = QSSHPNET.HPStrToVBStr(sHPInt.Flag_18)
                        tRet.Flag(18) = QSSHPNET.HPStrToVBStr(sHPInt.Flag_19)
                        tRet.Flag(19) = QSSHPNET.HPStrToVBStr(sHPInt.Flag_20)
                        tRet.RecordId1 = QSSHPNET.HPStrToVBStr(sHPInt.RecordId1)
                        tRet.RecordId2 = QSSHPNET.HPStrToVBStr(sHPInt.RecordId2)
                        tRet.AuditAddId = QSSHPNET.HPStrToVBStr(sHPInt.AuditAddId)
                        ' The audit fields return to COMP helpers, so in this branch only the run
                        ' from AdjStartDate to PayBaseRet uses the HP number and date helpers.
                        tRet.AuditAddDate = QSSHPNET.COMPToVBDate(sHPInt.AuditAddDate)
                        tRet.AuditAddTime = CType(QSSHPNET.COMPToVar(sHPInt.AuditAddTime, 0), Integer)
                        tRet.AuditChangeId = QSSHPNET.HPStrToVBStr(sHPInt.AuditChangeId)
                        tRet.AuditChangeDate = QSSHPNET.COMPToVBDate(sHPInt.AuditChangeDate)
                        tRet.AuditChangeTime = CType(QSSHPNET.COMPToVar(sHPInt.AuditChangeTime, 0), Integer)
                End Select
                ' Assigning to the function name sets the return value; because the result is a
                ' structure, the caller receives its own copy of tRet.
                FromString = tRet
            Catch ex As Exception
                ' The message box blocks until it is dismissed, and only then is the exception
                ' raised. The caught exception's message and stack trace are joined into one text.
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>PHST_D_JOB_HIST.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                ' The new ApplicationException carries only that text, not the caught exception as
                ' an inner exception. Callers can therefore catch ApplicationException but cannot
                ' test for the original exception type.
                Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>PHST_D_JOB_HIST.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function
#End Region

    End Structure
#End Region

#End Region

End Class
