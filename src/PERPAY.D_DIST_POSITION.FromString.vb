Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase.QSSHPNET
Imports LorroZo.TELTANORNetBase.TELTANORNetBaseDataTypes
Partial Public Class PERPAY
	Partial Structure D_DIST_POSITION
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever
#Region "Methods"

        ''' <summary>
        ''' Parses one fixed-width record in the layout named by DataFormatString and returns a new
        ''' D_DIST_POSITION built from it.
        ''' </summary>
        Public Shadows Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_DIST_POSITION
            ' An exception in either branch abandons the whole record. No partly filled result is
            ' ever returned.
            Try
                ' Fields that a branch does not assign keep the values this constructor gives
                ' them. The arrays indexed below must already be sized by it. An index past their
                ' bounds throws and fails the record.
                Dim result As New D_DIST_POSITION(Nothing)
                ' The format name is matched after trimming and upper-casing, so " qdbi " selects
                ' the QDBI layout. Any other value, including an unknown or misspelled name, falls
                ' to the HP layout in Case Else and raises no error.
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        ' This reassigns sQDBIInt from the input and replaces whatever it held
                        ' before. Only result carries the mapped values out.
                        sQDBIInt = sQDBIInt.FromString(str)
                        With result
                            ' RefDi comes from DeflateString with the arguments 2, "0" and True.
                            ' Dist, SchedDi and SupDiNo below repeat the same call on the same raw
                            ' field, so all four agree only while the calls stay identical. If
                            ' that text were "05", RefDi, SchedDi and SupDiNo would hold "05" and
                            ' Dist would hold 5.
                            .RefDi = LorroZo.TELTANORNetBase.QSSHPNET.DeflateString(New String(sQDBIInt.RefDi), 2, "0", True)
                            ' RefYear is converted with QDBIYearToVBStr and the text "XX". Year
                            ' and SchedYr below repeat this exact call, so changing the second
                            ' argument here alone makes those members disagree with RefYear.
                            .RefYear = QSSHPNET.QDBIYearToVBStr(New String(sQDBIInt.RefYear), "XX")
                            ' CInt throws OverflowException for values outside the Int32 range and
                            ' rounds halves to even, so 2.5 becomes 2 and 3.5 becomes 4. Every
                            ' integer field below goes through the same conversion.
                            .Code = CInt(HPUnsignedNumToVar(New String(sQDBIInt.Code), 0))
                            ' RefDiFm uses the same DeflateString arguments as RefDi but reads its
                            ' own raw field, and no other member of the record is derived from it.
                            .RefDiFm = LorroZo.TELTANORNetBase.QSSHPNET.DeflateString(New String(sQDBIInt.RefDiFm), 2, "0", True)
                            ' RefYearFm mirrors the RefYear conversion, including the "XX"
                            ' argument, applied to its own field.
                            .RefYearFm = LorroZo.TELTANORNetBase.QSSHPNET.QDBIYearToVBStr(New String(sQDBIInt.RefYearFm), "XX")
                            ' CodeFm is decoded like Code, through HPUnsignedNumToVar with a
                            ' second argument of 0 and then CInt. The HP branch does the same for
                            ' both members.
                            .CodeFm = CInt(HPUnsignedNumToVar(New String(sQDBIInt.CodeFm), 0))
                            ' In this layout Dist has no field of its own. It repeats RefDi,
                            ' turned into a number with CInt. If RefDi does not convert to a whole
                            ' number, CInt throws here and the whole record fails through the
                            ' Catch below.
                            .Dist = CInt((QSSHPNET.DeflateString(New String(sQDBIInt.RefDi), 2, "0", True)))
                            ' Year likewise comes from RefYear rather than from a Year field. CInt
                            ' throws if QDBIYearToVBStr returns text that is not a number, so a
                            ' year that cannot be converted rejects the whole record.
                            .Year = CInt(QSSHPNET.QDBIYearToVBStr(New String(sQDBIInt.RefYear), "XX"))
                            ' In this layout SchedDi and SchedYr repeat the converted RefDi and
                            ' RefYear, so they always match them.
                            .SchedDi = QSSHPNET.DeflateString(New String(sQDBIInt.RefDi), 2, "0", True)
                            ' Year is CInt of this same text, so the string and number forms can
                            ' differ. If the year text were "07", SchedYr and RefYear would hold
                            ' "07" and Year would hold 7.
                            .SchedYr = QSSHPNET.QDBIYearToVBStr(New String(sQDBIInt.RefYear), "XX")
                            ' SchedNo is read from its own field in both layouts, unlike SchedDi
                            ' and SchedYr.
                            .SchedNo = HPStrToVBStr(New String(sQDBIInt.SchedNo))
                            ' In this layout every date member, including the application and
                            ' audit dates further down, goes through HPUnsignedNumToVBDate.
                            ' Whatever that helper returns is stored with no check in between.
                            .StartDate = HPUnsignedNumToVBDate(New String(sQDBIInt.StartDate))
                            .EndDate = HPUnsignedNumToVBDate(New String(sQDBIInt.EndDate))
                            .BoardDate = HPUnsignedNumToVBDate(New String(sQDBIInt.BoardDate))
                            ' Each raw field is wrapped in New String(...) before conversion, so
                            ' every helper in this method receives a String rather than the raw
                            ' member of sQDBIInt.
                            .Name = HPStrToVBStr(New String(sQDBIInt.Name))
                            .NameAbbr = HPStrToVBStr(New String(sQDBIInt.NameAbbr))
                            ' Location uses HPUnsignedNumToVar here, while the HP branch decodes
                            ' the same member with COMPToVar. Both results then pass through CInt.
                            .Location = CInt(HPUnsignedNumToVar(New String(sQDBIInt.Location), 0))
                            .Notice = HPStrToVBStr(New String(sQDBIInt.Notice))
                            .PayRate = System.Convert.ToDouble(QDBISignedNumToVar(New String(sQDBIInt.PayRate), 2))
                            ' BudgetPay and BudgetBenefits keep PayRate's second argument of 2. In
                            ' the HP branch they differ from PayRate only in the first COMP3ToVar
                            ' argument, 9 instead of 5.
                            .BudgetPay = System.Convert.ToDouble(QDBISignedNumToVar(New String(sQDBIInt.BudgetPay), 2))
                            .BudgetBenefits = System.Convert.ToDouble(QDBISignedNumToVar(New String(sQDBIInt.BudgetBenefits), 2))
                            .Rfu4 = HPStrToVBStr(New String(sQDBIInt.Rfu4))
                            .DaysWeek = HPStrToVBStr(New String(sQDBIInt.DaysWeek))
                            .Shift = HPStrToVBStr(New String(sQDBIInt.Shift))
                            .PayType = HPStrToVBStr(New String(sQDBIInt.PayType))
                            ' JobFte passes 4 rather than 2. The HP branch gives COMP3ToVar the
                            ' same last argument of 4 for JobFte, BonusPct and FteMultiplier, and
                            ' this branch does likewise for all three.
                            .JobFte = System.Convert.ToDouble(QDBISignedNumToVar(New String(sQDBIInt.JobFte), 4))
                            ' JobCat and JobCode use HPUnsignedNumToVar with 0 here, but COMPToVar
                            ' with 0 in the HP branch. Each branch's helper has to match how its
                            ' layout stores the field.
                            .JobCat = CInt(HPUnsignedNumToVar(New String(sQDBIInt.JobCat), 0))
                            .JobCode = CInt(HPUnsignedNumToVar(New String(sQDBIInt.JobCode), 0))
                            .SchedRange = HPStrToVBStr(New String(sQDBIInt.SchedRange))
                            .SchedStep = HPStrToVBStr(New String(sQDBIInt.SchedStep))
                            .CalcFlag = HPStrToVBStr(New String(sQDBIInt.CalcFlag))
                            .ExperienceType = HPStrToVBStr(New String(sQDBIInt.ExperienceType))
                            ' The application window dates use the same date helper as StartDate
                            ' in this layout. The HP branch decodes the same two members with
                            ' COMPToVBDate.
                            .ApplOpenDate = HPUnsignedNumToVBDate(New String(sQDBIInt.ApplOpenDate))
                            .ApplCloseDate = HPUnsignedNumToVBDate(New String(sQDBIInt.ApplCloseDate))
                            .SeniorityClass = HPStrToVBStr(New String(sQDBIInt.SeniorityClass))
                            ' Bonus uses 2 and BonusPct uses 4, matching the last COMP3ToVar
                            ' arguments the HP branch gives the same two members.
                            .Bonus = System.Convert.ToDouble(QDBISignedNumToVar(New String(sQDBIInt.Bonus), 2))
                            .BonusPct = System.Convert.ToDouble(QDBISignedNumToVar(New String(sQDBIInt.BonusPct), 4))
                            .PerDiem = System.Convert.ToDouble(QDBISignedNumToVar(New String(sQDBIInt.PerDiem), 2))
                            .SplitFlag = HPStrToVBStr(New String(sQDBIInt.SplitFlag))
                            .Rfu2 = HPStrToVBStr(New String(sQDBIInt.Rfu2))
                            ' SupDiNo is also taken from RefDi, through the same call that
                            ' produces SchedDi, rather than from a field of its own.
                            .SupDiNo = QSSHPNET.DeflateString(New String(sQDBIInt.RefDi), 2, "0", True)
                            ' SupPos, like Code, CodeFm, ReqSubject, ReqProgGrad and
                            ' MaxOverlapDays, is read with HPUnsignedNumToVar in both layouts.
                            .SupPos = CInt(HPUnsignedNumToVar(New String(sQDBIInt.SupPos), 0))
                            .Rfu3 = HPStrToVBStr(New String(sQDBIInt.Rfu3))
                            .ContractType = HPStrToVBStr(New String(sQDBIInt.ContractType))
                            ' The layout fields are numbered from 1 and the arrays from 0, so
                            ' ReqCredential(0) holds ReqCredential_1. The same offset applies to
                            ' every repeated group below.
                            .ReqCredential(0) = HPStrToVBStr(New String(sQDBIInt.ReqCredential_1))
                            ' Each array slot is written separately, so the arrays from the
                            ' constructor need at least three entries for most Req groups and six
                            ' for ReqSubject, ReqTest, ReqTestScore, ReqSu and ReqTs. Any entries
                            ' beyond those keep their constructor values.
                            .ReqCredential(1) = HPStrToVBStr(New String(sQDBIInt.ReqCredential_2))
                            .ReqCredential(2) = HPStrToVBStr(New String(sQDBIInt.ReqCredential_3))
                            .ReqSkill(0) = HPStrToVBStr(New String(sQDBIInt.ReqSkill_1))
                            .ReqSkill(1) = HPStrToVBStr(New String(sQDBIInt.ReqSkill_2))
                            .ReqSkill(2) = HPStrToVBStr(New String(sQDBIInt.ReqSkill_3))
                            .ReqExperience(0) = HPStrToVBStr(New String(sQDBIInt.ReqExperience_1))
                            .ReqExperience(1) = HPStrToVBStr(New String(sQDBIInt.ReqExperience_2))
                            .ReqExperience(2) = HPStrToVBStr(New String(sQDBIInt.ReqExperience_3))
                            ' ReqExpYears is numeric here and goes through HPUnsignedNumToVar,
                            ' while the HP branch fills the same three slots with COMPToVar.
                            .ReqExpYears(0) = CInt(HPUnsignedNumToVar(New String(sQDBIInt.ReqExpYears_1), 0))
                            .ReqExpYears(1) = CInt(HPUnsignedNumToVar(New String(sQDBIInt.ReqExpYears_2), 0))
                            .ReqExpYears(2) = CInt(HPUnsignedNumToVar(New String(sQDBIInt.ReqExpYears_3), 0))
                            .ReqDegree(0) = HPStrToVBStr(New String(sQDBIInt.ReqDegree_1))
                            .ReqDegree(1) = HPStrToVBStr(New String(sQDBIInt.ReqDegree_2))
                            .ReqDegree(2) = HPStrToVBStr(New String(sQDBIInt.ReqDegree_3))
                            ' ReqSubject fills indexes 0 to 5. If the constructor made this array
                            ' shorter, the first missing index throws IndexOutOfRangeException,
                            ' and the record fails with every earlier assignment discarded.
                            .ReqSubject(0) = CInt(HPUnsignedNumToVar(New String(sQDBIInt.ReqSubject_1), 0))
                            .ReqSubject(1) = CInt(HPUnsignedNumToVar(New String(sQDBIInt.ReqSubject_2), 0))
                            .ReqSubject(2) = CInt(HPUnsignedNumToVar(New String(sQDBIInt.ReqSubject_3), 0))
                            .ReqSubject(3) = CInt(HPUnsignedNumToVar(New String(sQDBIInt.ReqSubject_4), 0))
                            .ReqSubject(4) = CInt(HPUnsignedNumToVar(New String(sQDBIInt.ReqSubject_5), 0))
                            .ReqSubject(5) = CInt(HPUnsignedNumToVar(New String(sQDBIInt.ReqSubject_6), 0))
                            .ReqProgGrad(0) = CInt(HPUnsignedNumToVar(New String(sQDBIInt.ReqProgGrad_1), 0))
                            .ReqProgGrad(1) = CInt(HPUnsignedNumToVar(New String(sQDBIInt.ReqProgGrad_2), 0))
                            .ReqProgGrad(2) = CInt(HPUnsignedNumToVar(New String(sQDBIInt.ReqProgGrad_3), 0))
                            ' ReqTest and ReqTestScore both fill indexes 0 to 5 from their fields
                            ' _1 to _6, so slot n of one sits beside slot n of the other. ReqTest
                            ' is text in both layouts.
                            .ReqTest(0) = HPStrToVBStr(New String(sQDBIInt.ReqTest_1))
                            .ReqTest(1) = HPStrToVBStr(New String(sQDBIInt.ReqTest_2))
                            .ReqTest(2) = HPStrToVBStr(New String(sQDBIInt.ReqTest_3))
                            .ReqTest(3) = HPStrToVBStr(New String(sQDBIInt.ReqTest_4))
                            .ReqTest(4) = HPStrToVBStr(New String(sQDBIInt.ReqTest_5))
                            .ReqTest(5) = HPStrToVBStr(New String(sQDBIInt.ReqTest_6))
                            ' ReqTestScore uses HPUnsignedNumToVar in this layout and COMPToVar in
                            ' the HP layout, each followed by CInt.
                            .ReqTestScore(0) = CInt(HPUnsignedNumToVar(New String(sQDBIInt.ReqTestScore_1), 0))
                            .ReqTestScore(1) = CInt(HPUnsignedNumToVar(New String(sQDBIInt.ReqTestScore_2), 0))
                            .ReqTestScore(2) = CInt(HPUnsignedNumToVar(New String(sQDBIInt.ReqTestScore_3), 0))
                            .ReqTestScore(3) = CInt(HPUnsignedNumToVar(New String(sQDBIInt.ReqTestScore_4), 0))
                            .ReqTestScore(4) = CInt(HPUnsignedNumToVar(New String(sQDBIInt.ReqTestScore_5), 0))
                            .ReqTestScore(5) = CInt(HPUnsignedNumToVar(New String(sQDBIInt.ReqTestScore_6), 0))
                            ' Every slot from ReqCr through ReqTs is stored as text through
                            ' HPStrToVBStr. This holds even where an earlier group with a similar
                            ' name is numeric, such as ReqSubject beside ReqSu.
                            .ReqCr(0) = HPStrToVBStr(New String(sQDBIInt.ReqCr_1))
                            .ReqCr(1) = HPStrToVBStr(New String(sQDBIInt.ReqCr_2))
                            .ReqCr(2) = HPStrToVBStr(New String(sQDBIInt.ReqCr_3))
                            .ReqSk(0) = HPStrToVBStr(New String(sQDBIInt.ReqSk_1))
                            .ReqSk(1) = HPStrToVBStr(New String(sQDBIInt.ReqSk_2))
                            .ReqSk(2) = HPStrToVBStr(New String(sQDBIInt.ReqSk_3))
                            .ReqEx(0) = HPStrToVBStr(New String(sQDBIInt.ReqEx_1))
                            .ReqEx(1) = HPStrToVBStr(New String(sQDBIInt.ReqEx_2))
                            .ReqEx(2) = HPStrToVBStr(New String(sQDBIInt.ReqEx_3))
                            .ReqDt(0) = HPStrToVBStr(New String(sQDBIInt.ReqDt_1))
                            .ReqDt(1) = HPStrToVBStr(New String(sQDBIInt.ReqDt_2))
                            .ReqDt(2) = HPStrToVBStr(New String(sQDBIInt.ReqDt_3))
                            .ReqSu(0) = HPStrToVBStr(New String(sQDBIInt.ReqSu_1))
                            .ReqSu(1) = HPStrToVBStr(New String(sQDBIInt.ReqSu_2))
                            .ReqSu(2) = HPStrToVBStr(New String(sQDBIInt.ReqSu_3))
                            .ReqSu(3) = HPStrToVBStr(New String(sQDBIInt.ReqSu_4))
                            .ReqSu(4) = HPStrToVBStr(New String(sQDBIInt.ReqSu_5))
                            .ReqSu(5) = HPStrToVBStr(New String(sQDBIInt.ReqSu_6))
                            .ReqPg(0) = HPStrToVBStr(New String(sQDBIInt.ReqPg_1))
                            .ReqPg(1) = HPStrToVBStr(New String(sQDBIInt.ReqPg_2))
                            .ReqPg(2) = HPStrToVBStr(New String(sQDBIInt.ReqPg_3))
                            .ReqTs(0) = HPStrToVBStr(New String(sQDBIInt.ReqTs_1))
                            .ReqTs(1) = HPStrToVBStr(New String(sQDBIInt.ReqTs_2))
                            .ReqTs(2) = HPStrToVBStr(New String(sQDBIInt.ReqTs_3))
                            .ReqTs(3) = HPStrToVBStr(New String(sQDBIInt.ReqTs_4))
                            .ReqTs(4) = HPStrToVBStr(New String(sQDBIInt.ReqTs_5))
                            .ReqTs(5) = HPStrToVBStr(New String(sQDBIInt.ReqTs_6))
                            ' ReqRf and ReqRfu are single members, not arrays, and are read as
                            ' text in both layouts.
                            .ReqRf = HPStrToVBStr(New String(sQDBIInt.ReqRf))
                            .ReqRfu = HPStrToVBStr(New String(sQDBIInt.ReqRfu))
                            ' WorkCalendar uses HPUnsignedNumToVar here and COMPToVar in the HP
                            ' branch.
                            .WorkCalendar = CInt(HPUnsignedNumToVar(New String(sQDBIInt.WorkCalendar), 0))
                            .PositionStatus = HPStrToVBStr(New String(sQDBIInt.PositionStatus))
                            .RolloverStatus = HPStrToVBStr(New String(sQDBIInt.RolloverStatus))
                            ' MonthsYear, DaysYear and HoursDay pass 2. The HP branch gives
                            ' COMP3ToVar the arguments 5 and 2 for each of them.
                            .MonthsYear = System.Convert.ToDouble(QDBISignedNumToVar(New String(sQDBIInt.MonthsYear), 2))
                            .DaysYear = System.Convert.ToDouble(QDBISignedNumToVar(New String(sQDBIInt.DaysYear), 2))
                            .HoursDay = System.Convert.ToDouble(QDBISignedNumToVar(New String(sQDBIInt.HoursDay), 2))
                            ' BenMaskX1 takes 32 entries, indexes 0 to 31 for fields _1 to _32,
                            ' and each is kept as its own string.
                            .BenMaskX1(0) = HPStrToVBStr(New String(sQDBIInt.BenMaskX1_1))
                            .BenMaskX1(1) = HPStrToVBStr(New String(sQDBIInt.BenMaskX1_2))
                            .BenMaskX1(2) = HPStrToVBStr(New String(sQDBIInt.BenMaskX1_3))
                            .BenMaskX1(3) = HPStrToVBStr(New String(sQDBIInt.BenMaskX1_4))
                            .BenMaskX1(4) = HPStrToVBStr(New String(sQDBIInt.BenMaskX1_5))
                            .BenMaskX1(5) = HPStrToVBStr(New String(sQDBIInt.BenMaskX1_6))
                            .BenMaskX1(6) = HPStrToVBStr(New String(sQDBIInt.BenMaskX1_7))
                            .BenMaskX1(7) = HPStrToVBStr(New String(sQDBIInt.BenMaskX1_8))
                            .BenMaskX1(8) = HPStrToVBStr(New String(sQDBIInt.BenMaskX1_9))
                            .BenMaskX1(9) = HPStrToVBStr(New String(sQDBIInt.BenMaskX1_10))
                            .BenMaskX1(10) = HPStrToVBStr(New String(sQDBIInt.BenMaskX1_11))
                            .BenMaskX1(11) = HPStrToVBStr(New String(sQDBIInt.BenMaskX1_12))
                            .BenMaskX1(12) = HPStrToVBStr(New String(sQDBIInt.BenMaskX1_13))
                            .BenMaskX1(13) = HPStrToVBStr(New String(sQDBIInt.BenMaskX1_14))
                            .BenMaskX1(14) = HPStrToVBStr(New String(sQDBIInt.BenMaskX1_15))
                            .BenMaskX1(15) = HPStrToVBStr(New String(sQDBIInt.BenMaskX1_16))
                            .BenMaskX1(16) = HPStrToVBStr(New String(sQDBIInt.BenMaskX1_17))
                            .BenMaskX1(17) = HPStrToVBStr(New String(sQDBIInt.BenMaskX1_18))
                            .BenMaskX1(18) = HPStrToVBStr(New String(sQDBIInt.BenMaskX1_19))
                            .BenMaskX1(19) = HPStrToVBStr(New String(sQDBIInt.BenMaskX1_20))
                            .BenMaskX1(20) = HPStrToVBStr(New String(sQDBIInt.BenMaskX1_21))
                            .BenMaskX1(21) = HPStrToVBStr(New String(sQDBIInt.BenMaskX1_22))
                            .BenMaskX1(22) = HPStrToVBStr(New String(sQDBIInt.BenMaskX1_23))
                            .BenMaskX1(23) = HPStrToVBStr(New String(sQDBIInt.BenMaskX1_24))
                            .BenMaskX1(24) = HPStrToVBStr(New String(sQDBIInt.BenMaskX1_25))
                            .BenMaskX1(25) = HPStrToVBStr(New String(sQDBIInt.BenMaskX1_26))
                            .BenMaskX1(26) = HPStrToVBStr(New String(sQDBIInt.BenMaskX1_27))
                            .BenMaskX1(27) = HPStrToVBStr(New String(sQDBIInt.BenMaskX1_28))
                            .BenMaskX1(28) = HPStrToVBStr(New String(sQDBIInt.BenMaskX1_29))
                            .BenMaskX1(29) = HPStrToVBStr(New String(sQDBIInt.BenMaskX1_30))
                            .BenMaskX1(30) = HPStrToVBStr(New String(sQDBIInt.BenMaskX1_31))
                            .BenMaskX1(31) = HPStrToVBStr(New String(sQDBIInt.BenMaskX1_32))
                            .FteMultiplier = System.Convert.ToDouble(QDBISignedNumToVar(New String(sQDBIInt.FteMultiplier), 4))
                            .DisallowJobSharing = HPStrToVBStr(New String(sQDBIInt.DisallowJobSharing))
                            .UsePosForBens = HPStrToVBStr(New String(sQDBIInt.UsePosForBens))
                            .DontProjOpen = HPStrToVBStr(New String(sQDBIInt.DontProjOpen))
                            ' MaxOverlapDays uses HPUnsignedNumToVar in both layouts.
                            .MaxOverlapDays = CInt(HPUnsignedNumToVar(New String(sQDBIInt.MaxOverlapDays), 0))
                            .Rfu = HPStrToVBStr(New String(sQDBIInt.Rfu))
                            .AuditId = HPStrToVBStr(New String(sQDBIInt.AuditId))
                            ' AuditDate uses HPUnsignedNumToVBDate here, like the other dates of
                            ' this layout, and COMPToVBDate in the HP branch.
                            .AuditDate = HPUnsignedNumToVBDate(New String(sQDBIInt.AuditDate))
                            .AuditTime = CInt(HPUnsignedNumToVar(New String(sQDBIInt.AuditTime), 0))
                            ' Comment and AbtLoc are the last two members written and appear only
                            ' in this branch.
                            .Comment = HPStrToVBStr(New String(sQDBIInt.Comment))
                            ' AbtLoc follows the same conversion as Location in this layout:
                            ' HPUnsignedNumToVar with 0, then CInt.
                            .AbtLoc = CInt(HPUnsignedNumToVar(New String(sQDBIInt.AbtLoc), 0))
                        End With
                    ' Case Else is the HP path and runs for every format name that does not
                    ' normalise to QDBI. A further layout would need its own Case placed before
                    ' this one.
                    Case Else
                        ' sHPInt is reassigned the same way for the HP layout.
                        sHPInt = sHPInt.FromString(str)
                        ' Members appear in the same order as in the QDBI branch. A member added
                        ' to one branch can therefore be placed at the matching point in the
                        ' other, and the two lists can be compared line by line.
                        With result
                            ' In the HP layout RefDi and RefYear are taken as stored text, with
                            ' none of the DeflateString or QDBIYearToVBStr steps of the QDBI
                            ' branch. Dist, Year, SchedDi, SchedYr and SupDiNo are each read from
                            ' their own field instead of being derived from these two.
                            .RefDi = HPStrToVBStr(New String(sHPInt.RefDi))
                            ' RefYear stays as the text that HPStrToVBStr returns. Year below is
                            ' decoded separately as a number from its own field, so nothing in
                            ' this method makes the two agree in this layout.
                            .RefYear = HPStrToVBStr(New String(sHPInt.RefYear))
                            .Code = CInt(HPUnsignedNumToVar(New String(sHPInt.Code), 0))
                            .RefDiFm = HPStrToVBStr(New String(sHPInt.RefDiFm))
                            .RefYearFm = HPStrToVBStr(New String(sHPInt.RefYearFm))
                            .CodeFm = CInt(HPUnsignedNumToVar(New String(sHPInt.CodeFm), 0))
                            ' Dist and Year are numeric fields in this layout, decoded with
                            ' HPUnsignedNumToVar and 0 and then CInt. The QDBI branch instead
                            ' passes converted RefDi and RefYear text straight to CInt.
                            .Dist = CInt(HPUnsignedNumToVar(New String(sHPInt.Dist), 0))
                            .Year = CInt(HPUnsignedNumToVar(New String(sHPInt.Year), 0))
                            ' SchedDi and SchedYr are text from their own fields here. Unlike in
                            ' the QDBI layout, they are not copies of RefDi and RefYear and may
                            ' differ from them.
                            .SchedDi = HPStrToVBStr(New String(sHPInt.SchedDi))
                            .SchedYr = HPStrToVBStr(New String(sHPInt.SchedYr))
                            .SchedNo = HPStrToVBStr(New String(sHPInt.SchedNo))
                            ' Dates here are decoded with COMPToVBDate, while the QDBI branch uses
                            ' HPUnsignedNumToVBDate for the same fields. Each decoder has to match
                            ' how its layout stores dates.
                            .StartDate = COMPToVBDate(New String(sHPInt.StartDate))
                            .EndDate = COMPToVBDate(New String(sHPInt.EndDate))
                            .BoardDate = COMPToVBDate(New String(sHPInt.BoardDate))
                            .Name = HPStrToVBStr(New String(sHPInt.Name))
                            .NameAbbr = HPStrToVBStr(New String(sHPInt.NameAbbr))
                            ' Location, JobCat, JobCode, ReqExpYears, ReqTestScore, WorkCalendar
                            ' and AuditTime all use COMPToVar with a second argument of 0 and then
                            ' CInt in this layout.
                            .Location = CInt(COMPToVar(New String(sHPInt.Location), 0))
                            .Notice = HPStrToVBStr(New String(sHPInt.Notice))
                            ' Whatever COMP3ToVar returns is converted to Double implicitly, which
                            ' Option Strict Off allows. A value that cannot be converted throws
                            ' InvalidCastException and fails the record.
                            .PayRate = COMP3ToVar(New String(sHPInt.PayRate), 5, 2)
                            ' BudgetPay and BudgetBenefits pass 9 where PayRate and Bonus pass 5,
                            ' and all four keep 2 as the last argument.
                            .BudgetPay = COMP3ToVar(New String(sHPInt.BudgetPay), 9, 2)
                            .BudgetBenefits = COMP3ToVar(New String(sHPInt.BudgetBenefits), 9, 2)
                            .Rfu4 = HPStrToVBStr(New String(sHPInt.Rfu4))
                            .DaysWeek = HPStrToVBStr(New String(sHPInt.DaysWeek))
                            .Shift = HPStrToVBStr(New String(sHPInt.Shift))
                            .PayType = HPStrToVBStr(New String(sHPInt.PayType))
                            ' JobFte passes 3 and 4. BonusPct and FteMultiplier use the same pair,
                            ' and like all COMP3ToVar results it is converted to Double
                            ' implicitly.
                            .JobFte = COMP3ToVar(New String(sHPInt.JobFte), 3, 4)
                            ' JobCat and JobCode go through COMPToVar and CInt here. The QDBI
                            ' branch reads them with HPUnsignedNumToVar.
                            .JobCat = CInt(COMPToVar(New String(sHPInt.JobCat), 0))
                            .JobCode = CInt(COMPToVar(New String(sHPInt.JobCode), 0))
                            .SchedRange = HPStrToVBStr(New String(sHPInt.SchedRange))
                            .SchedStep = HPStrToVBStr(New String(sHPInt.SchedStep))
                            .CalcFlag = HPStrToVBStr(New String(sHPInt.CalcFlag))
                            .ExperienceType = HPStrToVBStr(New String(sHPInt.ExperienceType))
                            ' The application dates use COMPToVBDate like StartDate, and whatever
                            ' that helper returns is stored without any check in this method.
                            .ApplOpenDate = COMPToVBDate(New String(sHPInt.ApplOpenDate))
                            .ApplCloseDate = COMPToVBDate(New String(sHPInt.ApplCloseDate))
                            .SeniorityClass = HPStrToVBStr(New String(sHPInt.SeniorityClass))
                            ' Bonus uses 5 and 2 and BonusPct uses 3 and 4. The last arguments
                            ' match the 2 and 4 the QDBI branch passes for the same members.
                            .Bonus = COMP3ToVar(New String(sHPInt.Bonus), 5, 2)
                            .BonusPct = COMP3ToVar(New String(sHPInt.BonusPct), 3, 4)
                            ' PerDiem is decoded with COMPToVar, not COMP3ToVar like Bonus and the
                            ' other money fields. Its scale of 2 still matches the QDBI branch.
                            .PerDiem = COMPToVar(New String(sHPInt.PerDiem), 2)
                            .SplitFlag = HPStrToVBStr(New String(sHPInt.SplitFlag))
                            .Rfu2 = HPStrToVBStr(New String(sHPInt.Rfu2))
                            .SupDiNo = HPStrToVBStr(New String(sHPInt.SupDiNo))
                            ' SupPos uses HPUnsignedNumToVar here, unlike JobCat and JobCode,
                            ' which use COMPToVar.
                            .SupPos = CInt(HPUnsignedNumToVar(New String(sHPInt.SupPos), 0))
                            .Rfu3 = HPStrToVBStr(New String(sHPInt.Rfu3))
                            .ContractType = HPStrToVBStr(New String(sHPInt.ContractType))
                            ' The repeated groups use the same zero-based indexes as the QDBI
                            ' branch, so both layouts need arrays of the same lengths from the
                            ' constructor.
                            .ReqCredential(0) = HPStrToVBStr(New String(sHPInt.ReqCredential_1))
                            .ReqCredential(1) = HPStrToVBStr(New String(sHPInt.ReqCredential_2))
                            .ReqCredential(2) = HPStrToVBStr(New String(sHPInt.ReqCredential_3))
                            .ReqSkill(0) = HPStrToVBStr(New String(sHPInt.ReqSkill_1))
                            .ReqSkill(1) = HPStrToVBStr(New String(sHPInt.ReqSkill_2))
                            .ReqSkill(2) = HPStrToVBStr(New String(sHPInt.ReqSkill_3))
                            .ReqExperience(0) = HPStrToVBStr(New String(sHPInt.ReqExperience_1))
                            .ReqExperience(1) = HPStrToVBStr(New String(sHPInt.ReqExperience_2))
                            .ReqExperience(2) = HPStrToVBStr(New String(sHPInt.ReqExperience_3))
                            .ReqExpYears(0) = CInt(COMPToVar(New String(sHPInt.ReqExpYears_1), 0))
                            .ReqExpYears(1) = CInt(COMPToVar(New String(sHPInt.ReqExpYears_2), 0))
                            .ReqExpYears(2) = CInt(COMPToVar(New String(sHPInt.ReqExpYears_3), 0))
                            .ReqDegree(0) = HPStrToVBStr(New String(sHPInt.ReqDegree_1))
                            .ReqDegree(1) = HPStrToVBStr(New String(sHPInt.ReqDegree_2))
                            .ReqDegree(2) = HPStrToVBStr(New String(sHPInt.ReqDegree_3))
                            ' ReqSubject and ReqProgGrad use HPUnsignedNumToVar, while ReqExpYears
                            ' above and ReqTestScore below use COMPToVar. Each helper has to match
                            ' how that particular field is stored in this layout.
                            .ReqSubject(0) = CInt(HPUnsignedNumToVar(New String(sHPInt.ReqSubject_1), 0))
                            .ReqSubject(1) = CInt(HPUnsignedNumToVar(New String(sHPInt.ReqSubject_2), 0))
                            .ReqSubject(2) = CInt(HPUnsignedNumToVar(New String(sHPInt.ReqSubject_3), 0))
                            .ReqSubject(3) = CInt(HPUnsignedNumToVar(New String(sHPInt.ReqSubject_4), 0))
                            .ReqSubject(4) = CInt(HPUnsignedNumToVar(New String(sHPInt.ReqSubject_5), 0))
                            .ReqSubject(5) = CInt(HPUnsignedNumToVar(New String(sHPInt.ReqSubject_6), 0))
                            .ReqProgGrad(0) = CInt(HPUnsignedNumToVar(New String(sHPInt.ReqProgGrad_1), 0))
                            .ReqProgGrad(1) = CInt(HPUnsignedNumToVar(New String(sHPInt.ReqProgGrad_2), 0))
                            .ReqProgGrad(2) = CInt(HPUnsignedNumToVar(New String(sHPInt.ReqProgGrad_3), 0))
                            ' ReqTest slots are text in this layout too, read with HPStrToVBStr
                            ' like the QDBI branch.
                            .ReqTest(0) = HPStrToVBStr(New String(sHPInt.ReqTest_1))
                            .ReqTest(1) = HPStrToVBStr(New String(sHPInt.ReqTest_2))
                            .ReqTest(2) = HPStrToVBStr(New String(sHPInt.ReqTest_3))
                            .ReqTest(3) = HPStrToVBStr(New String(sHPInt.ReqTest_4))
                            .ReqTest(4) = HPStrToVBStr(New String(sHPInt.ReqTest_5))
                            .ReqTest(5) = HPStrToVBStr(New String(sHPInt.ReqTest_6))
                            .ReqTestScore(0) = CInt(COMPToVar(New String(sHPInt.ReqTestScore_1), 0))
                            .ReqTestScore(1) = CInt(COMPToVar(New String(sHPInt.ReqTestScore_2), 0))
                            .ReqTestScore(2) = CInt(COMPToVar(New String(sHPInt.ReqTestScore_3), 0))
                            .ReqTestScore(3) = CInt(COMPToVar(New String(sHPInt.ReqTestScore_4), 0))
                            .ReqTestScore(4) = CInt(COMPToVar(New String(sHPInt.ReqTestScore_5), 0))
                            .ReqTestScore(5) = CInt(COMPToVar(New String(sHPInt.ReqTestScore_6), 0))
                            ' From ReqCr through ReqTs every slot is text through HPStrToVBStr,
                            ' exactly as in the QDBI branch. Only the source structure differs.
                            .ReqCr(0) = HPStrToVBStr(New String(sHPInt.ReqCr_1))
                            .ReqCr(1) = HPStrToVBStr(New String(sHPInt.ReqCr_2))
                            .ReqCr(2) = HPStrToVBStr(New String(sHPInt.ReqCr_3))
                            .ReqSk(0) = HPStrToVBStr(New String(sHPInt.ReqSk_1))
                            .ReqSk(1) = HPStrToVBStr(New String(sHPInt.ReqSk_2))
                            .ReqSk(2) = HPStrToVBStr(New String(sHPInt.ReqSk_3))
                            .ReqEx(0) = HPStrToVBStr(New String(sHPInt.ReqEx_1))
                            .ReqEx(1) = HPStrToVBStr(New String(sHPInt.ReqEx_2))
                            .ReqEx(2) = HPStrToVBStr(New String(sHPInt.ReqEx_3))
                            .ReqDt(0) = HPStrToVBStr(New String(sHPInt.ReqDt_1))
                            .ReqDt(1) = HPStrToVBStr(New String(sHPInt.ReqDt_2))
                            .ReqDt(2) = HPStrToVBStr(New String(sHPInt.ReqDt_3))
                            .ReqSu(0) = HPStrToVBStr(New String(sHPInt.ReqSu_1))
                            .ReqSu(1) = HPStrToVBStr(New String(sHPInt.ReqSu_2))
                            .ReqSu(2) = HPStrToVBStr(New String(sHPInt.ReqSu_3))
                            .ReqSu(3) = HPStrToVBStr(New String(sHPInt.ReqSu_4))
                            .ReqSu(4) = HPStrToVBStr(New String(sHPInt.ReqSu_5))
                            .ReqSu(5) = HPStrToVBStr(New String(sHPInt.ReqSu_6))
                            .ReqPg(0) = HPStrToVBStr(New String(sHPInt.ReqPg_1))
                            .ReqPg(1) = HPStrToVBStr(New String(sHPInt.ReqPg_2))
                            .ReqPg(2) = HPStrToVBStr(New String(sHPInt.ReqPg_3))
                            .ReqTs(0) = HPStrToVBStr(New String(sHPInt.ReqTs_1))
                            .ReqTs(1) = HPStrToVBStr(New String(sHPInt.ReqTs_2))
                            .ReqTs(2) = HPStrToVBStr(New String(sHPInt.ReqTs_3))
                            .ReqTs(3) = HPStrToVBStr(New String(sHPInt.ReqTs_4))
                            .ReqTs(4) = HPStrToVBStr(New String(sHPInt.ReqTs_5))
                            .ReqTs(5) = HPStrToVBStr(New String(sHPInt.ReqTs_6))
                            .ReqRf = HPStrToVBStr(New String(sHPInt.ReqRf))
                            .ReqRfu = HPStrToVBStr(New String(sHPInt.ReqRfu))
                            ' WorkCalendar goes through COMPToVar here and through
                            ' HPUnsignedNumToVar in the QDBI branch.
                            .WorkCalendar = CInt(COMPToVar(New String(sHPInt.WorkCalendar), 0))
                            .PositionStatus = HPStrToVBStr(New String(sHPInt.PositionStatus))
                            .RolloverStatus = HPStrToVBStr(New String(sHPInt.RolloverStatus))
                            ' MonthsYear, DaysYear and HoursDay share the arguments 5 and 2 with
                            ' PayRate and Bonus.
                            .MonthsYear = COMP3ToVar(New String(sHPInt.MonthsYear), 5, 2)
                            .DaysYear = COMP3ToVar(New String(sHPInt.DaysYear), 5, 2)
                            .HoursDay = COMP3ToVar(New String(sHPInt.HoursDay), 5, 2)
                            ' The same 32 BenMaskX1 slots are written as in the QDBI branch, each
                            ' through HPStrToVBStr. Only the source structure differs.
                            .BenMaskX1(0) = HPStrToVBStr(New String(sHPInt.BenMaskX1_1))
                            .BenMaskX1(1) = HPStrToVBStr(New String(sHPInt.BenMaskX1_2))
                            .BenMaskX1(2) = HPStrToVBStr(New String(sHPInt.BenMaskX1_3))
                            .BenMaskX1(3) = HPStrToVBStr(New String(sHPInt.BenMaskX1_4))
                            .BenMaskX1(4) = HPStrToVBStr(New String(sHPInt.BenMaskX1_5))
                            .BenMaskX1(5) = HPStrToVBStr(New String(sHPInt.BenMaskX1_6))
                            .BenMaskX1(6) = HPStrToVBStr(New String(sHPInt.BenMaskX1_7))
                            .BenMaskX1(7) = HPStrToVBStr(New String(sHPInt.BenMaskX1_8))
                            .BenMaskX1(8) = HPStrToVBStr(New String(sHPInt.BenMaskX1_9))
                            .BenMaskX1(9) = HPStrToVBStr(New String(sHPInt.BenMaskX1_10))
                            .BenMaskX1(10) = HPStrToVBStr(New String(sHPInt.BenMaskX1_11))
                            .BenMaskX1(11) = HPStrToVBStr(New String(sHPInt.BenMaskX1_12))
                            .BenMaskX1(12) = HPStrToVBStr(New String(sHPInt.BenMaskX1_13))
                            .BenMaskX1(13) = HPStrToVBStr(New String(sHPInt.BenMaskX1_14))
                            .BenMaskX1(14) = HPStrToVBStr(New String(sHPInt.BenMaskX1_15))
                            .BenMaskX1(15) = HPStrToVBStr(New String(sHPInt.BenMaskX1_16))
                            .BenMaskX1(16) = HPStrToVBStr(New String(sHPInt.BenMaskX1_17))
                            .BenMaskX1(17) = HPStrToVBStr(New String(sHPInt.BenMaskX1_18))
                            .BenMaskX1(18) = HPStrToVBStr(New String(sHPInt.BenMaskX1_19))
                            .BenMaskX1(19) = HPStrToVBStr(New String(sHPInt.BenMaskX1_20))
                            .BenMaskX1(20) = HPStrToVBStr(New String(sHPInt.BenMaskX1_21))
                            .BenMaskX1(21) = HPStrToVBStr(New String(sHPInt.BenMaskX1_22))
                            .BenMaskX1(22) = HPStrToVBStr(New String(sHPInt.BenMaskX1_23))
                            .BenMaskX1(23) = HPStrToVBStr(New String(sHPInt.BenMaskX1_24))
                            .BenMaskX1(24) = HPStrToVBStr(New String(sHPInt.BenMaskX1_25))
                            .BenMaskX1(25) = HPStrToVBStr(New String(sHPInt.BenMaskX1_26))
                            .BenMaskX1(26) = HPStrToVBStr(New String(sHPInt.BenMaskX1_27))
                            .BenMaskX1(27) = HPStrToVBStr(New String(sHPInt.BenMaskX1_28))
                            .BenMaskX1(28) = HPStrToVBStr(New String(sHPInt.BenMaskX1_29))
                            .BenMaskX1(29) = HPStrToVBStr(New String(sHPInt.BenMaskX1_30))
                            .BenMaskX1(30) = HPStrToVBStr(New String(sHPInt.BenMaskX1_31))
                            .BenMaskX1(31) = HPStrToVBStr(New String(sHPInt.BenMaskX1_32))
                            ' FteMultiplier uses 3 and 4, the same pair as JobFte and BonusPct.
                            .FteMultiplier = COMP3ToVar(New String(sHPInt.FteMultiplier), 3, 4)
                            .DisallowJobSharing = HPStrToVBStr(New String(sHPInt.DisallowJobSharing))
                            .UsePosForBens = HPStrToVBStr(New String(sHPInt.UsePosForBens))
                            .DontProjOpen = HPStrToVBStr(New String(sHPInt.DontProjOpen))
                            ' MaxOverlapDays is also read with HPUnsignedNumToVar in this layout,
                            ' not COMPToVar.
                            .MaxOverlapDays = CInt(HPUnsignedNumToVar(New String(sHPInt.MaxOverlapDays), 0))
                            .Rfu = HPStrToVBStr(New String(sHPInt.Rfu))
                            .AuditId = HPStrToVBStr(New String(sHPInt.AuditId))
                            ' AuditDate goes through COMPToVBDate, like every other date of this
                            ' layout.
                            .AuditDate = COMPToVBDate(New String(sHPInt.AuditDate))
                            ' This branch ends at AuditTime. Comment and AbtLoc are read only in
                            ' the QDBI layout, so for HP records they keep their constructor
                            ' values.
                            .AuditTime = CInt(COMPToVar(New String(sHPInt.AuditTime), 0))
                        End With
                End Select
                ' This Return is reached only when every assignment in the chosen branch has
                ' succeeded. Any failure has already left through the Catch, so a caller never
                ' sees a partly mapped record.
                Return result
            Catch ex As Exception
                ' MsgBox is modal, so the ApplicationException below is raised only after the user
                ' closes the dialog.
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>D_DIST_POSITION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                ' The original exception is not attached as InnerException. Its message and stack
                ' trace travel only as text, and callers always receive ApplicationException
                ' whatever the cause.
                Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>D_DIST_POSITION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function

#End Region
    End Structure

End Class
