' Serializes one position record into a fixed-layout string in either of two encodings, chosen by
' the caller's format string. The single method normalizes that string; "QDBI" selects one branch
' and every other value selects the HP branch. Each branch copies the structure's properties one
' by one into an interface record (sQDBIInt or sHPInt) through the QSSHPNET converters. It then
' returns that record's own AsString. The two branches differ in field widths, converter choice
' and a few fields that only one of them writes. Any exception raised while a branch runs is shown
' in a message box and then rethrown as an ApplicationException.
Imports System.Runtime.InteropServices

Imports LorroZo.TELTANORNetBase.ComFunctions
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetBase.XLS
Imports LorroZo.TELTANORNetBase.Language
Partial Public Class PERPAY
    Partial Public Structure D_PC_POSITION
        Implements TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Implements the masterfile retriever's AsString contract. The method does no text
        ''' building of its own: the record is produced by sQDBIInt.AsString or sHPInt.AsString
        ''' after every listed member has been filled. The same interface record is written again on
        ''' each call, so its members reflect the latest call.
        ''' </summary>
        Public Function AsString(DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            ' Normalizes the format selector before comparing it. UCase is applied first and then
            ' surrounding spaces are trimmed. For example, " qdbi " becomes "QDBI" and selects the
            ' first branch, while "Qdb" becomes "QDB" and falls through to the HP branch.
            Dim strRunningMode As String = Trim(UCase(DataFormatString))



            ' Only an exact match with "QDBI" after normalization takes this branch. Empty
            ' strings, "HP" or any unrecognized value all produce the HP layout, so a misspelled
            ' selector gives a record in the other encoding rather than an error.
            If strRunningMode = "QDBI" Then
#Region "QDBI"
                ' The Try covers every conversion and the final serialization. A failure in any
                ' converter or in sQDBIInt.AsString therefore ends up in the same Catch block, and
                ' no partial string is returned.
                Try
                    ' Inside this With block every leading-dot member refers to sQDBIInt. The
                    ' members are overwritten in place, field by field, and the finished record is
                    ' turned into text at the end of the block.
                    With sQDBIInt

                        ' String properties follow one pattern throughout. A value that is Nothing
                        ' is replaced by Space(n), and a non-null value is PadRight(n)-ed, so the
                        ' converter always receives at least n characters. PadRight only
                        ' lengthens, so a longer value still arrives at full length together with
                        ' the width n.
                        If RefDi IsNot Nothing Then
                            ' In this branch RefDi is widened to 3 by InflateString with "0" and
                            ' False, whereas the HP branch sends it through VBStrToHPStr at width
                            ' 2. For example, "A" is passed in as "A  " here before InflateString
                            ' handles it.
                            .RefDi = CType(TELTANORNetBase.QSSHPNET.InflateString(RefDi.PadRight(3), 3, "0", False), Char())
                        Else
                            ' A missing RefDi still goes through InflateString, as three spaces,
                            ' so the member is always assigned and never keeps a value from an
                            ' earlier call.
                            .RefDi = CType(TELTANORNetBase.QSSHPNET.InflateString(Space(3), 3, "0", False), Char())
                        End If
                        ' The year is padded to 4 characters and passed to VBStrToQDBIYear with
                        ' the pattern "XXXX". The HP branch instead treats RefYear as a plain
                        ' 2-wide string, so the same property gets a different width in each
                        ' layout.
                        If RefYear IsNot Nothing Then
                            .RefYear = CType(TELTANORNetBase.QSSHPNET.VBStrToQDBIYear(RefYear.PadRight(4), "XXXX"), Char())
                        Else
                            ' When RefYear is Nothing, four spaces are fed to the same year
                            ' converter with the same "XXXX" pattern rather than skipping the
                            ' member.
                            .RefYear = CType(TELTANORNetBase.QSSHPNET.VBStrToQDBIYear(Space(4), "XXXX"), Char())
                        End If
                        ' Numeric properties have no null guard; the value goes straight to the
                        ' converter with its two size arguments, here 6 and 0. Code uses
                        ' VarToHPUnsignedNum in both branches, so this call is identical in each
                        ' layout.
                        .Code = CType(QSSHPNET.VarToHPUnsignedNum(Code, 6, 0), Char())
                        ' RefDiFm repeats the RefDi handling exactly: padded to 3 and inflated
                        ' with "0" and False, or three spaces when absent. Keep the two in step if
                        ' either width changes.
                        If RefDiFm IsNot Nothing Then
                            .RefDiFm = CType(TELTANORNetBase.QSSHPNET.InflateString(RefDiFm.PadRight(3), 3, "0", False), Char())
                        Else
                            .RefDiFm = CType(TELTANORNetBase.QSSHPNET.InflateString(Space(3), 3, "0", False), Char())
                        End If
                        ' RefYearFm uses the same 4-wide "XXXX" year conversion as RefYear,
                        ' including the four-space fallback.
                        If RefYearFm IsNot Nothing Then
                            .RefYearFm = CType(TELTANORNetBase.QSSHPNET.VBStrToQDBIYear(RefYearFm.PadRight(4), "XXXX"), Char())
                        Else
                            .RefYearFm = CType(TELTANORNetBase.QSSHPNET.VBStrToQDBIYear(Space(4), "XXXX"), Char())
                        End If
                        ' CodeFm pairs with Code and is converted with the same VarToHPUnsignedNum
                        ' call and arguments 6 and 0, again in both branches.
                        .CodeFm = CType(QSSHPNET.VarToHPUnsignedNum(CodeFm, 6, 0), Char())
                        ' SchedNo is a 2-wide string in both layouts. A value of "7" is passed as
                        ' "7 "; a missing one is passed as two spaces.
                        If SchedNo IsNot Nothing Then
                            .SchedNo = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(SchedNo.PadRight(2), 2), Char())
                        Else
                            .SchedNo = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        ' Dates have no null guard and go through VBDateToHPUnsignedNum in this
                        ' branch. The HP branch uses VBDateToCOMP for the same date properties, so
                        ' changing one layout's date handling does not affect the other.
                        .AuditDate = CType(TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(AuditDate), Char())
                        ' AuditTime is a number converted with arguments 8 and 0 by
                        ' VarToHPUnsignedNum. The HP branch passes the same 8 and 0 to VarToCOMP
                        ' instead.
                        .AuditTime = CType(TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(AuditTime, 8, 0), Char())
                        ' AuditId is 8 wide in this layout but 4 wide in the HP layout. An id such
                        ' as "ABC" becomes "ABC     " here and "ABC " there.
                        If AuditId IsNot Nothing Then
                            .AuditId = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(AuditId.PadRight(8), 8), Char())
                        Else
                            .AuditId = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        ' EffDate, StartDate, EndDate and BoardDate all use the same date
                        ' converter as AuditDate. The four lines are independent, so each date is
                        ' converted on its own.
                        .EffDate = CType(TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(EffDate), Char())
                        .StartDate = CType(TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(StartDate), Char())
                        .EndDate = CType(TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(EndDate), Char())
                        .BoardDate = CType(TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(BoardDate), Char())
                        ' Name is the widest plain text field apart from Comment, at 30 characters
                        ' in both branches. A 35-character name stays 35 characters after
                        ' PadRight, and only the converter's handling decides what happens to the
                        ' extra five.
                        If Name IsNot Nothing Then
                            .Name = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Name.PadRight(30), 30), Char())
                        Else
                            .Name = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(30), 30), Char())
                        End If
                        ' NameAbbr uses width 8 in both layouts; Nothing becomes eight spaces.
                        If NameAbbr IsNot Nothing Then
                            .NameAbbr = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(NameAbbr.PadRight(8), 8), Char())
                        Else
                            .NameAbbr = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        ' Location is converted with arguments 4 and 0 by VarToHPUnsignedNum here,
                        ' while the HP branch hands the same arguments to VarToCOMP.
                        .Location = CType(QSSHPNET.VarToHPUnsignedNum(Location, 4, 0), Char())
                        ' Notice is an 8-wide string in both branches, handled with the usual
                        ' null-to-spaces fallback.
                        If Notice IsNot Nothing Then
                            .Notice = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Notice.PadRight(8), 8), Char())
                        Else
                            .Notice = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        ' Money-like amounts use VarToQDBISignedNum in this branch. PayRate passes
                        ' 5 and 2, and the HP branch passes the same pair to VarToCOMP3, so the
                        ' size arguments stay aligned across the two layouts.
                        .PayRate = CType(QSSHPNET.VarToQDBISignedNum(PayRate, 5, 2), Char())
                        ' BudgetPay and BudgetBenefits on the next line share the larger argument
                        ' pair 9 and 2, the same pair that SSAmount uses later in this branch.
                        .BudgetPay = CType(QSSHPNET.VarToQDBISignedNum(BudgetPay, 9, 2), Char())
                        .BudgetBenefits = CType(QSSHPNET.VarToQDBISignedNum(BudgetBenefits, 9, 2), Char())
                        ' Rfu6 is carried through as a 6-wide string unchanged in both layouts;
                        ' when it is Nothing, six spaces are written.
                        If Rfu6 IsNot Nothing Then
                            .Rfu6 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Rfu6.PadRight(6), 6), Char())
                        Else
                            .Rfu6 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(6), 6), Char())
                        End If
                        ' DaysWeek, Shift and PayType that follow are all 2-wide strings with
                        ' identical handling in both branches.
                        If DaysWeek IsNot Nothing Then
                            .DaysWeek = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(DaysWeek.PadRight(2), 2), Char())
                        Else
                            .DaysWeek = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        If Shift IsNot Nothing Then
                            .Shift = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Shift.PadRight(2), 2), Char())
                        Else
                            .Shift = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        If PayType IsNot Nothing Then
                            .PayType = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(PayType.PadRight(2), 2), Char())
                        Else
                            .PayType = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        ' JobFte is passed with 3 and 4, the same pair used by BonusPct and
                        ' FteMultiplier. All three use VarToQDBISignedNum here and VarToCOMP3 in
                        ' the HP branch.
                        .JobFte = CType(QSSHPNET.VarToQDBISignedNum(JobFte, 3, 4), Char())
                        ' JobCat (4, 0) and JobCode (6, 0) are unsigned conversions in this
                        ' branch; the HP branch sends both through VarToCOMP with the same
                        ' arguments.
                        .JobCat = CType(QSSHPNET.VarToHPUnsignedNum(JobCat, 4, 0), Char())
                        .JobCode = CType(QSSHPNET.VarToHPUnsignedNum(JobCode, 6, 0), Char())
                        ' SchedRange is the only 4-wide field in this group of schedule strings.
                        ' SchedStep, CalcFlag and ExperienceType after it are 2 wide.
                        If SchedRange IsNot Nothing Then
                            .SchedRange = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(SchedRange.PadRight(4), 4), Char())
                        Else
                            .SchedRange = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                        End If
                        If SchedStep IsNot Nothing Then
                            .SchedStep = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(SchedStep.PadRight(2), 2), Char())
                        Else
                            .SchedStep = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        If CalcFlag IsNot Nothing Then
                            .CalcFlag = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(CalcFlag.PadRight(2), 2), Char())
                        Else
                            .CalcFlag = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        If ExperienceType IsNot Nothing Then
                            .ExperienceType = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(ExperienceType.PadRight(2), 2), Char())
                        Else
                            .ExperienceType = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        ' The two application dates use the same date converter as the audit and
                        ' effective dates, with no null handling in this method.
                        .ApplOpenDate = CType(TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(ApplOpenDate), Char())
                        .ApplCloseDate = CType(TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(ApplCloseDate), Char())
                        ' SeniorityClass is a 2-wide string; the fallback for Nothing is two
                        ' spaces, as for the other codes around it.
                        If SeniorityClass IsNot Nothing Then
                            .SeniorityClass = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(SeniorityClass.PadRight(2), 2), Char())
                        Else
                            .SeniorityClass = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        ' Bonus uses the 5 and 2 pair that PayRate uses, and BonusPct on the next
                        ' line uses 3 and 4.
                        .Bonus = CType(QSSHPNET.VarToQDBISignedNum(Bonus, 5, 2), Char())
                        .BonusPct = CType(QSSHPNET.VarToQDBISignedNum(BonusPct, 3, 4), Char())
                        ' PerDiem is passed 2 and 2 and, like its neighbours, uses
                        ' VarToQDBISignedNum here. In the HP branch, however, it goes to VarToCOMP
                        ' rather than VarToCOMP3, unlike Bonus and BonusPct.
                        .PerDiem = CType(QSSHPNET.VarToQDBISignedNum(PerDiem, 2, 2), Char())
                        ' Single-character flags use width 1. A value of "Y" is passed as is, an
                        ' empty string becomes " ", and "YN" stays two characters because PadRight
                        ' never shortens.
                        If SplitFlag IsNot Nothing Then
                            .SplitFlag = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(SplitFlag.PadRight(1), 1), Char())
                        Else
                            .SplitFlag = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        ' Rfu2 is a 1-wide placeholder string, handled like the flags.
                        If Rfu2 IsNot Nothing Then
                            .Rfu2 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Rfu2.PadRight(1), 1), Char())
                        Else
                            .Rfu2 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        ' SupPos uses VarToHPUnsignedNum with 6 and 0 in both branches, even in
                        ' the HP branch where most other numbers use VarToCOMP. This layout has no
                        ' SupDiNo before it, whereas the HP layout writes SupDiNo first.
                        .SupPos = CType(QSSHPNET.VarToHPUnsignedNum(SupPos, 6, 0), Char())
                        ' Rfu3 is a 4-wide string and ContractType after it is 2 wide; both
                        ' default to spaces.
                        If Rfu3 IsNot Nothing Then
                            .Rfu3 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Rfu3.PadRight(4), 4), Char())
                        Else
                            .Rfu3 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                        End If
                        If ContractType IsNot Nothing Then
                            .ContractType = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(ContractType.PadRight(2), 2), Char())
                        Else
                            .ContractType = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        ' WorkCalendar is passed 4 and 0, the same pair as Location and JobCat,
                        ' using VarToHPUnsignedNum here and VarToCOMP in the HP branch.
                        .WorkCalendar = CType(QSSHPNET.VarToHPUnsignedNum(WorkCalendar, 4, 0), Char())
                        ' PositionStatus and RolloverStatus are 1-wide flags with the usual
                        ' Nothing-to-space fallback.
                        If PositionStatus IsNot Nothing Then
                            .PositionStatus = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(PositionStatus.PadRight(1), 1), Char())
                        Else
                            .PositionStatus = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If RolloverStatus IsNot Nothing Then
                            .RolloverStatus = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(RolloverStatus.PadRight(1), 1), Char())
                        Else
                            .RolloverStatus = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        ' MonthsYear, DaysYear and HoursDay all share the 5 and 2 argument pair
                        ' and the signed converter.
                        .MonthsYear = CType(QSSHPNET.VarToQDBISignedNum(MonthsYear, 5, 2), Char())
                        .DaysYear = CType(QSSHPNET.VarToQDBISignedNum(DaysYear, 5, 2), Char())
                        .HoursDay = CType(QSSHPNET.VarToQDBISignedNum(HoursDay, 5, 2), Char())
                        ' The 32 BenMaskX1 array slots map to members BenMaskX1_1 to BenMaskX1_32,
                        ' offset by one: index 0 feeds _1 and index 31 feeds _32. BenMaskX1 itself
                        ' must be allocated with at least 32 elements. A Nothing array or a
                        ' shorter array makes the indexing throw, which lands in the Catch block
                        ' below, while a single Nothing element only yields a space.
                        If BenMaskX1(0) IsNot Nothing Then
                            .BenMaskX1_1 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(BenMaskX1(0).PadRight(1), 1), Char())
                        Else
                            ' Because each slot is checked separately, an array whose elements
                            ' were never assigned serializes as 32 spaces rather than failing.
                            .BenMaskX1_1 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If BenMaskX1(1) IsNot Nothing Then
                            .BenMaskX1_2 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(BenMaskX1(1).PadRight(1), 1), Char())
                        Else
                            .BenMaskX1_2 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If BenMaskX1(2) IsNot Nothing Then
                            .BenMaskX1_3 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(BenMaskX1(2).PadRight(1), 1), Char())
                        Else
                            .BenMaskX1_3 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If BenMaskX1(3) IsNot Nothing Then
                            .BenMaskX1_4 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(BenMaskX1(3).PadRight(1), 1), Char())
                        Else
                            .BenMaskX1_4 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If BenMaskX1(4) IsNot Nothing Then
                            .BenMaskX1_5 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(BenMaskX1(4).PadRight(1), 1), Char())
                        Else
                            .BenMaskX1_5 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        ' For example, a "Y" stored at BenMaskX1(5) arrives in member BenMaskX1_6,
                        ' with the off-by-one shift between array index and member suffix.
                        If BenMaskX1(5) IsNot Nothing Then
                            .BenMaskX1_6 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(BenMaskX1(5).PadRight(1), 1), Char())
                        Else
                            .BenMaskX1_6 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If BenMaskX1(6) IsNot Nothing Then
                            .BenMaskX1_7 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(BenMaskX1(6).PadRight(1), 1), Char())
                        Else
                            .BenMaskX1_7 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If BenMaskX1(7) IsNot Nothing Then
                            .BenMaskX1_8 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(BenMaskX1(7).PadRight(1), 1), Char())
                        Else
                            .BenMaskX1_8 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If BenMaskX1(8) IsNot Nothing Then
                            .BenMaskX1_9 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(BenMaskX1(8).PadRight(1), 1), Char())
                        Else
                            .BenMaskX1_9 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If BenMaskX1(9) IsNot Nothing Then
                            .BenMaskX1_10 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(BenMaskX1(9).PadRight(1), 1), Char())
                        Else
                            .BenMaskX1_10 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        ' From index 10 onward the member suffix gains a second digit
                        ' (BenMaskX1_11); the one-higher numbering still holds throughout.
                        If BenMaskX1(10) IsNot Nothing Then
                            .BenMaskX1_11 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(BenMaskX1(10).PadRight(1), 1), Char())
                        Else
                            .BenMaskX1_11 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If BenMaskX1(11) IsNot Nothing Then
                            .BenMaskX1_12 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(BenMaskX1(11).PadRight(1), 1), Char())
                        Else
                            .BenMaskX1_12 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If BenMaskX1(12) IsNot Nothing Then
                            .BenMaskX1_13 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(BenMaskX1(12).PadRight(1), 1), Char())
                        Else
                            .BenMaskX1_13 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If BenMaskX1(13) IsNot Nothing Then
                            .BenMaskX1_14 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(BenMaskX1(13).PadRight(1), 1), Char())
                        Else
                            .BenMaskX1_14 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If BenMaskX1(14) IsNot Nothing Then
                            .BenMaskX1_15 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(BenMaskX1(14).PadRight(1), 1), Char())
                        Else
                            .BenMaskX1_15 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If BenMaskX1(15) IsNot Nothing Then
                            .BenMaskX1_16 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(BenMaskX1(15).PadRight(1), 1), Char())
                        Else
                            .BenMaskX1_16 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If BenMaskX1(16) IsNot Nothing Then
                            .BenMaskX1_17 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(BenMaskX1(16).PadRight(1), 1), Char())
                        Else
                            .BenMaskX1_17 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If BenMaskX1(17) IsNot Nothing Then
                            .BenMaskX1_18 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(BenMaskX1(17).PadRight(1), 1), Char())
                        Else
                            .BenMaskX1_18 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If BenMaskX1(18) IsNot Nothing Then
                            .BenMaskX1_19 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(BenMaskX1(18).PadRight(1), 1), Char())
                        Else
                            .BenMaskX1_19 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If BenMaskX1(19) IsNot Nothing Then
                            .BenMaskX1_20 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(BenMaskX1(19).PadRight(1), 1), Char())
                        Else
                            .BenMaskX1_20 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If BenMaskX1(20) IsNot Nothing Then
                            .BenMaskX1_21 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(BenMaskX1(20).PadRight(1), 1), Char())
                        Else
                            .BenMaskX1_21 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If BenMaskX1(21) IsNot Nothing Then
                            .BenMaskX1_22 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(BenMaskX1(21).PadRight(1), 1), Char())
                        Else
                            .BenMaskX1_22 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If BenMaskX1(22) IsNot Nothing Then
                            .BenMaskX1_23 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(BenMaskX1(22).PadRight(1), 1), Char())
                        Else
                            .BenMaskX1_23 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If BenMaskX1(23) IsNot Nothing Then
                            .BenMaskX1_24 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(BenMaskX1(23).PadRight(1), 1), Char())
                        Else
                            .BenMaskX1_24 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If BenMaskX1(24) IsNot Nothing Then
                            .BenMaskX1_25 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(BenMaskX1(24).PadRight(1), 1), Char())
                        Else
                            .BenMaskX1_25 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If BenMaskX1(25) IsNot Nothing Then
                            .BenMaskX1_26 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(BenMaskX1(25).PadRight(1), 1), Char())
                        Else
                            .BenMaskX1_26 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If BenMaskX1(26) IsNot Nothing Then
                            .BenMaskX1_27 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(BenMaskX1(26).PadRight(1), 1), Char())
                        Else
                            .BenMaskX1_27 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If BenMaskX1(27) IsNot Nothing Then
                            .BenMaskX1_28 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(BenMaskX1(27).PadRight(1), 1), Char())
                        Else
                            .BenMaskX1_28 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If BenMaskX1(28) IsNot Nothing Then
                            .BenMaskX1_29 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(BenMaskX1(28).PadRight(1), 1), Char())
                        Else
                            .BenMaskX1_29 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If BenMaskX1(29) IsNot Nothing Then
                            .BenMaskX1_30 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(BenMaskX1(29).PadRight(1), 1), Char())
                        Else
                            .BenMaskX1_30 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If BenMaskX1(30) IsNot Nothing Then
                            .BenMaskX1_31 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(BenMaskX1(30).PadRight(1), 1), Char())
                        Else
                            .BenMaskX1_31 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        ' Index 31 is the highest slot read, so BenMaskX1 needs an upper bound of
                        ' at least 31 for this block to finish.
                        If BenMaskX1(31) IsNot Nothing Then
                            .BenMaskX1_32 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(BenMaskX1(31).PadRight(1), 1), Char())
                        Else
                            .BenMaskX1_32 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        ' FteMultiplier is converted with 3 and 4 like JobFte, through
                        ' VarToQDBISignedNum.
                        .FteMultiplier = CType(QSSHPNET.VarToQDBISignedNum(FteMultiplier, 3, 4), Char())
                        ' JobSharingRule, UsePosForBens and OpenProjFlag are each 1-wide flags
                        ' converted with VBStrToHPStr and defaulting to a space.
                        If JobSharingRule IsNot Nothing Then
                            .JobSharingRule = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(JobSharingRule.PadRight(1), 1), Char())
                        Else
                            .JobSharingRule = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If UsePosForBens IsNot Nothing Then
                            .UsePosForBens = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(UsePosForBens.PadRight(1), 1), Char())
                        Else
                            .UsePosForBens = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If OpenProjFlag IsNot Nothing Then
                            .OpenProjFlag = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(OpenProjFlag.PadRight(1), 1), Char())
                        Else
                            .OpenProjFlag = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        ' FlagRfu is 17 characters wide in both layouts; Nothing becomes seventeen
                        ' spaces.
                        If FlagRfu IsNot Nothing Then
                            .FlagRfu = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(FlagRfu.PadRight(17), 17), Char())
                        Else
                            .FlagRfu = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(17), 17), Char())
                        End If
                        ' Comment is the widest field at 50 characters. A 12-character comment is
                        ' passed with 38 trailing spaces, and a missing one as fifty spaces.
                        If Comment IsNot Nothing Then
                            .Comment = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Comment.PadRight(50), 50), Char())
                        Else
                            .Comment = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(50), 50), Char())
                        End If
                        ' BonusCode holds five 6-wide codes. Array indexes 0 to 4 feed BonusCode_1
                        ' to BonusCode_5, so the array must have at least five elements. For
                        ' example, "AB" at index 2 becomes "AB    " in BonusCode_3.
                        If BonusCode(0) IsNot Nothing Then
                            .BonusCode_1 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(BonusCode(0).PadRight(6), 6), Char())
                        Else
                            .BonusCode_1 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(6), 6), Char())
                        End If
                        If BonusCode(1) IsNot Nothing Then
                            .BonusCode_2 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(BonusCode(1).PadRight(6), 6), Char())
                        Else
                            .BonusCode_2 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(6), 6), Char())
                        End If
                        If BonusCode(2) IsNot Nothing Then
                            .BonusCode_3 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(BonusCode(2).PadRight(6), 6), Char())
                        Else
                            .BonusCode_3 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(6), 6), Char())
                        End If
                        If BonusCode(3) IsNot Nothing Then
                            .BonusCode_4 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(BonusCode(3).PadRight(6), 6), Char())
                        Else
                            .BonusCode_4 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(6), 6), Char())
                        End If
                        If BonusCode(4) IsNot Nothing Then
                            .BonusCode_5 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(BonusCode(4).PadRight(6), 6), Char())
                        Else
                            .BonusCode_5 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(6), 6), Char())
                        End If
                        ' BenMaskX2 is a second, independent 32-slot mask converted exactly like
                        ' BenMaskX1, with index i feeding BenMaskX2_(i+1). It has the same
                        ' requirement of at least 32 elements.
                        If BenMaskX2(0) IsNot Nothing Then
                            .BenMaskX2_1 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(BenMaskX2(0).PadRight(1), 1), Char())
                        Else
                            .BenMaskX2_1 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If BenMaskX2(1) IsNot Nothing Then
                            .BenMaskX2_2 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(BenMaskX2(1).PadRight(1), 1), Char())
                        Else
                            .BenMaskX2_2 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If BenMaskX2(2) IsNot Nothing Then
                            .BenMaskX2_3 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(BenMaskX2(2).PadRight(1), 1), Char())
                        Else
                            .BenMaskX2_3 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If BenMaskX2(3) IsNot Nothing Then
                            .BenMaskX2_4 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(BenMaskX2(3).PadRight(1), 1), Char())
                        Else
                            .BenMaskX2_4 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If BenMaskX2(4) IsNot Nothing Then
                            .BenMaskX2_5 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(BenMaskX2(4).PadRight(1), 1), Char())
                        Else
                            .BenMaskX2_5 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If BenMaskX2(5) IsNot Nothing Then
                            .BenMaskX2_6 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(BenMaskX2(5).PadRight(1), 1), Char())
                        Else
                            .BenMaskX2_6 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If BenMaskX2(6) IsNot Nothing Then
                            .BenMaskX2_7 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(BenMaskX2(6).PadRight(1), 1), Char())
                        Else
                            .BenMaskX2_7 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If BenMaskX2(7) IsNot Nothing Then
                            .BenMaskX2_8 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(BenMaskX2(7).PadRight(1), 1), Char())
                        Else
                            .BenMaskX2_8 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If BenMaskX2(8) IsNot Nothing Then
                            .BenMaskX2_9 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(BenMaskX2(8).PadRight(1), 1), Char())
                        Else
                            .BenMaskX2_9 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If BenMaskX2(9) IsNot Nothing Then
                            .BenMaskX2_10 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(BenMaskX2(9).PadRight(1), 1), Char())
                        Else
                            .BenMaskX2_10 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If BenMaskX2(10) IsNot Nothing Then
                            .BenMaskX2_11 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(BenMaskX2(10).PadRight(1), 1), Char())
                        Else
                            .BenMaskX2_11 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        ' Elements 11 and later of BenMaskX2 follow the same index-plus-one
                        ' naming; a Nothing element is written as one space.
                        If BenMaskX2(11) IsNot Nothing Then
                            .BenMaskX2_12 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(BenMaskX2(11).PadRight(1), 1), Char())
                        Else
                            .BenMaskX2_12 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If BenMaskX2(12) IsNot Nothing Then
                            .BenMaskX2_13 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(BenMaskX2(12).PadRight(1), 1), Char())
                        Else
                            .BenMaskX2_13 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If BenMaskX2(13) IsNot Nothing Then
                            .BenMaskX2_14 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(BenMaskX2(13).PadRight(1), 1), Char())
                        Else
                            .BenMaskX2_14 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If BenMaskX2(14) IsNot Nothing Then
                            .BenMaskX2_15 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(BenMaskX2(14).PadRight(1), 1), Char())
                        Else
                            .BenMaskX2_15 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If BenMaskX2(15) IsNot Nothing Then
                            .BenMaskX2_16 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(BenMaskX2(15).PadRight(1), 1), Char())
                        Else
                            .BenMaskX2_16 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If BenMaskX2(16) IsNot Nothing Then
                            .BenMaskX2_17 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(BenMaskX2(16).PadRight(1), 1), Char())
                        Else
                            .BenMaskX2_17 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If BenMaskX2(17) IsNot Nothing Then
                            .BenMaskX2_18 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(BenMaskX2(17).PadRight(1), 1), Char())
                        Else
                            .BenMaskX2_18 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If BenMaskX2(18) IsNot Nothing Then
                            .BenMaskX2_19 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(BenMaskX2(18).PadRight(1), 1), Char())
                        Else
                            .BenMaskX2_19 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If BenMaskX2(19) IsNot Nothing Then
                            .BenMaskX2_20 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(BenMaskX2(19).PadRight(1), 1), Char())
                        Else
                            .BenMaskX2_20 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If BenMaskX2(20) IsNot Nothing Then
                            .BenMaskX2_21 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(BenMaskX2(20).PadRight(1), 1), Char())
                        Else
                            .BenMaskX2_21 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If BenMaskX2(21) IsNot Nothing Then
                            .BenMaskX2_22 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(BenMaskX2(21).PadRight(1), 1), Char())
                        Else
                            .BenMaskX2_22 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If BenMaskX2(22) IsNot Nothing Then
                            .BenMaskX2_23 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(BenMaskX2(22).PadRight(1), 1), Char())
                        Else
                            .BenMaskX2_23 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If BenMaskX2(23) IsNot Nothing Then
                            .BenMaskX2_24 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(BenMaskX2(23).PadRight(1), 1), Char())
                        Else
                            .BenMaskX2_24 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If BenMaskX2(24) IsNot Nothing Then
                            .BenMaskX2_25 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(BenMaskX2(24).PadRight(1), 1), Char())
                        Else
                            .BenMaskX2_25 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If BenMaskX2(25) IsNot Nothing Then
                            .BenMaskX2_26 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(BenMaskX2(25).PadRight(1), 1), Char())
                        Else
                            .BenMaskX2_26 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If BenMaskX2(26) IsNot Nothing Then
                            .BenMaskX2_27 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(BenMaskX2(26).PadRight(1), 1), Char())
                        Else
                            .BenMaskX2_27 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If BenMaskX2(27) IsNot Nothing Then
                            .BenMaskX2_28 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(BenMaskX2(27).PadRight(1), 1), Char())
                        Else
                            .BenMaskX2_28 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If BenMaskX2(28) IsNot Nothing Then
                            .BenMaskX2_29 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(BenMaskX2(28).PadRight(1), 1), Char())
                        Else
                            .BenMaskX2_29 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If BenMaskX2(29) IsNot Nothing Then
                            .BenMaskX2_30 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(BenMaskX2(29).PadRight(1), 1), Char())
                        Else
                            .BenMaskX2_30 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If BenMaskX2(30) IsNot Nothing Then
                            .BenMaskX2_31 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(BenMaskX2(30).PadRight(1), 1), Char())
                        Else
                            .BenMaskX2_31 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        ' Index 31 is the last BenMaskX2 slot read; any elements past it are
                        ' ignored.
                        If BenMaskX2(31) IsNot Nothing Then
                            .BenMaskX2_32 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(BenMaskX2(31).PadRight(1), 1), Char())
                        Else
                            .BenMaskX2_32 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        ' MaxOverlapDays is passed 2 and 0 and uses VarToHPUnsignedNum in both
                        ' layouts.
                        .MaxOverlapDays = CType(QSSHPNET.VarToHPUnsignedNum(MaxOverlapDays, 2, 0), Char())
                        ' SSType, SSFteFactor and SSAmount are written only in this branch. The HP
                        ' record has no such members and writes a 36-wide Rfu string after
                        ' MaxOverlapDays instead.
                        If SSType IsNot Nothing Then
                            .SSType = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(SSType.PadRight(1), 1), Char())
                        Else
                            .SSType = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        ' SSFteFactor is treated as a 1-wide string here, not passed to a numeric
                        ' converter.
                        If SSFteFactor IsNot Nothing Then
                            .SSFteFactor = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(SSFteFactor.PadRight(1), 1), Char())
                        Else
                            .SSFteFactor = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        ' SSAmount is the last member filled in this layout and uses the 9 and 2
                        ' pair shared with BudgetPay.
                        .SSAmount = CType(QSSHPNET.VarToQDBISignedNum(SSAmount, 9, 2), Char())

                        ' Returning from inside With and Try ends the method with sQDBIInt's own
                        ' serialization. An exception raised by that AsString call is still
                        ' handled by the Catch block below.
                        Return (sQDBIInt.AsString)
                    End With

                Catch Ex As Exception
                    ' Shows a modal message box naming the method, class and structure together
                    ' with the original message and stack trace, before anything is rethrown.
                    MsgBox("Error in public " +
                           "AsString" + ".  " +
                           "Class>PERPAY and structure>D_PC_POSITION" + ".  " + "message>" + Ex.Message.ToString + "<" + "stacktrace>" + Ex.StackTrace.ToString)
                    ' The rethrow wraps only the text of the original exception: the new
                    ' ApplicationException carries its message and stack trace as a string but not
                    ' the original exception object. Callers therefore always see
                    ' ApplicationException, whatever the underlying type was.
                    Throw New System.ApplicationException("Error in public " +
                            "AsString" + ".  " +
                            "Class>PERPAY and structure>D_PC_POSITION" + ".  " + "message>" + Ex.Message.ToString + "<" + "stacktrace>" + Ex.StackTrace.ToString)
                End Try
#End Region
            Else
#Region "HP"
                ' The HP branch uses its own Try with an identical Catch, so errors are reported
                ' the same way whichever layout was requested.
                Try
                    ' Inside this With block every leading-dot member refers to sHPInt, which is
                    ' filled and then serialized in the same way as sQDBIInt above.
                    With sHPInt
                        ' Here RefDi is a plain 2-wide string through VBStrToHPStr, with no
                        ' InflateString call, unlike the 3-wide zero-filled form in the QDBI
                        ' branch.
                        If RefDi IsNot Nothing Then
                            .RefDi = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(RefDi.PadRight(2), 2), Char())
                        Else
                            .RefDi = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        ' RefYear is likewise a 2-wide plain string in this layout, not a 4-wide
                        ' year conversion. A value of "2" is passed as "2 ".
                        If RefYear IsNot Nothing Then
                            .RefYear = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(RefYear.PadRight(2), 2), Char())
                        Else
                            .RefYear = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        .Code = CType(QSSHPNET.VarToHPUnsignedNum(Code, 6, 0), Char())
                        ' RefDiFm and RefYearFm below follow the same 2-wide handling as RefDi and
                        ' RefYear in this branch.
                        If RefDiFm IsNot Nothing Then
                            .RefDiFm = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(RefDiFm.PadRight(2), 2), Char())
                        Else
                            .RefDiFm = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        If RefYearFm IsNot Nothing Then
                            .RefYearFm = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(RefYearFm.PadRight(2), 2), Char())
                        Else
                            .RefYearFm = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        .CodeFm = CType(QSSHPNET.VarToHPUnsignedNum(CodeFm, 6, 0), Char())
                        ' Dist and Year are numeric members (2, 0) written only in this layout.
                        ' Like the other numbers they have no null guard and go to
                        ' VarToHPUnsignedNum.
                        .Dist = CType(QSSHPNET.VarToHPUnsignedNum(Dist, 2, 0), Char())
                        .Year = CType(QSSHPNET.VarToHPUnsignedNum(Year, 2, 0), Char())
                        ' SchedDi and SchedYr are 2-wide strings present only in this layout,
                        ' written before SchedNo.
                        If SchedDi IsNot Nothing Then
                            .SchedDi = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(SchedDi.PadRight(2), 2), Char())
                        Else
                            .SchedDi = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        If SchedYr IsNot Nothing Then
                            .SchedYr = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(SchedYr.PadRight(2), 2), Char())
                        Else
                            .SchedYr = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        If SchedNo IsNot Nothing Then
                            .SchedNo = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(SchedNo.PadRight(2), 2), Char())
                        Else
                            .SchedNo = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        ' Dates in this layout go through VBDateToCOMP instead of
                        ' VBDateToHPUnsignedNum, and the date properties are still passed without
                        ' null checks.
                        .AuditDate = CType(TELTANORNetBase.QSSHPNET.VBDateToCOMP(AuditDate), Char())
                        ' AuditTime keeps the 8 and 0 arguments but uses VarToCOMP here.
                        .AuditTime = CType(TELTANORNetBase.QSSHPNET.VarToCOMP(AuditTime, 8, 0), Char())
                        ' AuditId is only 4 wide in this layout. An 8-character id that fits the
                        ' QDBI field exactly is still passed at 8 characters here, because
                        ' PadRight does not truncate.
                        If AuditId IsNot Nothing Then
                            .AuditId = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(AuditId.PadRight(4), 4), Char())
                        Else
                            .AuditId = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                        End If
                        .EffDate = CType(TELTANORNetBase.QSSHPNET.VBDateToCOMP(EffDate), Char())
                        .StartDate = CType(TELTANORNetBase.QSSHPNET.VBDateToCOMP(StartDate), Char())
                        .EndDate = CType(TELTANORNetBase.QSSHPNET.VBDateToCOMP(EndDate), Char())
                        .BoardDate = CType(TELTANORNetBase.QSSHPNET.VBDateToCOMP(BoardDate), Char())
                        If Name IsNot Nothing Then
                            .Name = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Name.PadRight(30), 30), Char())
                        Else
                            .Name = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(30), 30), Char())
                        End If
                        If NameAbbr IsNot Nothing Then
                            .NameAbbr = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(NameAbbr.PadRight(8), 8), Char())
                        Else
                            .NameAbbr = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        ' Location uses VarToCOMP with 4 and 0 in this layout.
                        .Location = CType(TELTANORNetBase.QSSHPNET.VarToCOMP(Location, 4, 0), Char())
                        If Notice IsNot Nothing Then
                            .Notice = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Notice.PadRight(8), 8), Char())
                        Else
                            .Notice = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        ' PayRate, BudgetPay and BudgetBenefits use VarToCOMP3 in this layout,
                        ' with the same size pairs as their QDBI counterparts.
                        .PayRate = CType(TELTANORNetBase.QSSHPNET.VarToCOMP3(PayRate, 5, 2), Char())
                        .BudgetPay = CType(TELTANORNetBase.QSSHPNET.VarToCOMP3(BudgetPay, 9, 2), Char())
                        .BudgetBenefits = CType(TELTANORNetBase.QSSHPNET.VarToCOMP3(BudgetBenefits, 9, 2), Char())
                        If Rfu6 IsNot Nothing Then
                            .Rfu6 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Rfu6.PadRight(6), 6), Char())
                        Else
                            .Rfu6 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(6), 6), Char())
                        End If
                        If DaysWeek IsNot Nothing Then
                            .DaysWeek = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(DaysWeek.PadRight(2), 2), Char())
                        Else
                            .DaysWeek = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        If Shift IsNot Nothing Then
                            .Shift = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Shift.PadRight(2), 2), Char())
                        Else
                            .Shift = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        If PayType IsNot Nothing Then
                            .PayType = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(PayType.PadRight(2), 2), Char())
                        Else
                            .PayType = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        ' JobFte goes through VarToCOMP3 with 3 and 4, and JobCat and JobCode on
                        ' the next lines go through VarToCOMP.
                        .JobFte = CType(TELTANORNetBase.QSSHPNET.VarToCOMP3(JobFte, 3, 4), Char())
                        .JobCat = CType(TELTANORNetBase.QSSHPNET.VarToCOMP(JobCat, 4, 0), Char())
                        .JobCode = CType(TELTANORNetBase.QSSHPNET.VarToCOMP(JobCode, 6, 0), Char())
                        If SchedRange IsNot Nothing Then
                            .SchedRange = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(SchedRange.PadRight(4), 4), Char())
                        Else
                            .SchedRange = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                        End If
                        If SchedStep IsNot Nothing Then
                            .SchedStep = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(SchedStep.PadRight(2), 2), Char())
                        Else
                            .SchedStep = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        If CalcFlag IsNot Nothing Then
                            .CalcFlag = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(CalcFlag.PadRight(2), 2), Char())
                        Else
                            .CalcFlag = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        If ExperienceType IsNot Nothing Then
                            .ExperienceType = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(ExperienceType.PadRight(2), 2), Char())
                        Else
                            .ExperienceType = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        ' The application dates use VBDateToCOMP, consistent with the other dates
                        ' in this branch.
                        .ApplOpenDate = CType(TELTANORNetBase.QSSHPNET.VBDateToCOMP(ApplOpenDate), Char())
                        .ApplCloseDate = CType(TELTANORNetBase.QSSHPNET.VBDateToCOMP(ApplCloseDate), Char())
                        If SeniorityClass IsNot Nothing Then
                            .SeniorityClass = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(SeniorityClass.PadRight(2), 2), Char())
                        Else
                            .SeniorityClass = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        ' Bonus and BonusPct use VarToCOMP3 with 5/2 and 3/4.
                        .Bonus = CType(TELTANORNetBase.QSSHPNET.VarToCOMP3(Bonus, 5, 2), Char())
                        .BonusPct = CType(TELTANORNetBase.QSSHPNET.VarToCOMP3(BonusPct, 3, 4), Char())
                        ' PerDiem is the one amount in this group sent to VarToCOMP rather than
                        ' VarToCOMP3, still with 2 and 2.
                        .PerDiem = CType(TELTANORNetBase.QSSHPNET.VarToCOMP(PerDiem, 2, 2), Char())
                        If SplitFlag IsNot Nothing Then
                            .SplitFlag = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(SplitFlag.PadRight(1), 1), Char())
                        Else
                            .SplitFlag = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If Rfu2 IsNot Nothing Then
                            .Rfu2 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Rfu2.PadRight(1), 1), Char())
                        Else
                            .Rfu2 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        ' SupDiNo is a 2-wide string written only in this layout, immediately
                        ' before SupPos.
                        If SupDiNo IsNot Nothing Then
                            .SupDiNo = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(SupDiNo.PadRight(2), 2), Char())
                        Else
                            .SupDiNo = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        ' SupPos keeps VarToHPUnsignedNum with 6 and 0 even in this branch,
                        ' matching the QDBI call rather than the VarToCOMP calls around it.
                        .SupPos = CType(TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(SupPos, 6, 0), Char())
                        If Rfu3 IsNot Nothing Then
                            .Rfu3 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Rfu3.PadRight(4), 4), Char())
                        Else
                            .Rfu3 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                        End If
                        If ContractType IsNot Nothing Then
                            .ContractType = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(ContractType.PadRight(2), 2), Char())
                        Else
                            .ContractType = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        ' WorkCalendar uses VarToCOMP with 4 and 0 here.
                        .WorkCalendar = CType(TELTANORNetBase.QSSHPNET.VarToCOMP(WorkCalendar, 4, 0), Char())
                        If PositionStatus IsNot Nothing Then
                            .PositionStatus = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(PositionStatus.PadRight(1), 1), Char())
                        Else
                            .PositionStatus = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If RolloverStatus IsNot Nothing Then
                            .RolloverStatus = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(RolloverStatus.PadRight(1), 1), Char())
                        Else
                            .RolloverStatus = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        ' MonthsYear, DaysYear and HoursDay use VarToCOMP3 with 5 and 2 in this
                        ' layout.
                        .MonthsYear = CType(TELTANORNetBase.QSSHPNET.VarToCOMP3(MonthsYear, 5, 2), Char())
                        .DaysYear = CType(TELTANORNetBase.QSSHPNET.VarToCOMP3(DaysYear, 5, 2), Char())
                        .HoursDay = CType(TELTANORNetBase.QSSHPNET.VarToCOMP3(HoursDay, 5, 2), Char())
                        ' The 32-slot BenMaskX1 copy is repeated unchanged for this layout: index
                        ' i feeds member BenMaskX1_(i+1), with the same requirement of at least 32
                        ' elements.
                        If BenMaskX1(0) IsNot Nothing Then
                            .BenMaskX1_1 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(BenMaskX1(0).PadRight(1), 1), Char())
                        Else
                            .BenMaskX1_1 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If BenMaskX1(1) IsNot Nothing Then
                            .BenMaskX1_2 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(BenMaskX1(1).PadRight(1), 1), Char())
                        Else
                            .BenMaskX1_2 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If BenMaskX1(2) IsNot Nothing Then
                            .BenMaskX1_3 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(BenMaskX1(2).PadRight(1), 1), Char())
                        Else
                            .BenMaskX1_3 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If BenMaskX1(3) IsNot Nothing Then
                            .BenMaskX1_4 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(BenMaskX1(3).PadRight(1), 1), Char())
                        Else
                            .BenMaskX1_4 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If BenMaskX1(4) IsNot Nothing Then
                            .BenMaskX1_5 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(BenMaskX1(4).PadRight(1), 1), Char())
                        Else
                            .BenMaskX1_5 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If BenMaskX1(5) IsNot Nothing Then
                            .BenMaskX1_6 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(BenMaskX1(5).PadRight(1), 1), Char())
                        Else
                            .BenMaskX1_6 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If BenMaskX1(6) IsNot Nothing Then
                            .BenMaskX1_7 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(BenMaskX1(6).PadRight(1), 1), Char())
                        Else
                            .BenMaskX1_7 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If BenMaskX1(7) IsNot Nothing Then
                            .BenMaskX1_8 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(BenMaskX1(7).PadRight(1), 1), Char())
                        Else
                            .BenMaskX1_8 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If BenMaskX1(8) IsNot Nothing Then
                            .BenMaskX1_9 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(BenMaskX1(8).PadRight(1), 1), Char())
                        Else
                            .BenMaskX1_9 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If BenMaskX1(9) IsNot Nothing Then
                            .BenMaskX1_10 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(BenMaskX1(9).PadRight(1), 1), Char())
                        Else
                            .BenMaskX1_10 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If BenMaskX1(10) IsNot Nothing Then
                            .BenMaskX1_11 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(BenMaskX1(10).PadRight(1), 1), Char())
                        Else
                            .BenMaskX1_11 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If BenMaskX1(11) IsNot Nothing Then
                            .BenMaskX1_12 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(BenMaskX1(11).PadRight(1), 1), Char())
                        Else
                            .BenMaskX1_12 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If BenMaskX1(12) IsNot Nothing Then
                            .BenMaskX1_13 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(BenMaskX1(12).PadRight(1), 1), Char())
                        Else
                            .BenMaskX1_13 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If BenMaskX1(13) IsNot Nothing Then
                            .BenMaskX1_14 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(BenMaskX1(13).PadRight(1), 1), Char())
                        Else
                            .BenMaskX1_14 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If BenMaskX1(14) IsNot Nothing Then
                            .BenMaskX1_15 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(BenMaskX1(14).PadRight(1), 1), Char())
                        Else
                            .BenMaskX1_15 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If BenMaskX1(15) IsNot Nothing Then
                            .BenMaskX1_16 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(BenMaskX1(15).PadRight(1), 1), Char())
                        Else
                            .BenMaskX1_16 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If BenMaskX1(16) IsNot Nothing Then
                            .BenMaskX1_17 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(BenMaskX1(16).PadRight(1), 1), Char())
                        Else
                            .BenMaskX1_17 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If BenMaskX1(17) IsNot Nothing Then
                            .BenMaskX1_18 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(BenMaskX1(17).PadRight(1), 1), Char())
                        Else
                            .BenMaskX1_18 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If BenMaskX1(18) IsNot Nothing Then
                            .BenMaskX1_19 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(BenMaskX1(18).PadRight(1), 1), Char())
                        Else
                            .BenMaskX1_19 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If BenMaskX1(19) IsNot Nothing Then
                            .BenMaskX1_20 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(BenMaskX1(19).PadRight(1), 1), Char())
                        Else
                            .BenMaskX1_20 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If BenMaskX1(20) IsNot Nothing Then
                            .BenMaskX1_21 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(BenMaskX1(20).PadRight(1), 1), Char())
                        Else
                            .BenMaskX1_21 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If BenMaskX1(21) IsNot Nothing Then
                            .BenMaskX1_22 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(BenMaskX1(21).PadRight(1), 1), Char())
                        Else
                            .BenMaskX1_22 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If BenMaskX1(22) IsNot Nothing Then
                            .BenMaskX1_23 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(BenMaskX1(22).PadRight(1), 1), Char())
                        Else
                            .BenMaskX1_23 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If BenMaskX1(23) IsNot Nothing Then
                            .BenMaskX1_24 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(BenMaskX1(23).PadRight(1), 1), Char())
                        Else
                            .BenMaskX1_24 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If BenMaskX1(24) IsNot Nothing Then
                            .BenMaskX1_25 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(BenMaskX1(24).PadRight(1), 1), Char())
                        Else
                            .BenMaskX1_25 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If BenMaskX1(25) IsNot Nothing Then
                            .BenMaskX1_26 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(BenMaskX1(25).PadRight(1), 1), Char())
                        Else
                            .BenMaskX1_26 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If BenMaskX1(26) IsNot Nothing Then
                            .BenMaskX1_27 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(BenMaskX1(26).PadRight(1), 1), Char())
                        Else
                            .BenMaskX1_27 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If BenMaskX1(27) IsNot Nothing Then
                            .BenMaskX1_28 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(BenMaskX1(27).PadRight(1), 1), Char())
                        Else
                            .BenMaskX1_28 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If BenMaskX1(28) IsNot Nothing Then
                            .BenMaskX1_29 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(BenMaskX1(28).PadRight(1), 1), Char())
                        Else
                            .BenMaskX1_29 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If BenMaskX1(29) IsNot Nothing Then
                            .BenMaskX1_30 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(BenMaskX1(29).PadRight(1), 1), Char())
                        Else
                            .BenMaskX1_30 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If BenMaskX1(30) IsNot Nothing Then
                            .BenMaskX1_31 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(BenMaskX1(30).PadRight(1), 1), Char())
                        Else
                            .BenMaskX1_31 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        ' Index 31 of BenMaskX1 is again the highest slot read in this branch.
                        If BenMaskX1(31) IsNot Nothing Then
                            .BenMaskX1_32 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(BenMaskX1(31).PadRight(1), 1), Char())
                        Else
                            .BenMaskX1_32 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        ' FteMultiplier uses VarToCOMP3 with 3 and 4 in this layout.
                        .FteMultiplier = CType(TELTANORNetBase.QSSHPNET.VarToCOMP3(FteMultiplier, 3, 4), Char())
                        If JobSharingRule IsNot Nothing Then
                            .JobSharingRule = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(JobSharingRule.PadRight(1), 1), Char())
                        Else
                            .JobSharingRule = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If UsePosForBens IsNot Nothing Then
                            .UsePosForBens = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(UsePosForBens.PadRight(1), 1), Char())
                        Else
                            .UsePosForBens = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If OpenProjFlag IsNot Nothing Then
                            .OpenProjFlag = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(OpenProjFlag.PadRight(1), 1), Char())
                        Else
                            .OpenProjFlag = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        ' FlagRfu (17) and Comment (50) have the same widths in this layout as in
                        ' the QDBI layout.
                        If FlagRfu IsNot Nothing Then
                            .FlagRfu = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(FlagRfu.PadRight(17), 17), Char())
                        Else
                            .FlagRfu = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(17), 17), Char())
                        End If
                        If Comment IsNot Nothing Then
                            .Comment = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Comment.PadRight(50), 50), Char())
                        Else
                            .Comment = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(50), 50), Char())
                        End If
                        ' BonusCode indexes 0 to 4 map to BonusCode_1 to BonusCode_5 at width 6,
                        ' exactly as in the other branch.
                        If BonusCode(0) IsNot Nothing Then
                            .BonusCode_1 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(BonusCode(0).PadRight(6), 6), Char())
                        Else
                            .BonusCode_1 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(6), 6), Char())
                        End If
                        If BonusCode(1) IsNot Nothing Then
                            .BonusCode_2 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(BonusCode(1).PadRight(6), 6), Char())
                        Else
                            .BonusCode_2 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(6), 6), Char())
                        End If
                        If BonusCode(2) IsNot Nothing Then
                            .BonusCode_3 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(BonusCode(2).PadRight(6), 6), Char())
                        Else
                            .BonusCode_3 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(6), 6), Char())
                        End If
                        If BonusCode(3) IsNot Nothing Then
                            .BonusCode_4 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(BonusCode(3).PadRight(6), 6), Char())
                        Else
                            .BonusCode_4 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(6), 6), Char())
                        End If
                        If BonusCode(4) IsNot Nothing Then
                            .BonusCode_5 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(BonusCode(4).PadRight(6), 6), Char())
                        Else
                            .BonusCode_5 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(6), 6), Char())
                        End If
                        ' BenMaskX2 is copied slot by slot with the same index-plus-one numbering
                        ' as in the QDBI branch.
                        If BenMaskX2(0) IsNot Nothing Then
                            .BenMaskX2_1 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(BenMaskX2(0).PadRight(1), 1), Char())
                        Else
                            .BenMaskX2_1 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If BenMaskX2(1) IsNot Nothing Then
                            .BenMaskX2_2 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(BenMaskX2(1).PadRight(1), 1), Char())
                        Else
                            .BenMaskX2_2 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If BenMaskX2(2) IsNot Nothing Then
                            .BenMaskX2_3 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(BenMaskX2(2).PadRight(1), 1), Char())
                        Else
                            .BenMaskX2_3 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If BenMaskX2(3) IsNot Nothing Then
                            .BenMaskX2_4 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(BenMaskX2(3).PadRight(1), 1), Char())
                        Else
                            .BenMaskX2_4 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If BenMaskX2(4) IsNot Nothing Then
                            .BenMaskX2_5 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(BenMaskX2(4).PadRight(1), 1), Char())
                        Else
                            .BenMaskX2_5 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If BenMaskX2(5) IsNot Nothing Then
                            .BenMaskX2_6 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(BenMaskX2(5).PadRight(1), 1), Char())
                        Else
                            .BenMaskX2_6 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If BenMaskX2(6) IsNot Nothing Then
                            .BenMaskX2_7 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(BenMaskX2(6).PadRight(1), 1), Char())
                        Else
                            .BenMaskX2_7 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If BenMaskX2(7) IsNot Nothing Then
                            .BenMaskX2_8 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(BenMaskX2(7).PadRight(1), 1), Char())
                        Else
                            .BenMaskX2_8 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If BenMaskX2(8) IsNot Nothing Then
                            .BenMaskX2_9 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(BenMaskX2(8).PadRight(1), 1), Char())
                        Else
                            .BenMaskX2_9 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If BenMaskX2(9) IsNot Nothing Then
                            .BenMaskX2_10 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(BenMaskX2(9).PadRight(1), 1), Char())
                        Else
                            .BenMaskX2_10 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If BenMaskX2(10) IsNot Nothing Then
                            .BenMaskX2_11 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(BenMaskX2(10).PadRight(1), 1), Char())
                        Else
                            .BenMaskX2_11 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If BenMaskX2(11) IsNot Nothing Then
                            .BenMaskX2_12 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(BenMaskX2(11).PadRight(1), 1), Char())
                        Else
                            .BenMaskX2_12 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If BenMaskX2(12) IsNot Nothing Then
                            .BenMaskX2_13 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(BenMaskX2(12).PadRight(1), 1), Char())
                        Else
                            .BenMaskX2_13 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If BenMaskX2(13) IsNot Nothing Then
                            .BenMaskX2_14 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(BenMaskX2(13).PadRight(1), 1), Char())
                        Else
                            .BenMaskX2_14 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If BenMaskX2(14) IsNot Nothing Then
                            .BenMaskX2_15 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(BenMaskX2(14).PadRight(1), 1), Char())
                        Else
                            .BenMaskX2_15 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If BenMaskX2(15) IsNot Nothing Then
                            .BenMaskX2_16 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(BenMaskX2(15).PadRight(1), 1), Char())
                        Else
                            .BenMaskX2_16 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If BenMaskX2(16) IsNot Nothing Then
                            .BenMaskX2_17 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(BenMaskX2(16).PadRight(1), 1), Char())
                        Else
                            .BenMaskX2_17 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If BenMaskX2(17) IsNot Nothing Then
                            .BenMaskX2_18 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(BenMaskX2(17).PadRight(1), 1), Char())
                        Else
                            .BenMaskX2_18 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If BenMaskX2(18) IsNot Nothing Then
                            .BenMaskX2_19 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(BenMaskX2(18).PadRight(1), 1), Char())
                        Else
                            .BenMaskX2_19 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If BenMaskX2(19) IsNot Nothing Then
                            .BenMaskX2_20 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(BenMaskX2(19).PadRight(1), 1), Char())
                        Else
                            .BenMaskX2_20 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If BenMaskX2(20) IsNot Nothing Then
                            .BenMaskX2_21 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(BenMaskX2(20).PadRight(1), 1), Char())
                        Else
                            .BenMaskX2_21 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If BenMaskX2(21) IsNot Nothing Then
                            .BenMaskX2_22 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(BenMaskX2(21).PadRight(1), 1), Char())
                        Else
                            .BenMaskX2_22 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If BenMaskX2(22) IsNot Nothing Then
                            .BenMaskX2_23 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(BenMaskX2(22).PadRight(1), 1), Char())
                        Else
                            .BenMaskX2_23 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If BenMaskX2(23) IsNot Nothing Then
                            .BenMaskX2_24 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(BenMaskX2(23).PadRight(1), 1), Char())
                        Else
                            .BenMaskX2_24 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If BenMaskX2(24) IsNot Nothing Then
                            .BenMaskX2_25 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(BenMaskX2(24).PadRight(1), 1), Char())
                        Else
                            .BenMaskX2_25 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If BenMaskX2(25) IsNot Nothing Then
                            .BenMaskX2_26 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(BenMaskX2(25).PadRight(1), 1), Char())
                        Else
                            .BenMaskX2_26 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If BenMaskX2(26) IsNot Nothing Then
                            .BenMaskX2_27 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(BenMaskX2(26).PadRight(1), 1), Char())
                        Else
                            .BenMaskX2_27 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If BenMaskX2(27) IsNot Nothing Then
                            .BenMaskX2_28 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(BenMaskX2(27).PadRight(1), 1), Char())
                        Else
                            .BenMaskX2_28 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If BenMaskX2(28) IsNot Nothing Then
                            .BenMaskX2_29 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(BenMaskX2(28).PadRight(1), 1), Char())
                        Else
                            .BenMaskX2_29 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If BenMaskX2(29) IsNot Nothing Then
                            .BenMaskX2_30 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(BenMaskX2(29).PadRight(1), 1), Char())
                        Else
                            .BenMaskX2_30 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If BenMaskX2(30) IsNot Nothing Then
                            .BenMaskX2_31 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(BenMaskX2(30).PadRight(1), 1), Char())
                        Else
                            .BenMaskX2_31 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        ' Index 31 is the last BenMaskX2 slot read in this branch as well.
                        If BenMaskX2(31) IsNot Nothing Then
                            .BenMaskX2_32 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(BenMaskX2(31).PadRight(1), 1), Char())
                        Else
                            .BenMaskX2_32 = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        ' MaxOverlapDays uses VarToHPUnsignedNum with 2 and 0, identical to the
                        ' QDBI branch.
                        .MaxOverlapDays = CType(TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(MaxOverlapDays, 2, 0), Char())
                        ' Rfu is a 36-wide string written only in this layout, after
                        ' MaxOverlapDays; Nothing becomes thirty-six spaces. It takes the position
                        ' that the SS fields occupy in the QDBI assignment list.
                        If Rfu IsNot Nothing Then
                            .Rfu = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Rfu.PadRight(36), 36), Char())
                        Else
                            .Rfu = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(36), 36), Char())
                        End If
                        ' Returns sHPInt's own serialization. Any exception it raises is still
                        ' caught and reported by the block below.
                        Return (sHPInt.AsString)
                    End With

                Catch Ex As Exception
                    ' The message text here is character for character the same as the QDBI
                    ' branch's, so the message alone does not tell which layout was being built.
                    MsgBox("Error in public " +
                           "AsString" + ".  " +
                           "Class>PERPAY and structure>D_PC_POSITION" + ".  " + "message>" + Ex.Message.ToString + "<" + "stacktrace>" + Ex.StackTrace.ToString)
                    ' The rethrow wraps the message and stack trace in an ApplicationException
                    ' without keeping the original exception object, the same as in the QDBI
                    ' branch.
                    Throw New System.ApplicationException("Error in public " +
                            "AsString" + ".  " +
                            "Class>PERPAY and structure>D_PC_POSITION" + ".  " + "message>" + Ex.Message.ToString + "<" + "stacktrace>" + Ex.StackTrace.ToString)
                End Try
#End Region
            End If

        End Function
    End Structure
End Class
'End of DataBases
