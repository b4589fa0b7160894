Partial Class PERPAY

    Partial Structure PHST_D_JOB_HIST
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Builds the fixed-width text record for this job-history row in one of two layouts and
        ''' returns it. Every string is padded and converted to a fixed width, and every number and
        ''' date goes through a converter with fixed digit arguments. The widths and converters in
        ''' each branch must match what sQDBIInt.AsString or sHPInt.AsString lays out, so a width
        ''' here changes only together with that layout.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString

            ' PHST_D_JOB_HIST is a Structure, so the sQDBIInt and sHPInt fields written below
            ' belong to the copy that AsString runs on. A call made through an
            ' IMasterfileRetriever reference runs on the boxed copy that reference holds. Any
            ' separate structure variable it was boxed from keeps its earlier field values.
            ' strFormat holds the normalised format name and is read only by the one test that
            ' picks the layout.
            Dim strFormat As String

            ' The format name is matched without regard to case or surrounding spaces, so " qdbi "
            ' selects the QDBI layout just as "QDBI" does.
            strFormat = Trim(UCase(DataFormatString))

            ' Only the exact name QDBI selects the first layout. Any other value, including an
            ' empty or Nothing argument or a misspelt name, falls through to the HP layout below
            ' without raising an error.
            If strFormat = "QDBI" Then

                ' The Try covers every field, so the first conversion that throws stops the record
                ' and no text is returned.
                Try

                    ' Assignments through With go to the sQDBIInt field of this instance, and
                    ' sQDBIInt.AsString below reads them back. A call therefore changes the stored
                    ' state of this instance as well as returning text. If a conversion throws,
                    ' the fields assigned before it keep their new values.
                    With sQDBIInt
                        ' A Nothing SsnDiNo is replaced by three spaces, but those spaces still
                        ' pass through InflateString with the same arguments. A missing value is
                        ' therefore written as whatever InflateString makes of blanks, not
                        ' necessarily as blanks.
                        If Not SsnDiNo Is Nothing Then
                            ' The value is padded before the call, so InflateString always
                            ' receives at least three characters: "7" arrives as "7" followed by
                            ' two spaces. PadRight never shortens, so "1234" arrives as four
                            ' characters with width 3, and InflateString alone decides what
                            ' becomes of the extra one. Each result is turned into a Char array,
                            ' because every field of sQDBIInt is assigned that way in this branch.
                            .SsnDiNo = LorroZo.TELTANORNetBase.QSSHPNET.InflateString(SsnDiNo.PadRight(3), 3, "0", False).ToCharArray()
                        Else
                            ' Both paths of this If pass the same width 3, the same fill "0" and
                            ' the same False. The only difference between a missing and a present
                            ' SsnDiNo is the text handed over.
                            .SsnDiNo = LorroZo.TELTANORNetBase.QSSHPNET.InflateString(Space(3), 3, "0", False).ToCharArray()
                        End If

                        ' Ssn, Position and the other numbers and dates get no Nothing check. They
                        ' go straight to their converter, which alone decides how an empty value
                        ' is written. Ssn keeps the (9, 0) pair and VarToHPUnsignedNum in both
                        ' layouts.
                        .Ssn = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(Ssn, 9, 0).ToCharArray
                        ' Position gets the (6, 0) pair in both layouts and, like Ssn, has no
                        ' Nothing check. If VarToHPUnsignedNum throws for an empty or non-numeric
                        ' value, the whole record fails through the Catch, and the fields already
                        ' set keep their new values.
                        .Position = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(Position, 6, 0).ToCharArray
                        If Not YearNo Is Nothing Then
                            ' The year goes through a dedicated QDBI converter into four
                            ' positions. The HP branch writes it into only two positions through
                            ' VBStrToHPStr.
                            .YearNo = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToQDBIYear(YearNo.PadRight(4), "XXXX").ToCharArray
                        Else
                            ' The blank year still goes through VBStrToQDBIYear with the same
                            ' "XXXX" argument as a real year, so the stored field is that
                            ' converter's rendering of four spaces.
                            .YearNo = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToQDBIYear(Space(4), "XXXX").ToCharArray
                        End If
                        ' For every string field, Nothing and empty text give the same output: ""
                        ' padded to 20 and Space(20) are both twenty blanks. PadRight only
                        ' lengthens and never shortens, so a 25-character name stays 25 characters
                        ' after PadRight(20), and any fitting to 20 positions is up to
                        ' VBStrToHPStr. The padding length and the width argument are the same
                        ' number on every line, so change both together.
                        If Not LastName Is Nothing Then
                            ' For LastName "Smith" the converter receives "Smith" and fifteen
                            ' spaces, twenty characters in all, with width 20. Twenty is also the
                            ' LastName width in the HP layout, so this field has the same size in
                            ' both branches.
                            .LastName = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LastName.PadRight(20), 20).ToCharArray
                        Else
                            .LastName = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(20), 20).ToCharArray
                        End If
                        If Not FirstName Is Nothing Then
                            ' FirstName is padded to 12, so "Ann" reaches VBStrToHPStr as "Ann"
                            ' followed by nine spaces. The HP branch uses the same 12.
                            .FirstName = TELTANORNetBase.QSSHPNET.VBStrToHPStr(FirstName.PadRight(12), 12).ToCharArray
                        Else
                            .FirstName = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(12), 12).ToCharArray
                        End If
                        If Not MidInit Is Nothing Then
                            ' MidInit takes two positions, so "Q" becomes "Q" and one space before
                            ' conversion.
                            .MidInit = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MidInit.PadRight(2), 2).ToCharArray
                        Else
                            .MidInit = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                        End If
                        If Not EmpType Is Nothing Then
                            ' EmpType, BargUnitNo, ReportCode and ContractType are two-position
                            ' codes in both layouts. A one-character code such as "F" is sent as
                            ' "F" and a trailing space.
                            .EmpType = TELTANORNetBase.QSSHPNET.VBStrToHPStr(EmpType.PadRight(2), 2).ToCharArray
                        Else
                            .EmpType = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                        End If
                        If Not BargUnitNo Is Nothing Then
                            .BargUnitNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(BargUnitNo.PadRight(2), 2).ToCharArray
                        Else
                            .BargUnitNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                        End If
                        If Not ReportCode Is Nothing Then
                            .ReportCode = TELTANORNetBase.QSSHPNET.VBStrToHPStr(ReportCode.PadRight(2), 2).ToCharArray
                        Else
                            .ReportCode = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                        End If
                        ' Every name field in this record takes 30 positions and its abbreviation
                        ' takes 8. The ReportCode, Pos, JobCat, JobCode, Location, Seniority, Paf
                        ' and Term name pairs all follow that 30 and 8 pattern in both branches,
                        ' so a width change to one pair breaks that symmetry unless the others
                        ' follow.
                        If Not ReportCodeName Is Nothing Then
                            .ReportCodeName = TELTANORNetBase.QSSHPNET.VBStrToHPStr(ReportCodeName.PadRight(30), 30).ToCharArray
                        Else
                            .ReportCodeName = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(30), 30).ToCharArray
                        End If
                        If Not ReportCodeNameAbbr Is Nothing Then
                            ' An abbreviation such as "ADMIN" is padded to "ADMIN" and three
                            ' spaces before conversion. One of nine or more characters is passed
                            ' at full length with width 8.
                            .ReportCodeNameAbbr = TELTANORNetBase.QSSHPNET.VBStrToHPStr(ReportCodeNameAbbr.PadRight(8), 8).ToCharArray
                        Else
                            .ReportCodeNameAbbr = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                        End If
                        If Not ContractType Is Nothing Then
                            .ContractType = TELTANORNetBase.QSSHPNET.VBStrToHPStr(ContractType.PadRight(2), 2).ToCharArray
                        Else
                            .ContractType = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                        End If
                        If Not PosName Is Nothing Then
                            ' PosName follows the same rule as ReportCodeName: 30 both in the
                            ' padding and in the width argument.
                            .PosName = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PosName.PadRight(30), 30).ToCharArray
                        Else
                            .PosName = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(30), 30).ToCharArray
                        End If
                        If Not PosNameAbbr Is Nothing Then
                            .PosNameAbbr = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PosNameAbbr.PadRight(8), 8).ToCharArray
                        Else
                            .PosNameAbbr = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                        End If
                        ' Dates in this layout go through VBDateToHPUnsignedNum. The HP branch
                        ' writes most of the same dates with VBDateToCOMP.
                        .PosStartDate = TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(PosStartDate).ToCharArray
                        ' PosEndDate, like every date in this record, is handed over with no
                        ' Nothing or empty check. An unset end date is therefore written as
                        ' whatever VBDateToHPUnsignedNum returns for that value.
                        .PosEndDate = TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(PosEndDate).ToCharArray
                        If Not PosComment Is Nothing Then
                            ' PosComment is the widest text field of the record at 40 positions.
                            ' EmpPosComment further down takes only 30, so the two comments do not
                            ' share a padding length.
                            .PosComment = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PosComment.PadRight(40), 40).ToCharArray
                        Else
                            .PosComment = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(40), 40).ToCharArray
                        End If
                        ' Whole-number codes such as JobCat, JobCode and Location use
                        ' VarToHPUnsignedNum here. The HP branch uses VarToCOMP for them with the
                        ' same digit pairs.
                        .JobCat = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(JobCat, 4, 0).ToCharArray
                        If Not JobCatName Is Nothing Then
                            .JobCatName = TELTANORNetBase.QSSHPNET.VBStrToHPStr(JobCatName.PadRight(30), 30).ToCharArray
                        Else
                            .JobCatName = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(30), 30).ToCharArray
                        End If
                        If Not JobCatNameAbbr Is Nothing Then
                            .JobCatNameAbbr = TELTANORNetBase.QSSHPNET.VBStrToHPStr(JobCatNameAbbr.PadRight(8), 8).ToCharArray
                        Else
                            .JobCatNameAbbr = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                        End If
                        ' JobCode uses (6, 0), wider than the (4, 0) of JobCat and Location. A
                        ' change to the length of the code means changing this pair and the
                        ' VarToCOMP pair in the HP branch together.
                        .JobCode = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(JobCode, 6, 0).ToCharArray
                        If Not JobCodeName Is Nothing Then
                            .JobCodeName = TELTANORNetBase.QSSHPNET.VBStrToHPStr(JobCodeName.PadRight(30), 30).ToCharArray
                        Else
                            .JobCodeName = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(30), 30).ToCharArray
                        End If
                        If Not JobCodeNameAbbr Is Nothing Then
                            .JobCodeNameAbbr = TELTANORNetBase.QSSHPNET.VBStrToHPStr(JobCodeNameAbbr.PadRight(8), 8).ToCharArray
                        Else
                            .JobCodeNameAbbr = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                        End If
                        ' Location shares the (4, 0) pair with JobCat, and the HP branch keeps
                        ' that pairing under VarToCOMP.
                        .Location = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(Location, 4, 0).ToCharArray
                        If Not LocationName Is Nothing Then
                            .LocationName = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LocationName.PadRight(30), 30).ToCharArray
                        Else
                            .LocationName = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(30), 30).ToCharArray
                        End If
                        If Not LocationNameAbbr Is Nothing Then
                            .LocationNameAbbr = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LocationNameAbbr.PadRight(8), 8).ToCharArray
                        Else
                            .LocationNameAbbr = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                        End If
                        ' Fte, FteMultiplier and PercentOfPos share the (3, 4) pair, and EoFte
                        ' further down uses (1, 4). This branch writes every fractional number
                        ' with VarToQDBISignedNum. The HP branch splits the same fields between
                        ' VarToCOMP, VarToCOMP3 and VarToHPSignedNum.
                        .Fte = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Fte, 3, 4).ToCharArray
                        ' FteMultiplier repeats Fte's converter and (3, 4) pair, so the two are
                        ' written alike in this layout. In the HP branch they also share
                        ' VarToCOMP3.
                        .FteMultiplier = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(FteMultiplier, 3, 4).ToCharArray
                        ' FteStartDate goes through the same date converter as the position and
                        ' employee-position dates around it.
                        .FteStartDate = TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(FteStartDate).ToCharArray
                        ' EmpPosStartDate and EmpPosEndDate are separate from PosStartDate and
                        ' PosEndDate above. Each of the four dates has its own call, so a change
                        ' to date handling has to touch all four, in both branches.
                        .EmpPosStartDate = TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(EmpPosStartDate).ToCharArray
                        .EmpPosEndDate = TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(EmpPosEndDate).ToCharArray
                        If Not EmpPosComment Is Nothing Then
                            .EmpPosComment = TELTANORNetBase.QSSHPNET.VBStrToHPStr(EmpPosComment.PadRight(30), 30).ToCharArray
                        Else
                            .EmpPosComment = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(30), 30).ToCharArray
                        End If
                        ' PercentOfPos takes the same converter and (3, 4) pair as Fte and
                        ' FteMultiplier. Those three calls change together in both branches.
                        .PercentOfPos = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(PercentOfPos, 3, 4).ToCharArray
                        ' HoursDay uses the (2, 2) pair, which each of the seven weekly entries
                        ' below also uses. A change to the precision of daily hours therefore
                        ' means changing eight calls in each branch.
                        .HoursDay = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(HoursDay, 2, 2).ToCharArray
                        ' The array is zero-based but the record fields count from one, so
                        ' HoursDayWeek(0) fills HoursDayWeek_1 and HoursDayWeek(6) fills
                        ' HoursDayWeek_7. The array must exist and hold at least seven entries.
                        ' Otherwise it throws here, and the whole record fails through the Catch.
                        .HoursDayWeek_1 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(HoursDayWeek(0), 2, 2).ToCharArray
                        .HoursDayWeek_2 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(HoursDayWeek(1), 2, 2).ToCharArray
                        .HoursDayWeek_3 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(HoursDayWeek(2), 2, 2).ToCharArray
                        .HoursDayWeek_4 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(HoursDayWeek(3), 2, 2).ToCharArray
                        .HoursDayWeek_5 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(HoursDayWeek(4), 2, 2).ToCharArray
                        .HoursDayWeek_6 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(HoursDayWeek(5), 2, 2).ToCharArray
                        .HoursDayWeek_7 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(HoursDayWeek(6), 2, 2).ToCharArray
                        ' DaysYear (4, 2), MonthsYear (2, 2) and WorkCalDays (5, 2) differ only in
                        ' the first number of the pair. Each keeps its own pair in the HP branch,
                        ' where the converter also differs between them.
                        .DaysYear = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(DaysYear, 4, 2).ToCharArray
                        .MonthsYear = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(MonthsYear, 2, 2).ToCharArray
                        .WorkCalDays = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(WorkCalDays, 5, 2).ToCharArray
                        ' SalarySched, RangeOrClass and Step are repeated further down by
                        ' AdvSalarySched, AdvRangeOrClass and AdvStep at the same widths of 2, 4
                        ' and 2. CellAmount and AdvCellAmount both use (9, 2). The code keeps the
                        ' two groups at equal widths.
                        If Not SalarySched Is Nothing Then
                            .SalarySched = TELTANORNetBase.QSSHPNET.VBStrToHPStr(SalarySched.PadRight(2), 2).ToCharArray
                        Else
                            .SalarySched = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                        End If
                        If Not RangeOrClass Is Nothing Then
                            ' RangeOrClass "AB" is sent as "AB" and two spaces with width 4.
                            .RangeOrClass = TELTANORNetBase.QSSHPNET.VBStrToHPStr(RangeOrClass.PadRight(4), 4).ToCharArray
                        Else
                            .RangeOrClass = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                        End If
                        ' Step is a reserved word in Visual Basic, so the member needs brackets
                        ' when it stands alone. After the dot of the With block, .Step needs none.
                        If Not [Step] Is Nothing Then
                            .Step = TELTANORNetBase.QSSHPNET.VBStrToHPStr([Step].PadRight(2), 2).ToCharArray
                        Else
                            .Step = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                        End If
                        ' All money amounts, from CellAmount through OtherBonus, use the (9, 2)
                        ' pair in both layouts.
                        .CellAmount = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(CellAmount, 9, 2).ToCharArray
                        ' AdvDate sits between CellAmount and the Adv string fields and is the
                        ' only date inside that group.
                        .AdvDate = TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(AdvDate).ToCharArray
                        If Not AdvSalarySched Is Nothing Then
                            .AdvSalarySched = TELTANORNetBase.QSSHPNET.VBStrToHPStr(AdvSalarySched.PadRight(2), 2).ToCharArray
                        Else
                            .AdvSalarySched = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                        End If
                        If Not AdvRangeOrClass Is Nothing Then
                            .AdvRangeOrClass = TELTANORNetBase.QSSHPNET.VBStrToHPStr(AdvRangeOrClass.PadRight(4), 4).ToCharArray
                        Else
                            .AdvRangeOrClass = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                        End If
                        If Not AdvStep Is Nothing Then
                            .AdvStep = TELTANORNetBase.QSSHPNET.VBStrToHPStr(AdvStep.PadRight(2), 2).ToCharArray
                        Else
                            .AdvStep = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                        End If
                        ' AdvCellAmount is written exactly as CellAmount is, with the signed QDBI
                        ' converter and (9, 2).
                        .AdvCellAmount = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(AdvCellAmount, 9, 2).ToCharArray
                        If Not Seniority Is Nothing Then
                            ' Seniority is a two-position string. SeniorityHours below is numeric
                            ' and goes through the signed converter with (5, 2), the same pair as
                            ' WorkCalDays.
                            .Seniority = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Seniority.PadRight(2), 2).ToCharArray
                        Else
                            .Seniority = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                        End If
                        If Not SeniorityName Is Nothing Then
                            .SeniorityName = TELTANORNetBase.QSSHPNET.VBStrToHPStr(SeniorityName.PadRight(30), 30).ToCharArray
                        Else
                            .SeniorityName = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(30), 30).ToCharArray
                        End If
                        If Not SeniorityNameAbbr Is Nothing Then
                            .SeniorityNameAbbr = TELTANORNetBase.QSSHPNET.VBStrToHPStr(SeniorityNameAbbr.PadRight(8), 8).ToCharArray
                        Else
                            .SeniorityNameAbbr = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                        End If
                        .SeniorityHours = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(SeniorityHours, 5, 2).ToCharArray
                        ' PerDiemDays uses (2, 2) like MonthsYear and HoursDay. In the HP branch
                        ' it goes to VarToCOMP, while PerDiemBonus, a few lines on, goes to
                        ' VarToCOMP3.
                        .PerDiemDays = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(PerDiemDays, 2, 2).ToCharArray
                        .PayRateEo = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(PayRateEo, 9, 2).ToCharArray
                        .PayRatePpp = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(PayRatePpp, 9, 2).ToCharArray
                        .AnnualBase = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(AnnualBase, 9, 2).ToCharArray
                        .AddtlPay = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(AddtlPay, 9, 2).ToCharArray
                        .DegreePay = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(DegreePay, 9, 2).ToCharArray
                        .PercentBonus = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(PercentBonus, 9, 2).ToCharArray
                        .PerDiemBonus = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(PerDiemBonus, 9, 2).ToCharArray
                        .LongBonus = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(LongBonus, 9, 2).ToCharArray
                        .OtherBonus = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(OtherBonus, 9, 2).ToCharArray
                        ' PafDate starts the group of PafDate, PafId, PafName and PafNameAbbr.
                        ' Only the date goes through a number converter; the other three are
                        ' strings of width 4, 30 and 8.
                        .PafDate = TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(PafDate).ToCharArray
                        If Not PafId Is Nothing Then
                            ' PafId "12" is sent as "12" and two spaces with width 4.
                            .PafId = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PafId.PadRight(4), 4).ToCharArray
                        Else
                            .PafId = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                        End If
                        If Not PafName Is Nothing Then
                            .PafName = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PafName.PadRight(30), 30).ToCharArray
                        Else
                            .PafName = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(30), 30).ToCharArray
                        End If
                        If Not PafNameAbbr Is Nothing Then
                            .PafNameAbbr = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PafNameAbbr.PadRight(8), 8).ToCharArray
                        Else
                            .PafNameAbbr = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                        End If
                        ' HireDate and TermDate have no Nothing check. Each is passed as is to
                        ' VBDateToHPUnsignedNum here and to VBDateToCOMP in the HP branch.
                        .HireDate = TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(HireDate).ToCharArray
                        .TermDate = TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(TermDate).ToCharArray
                        If Not TermNo Is Nothing Then
                            ' TermNo is stored as a two-position string, not a number. A code such
                            ' as "5" reaches VBStrToHPStr as "5" and one space, left-aligned, and
                            ' no numeric converter is involved.
                            .TermNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(TermNo.PadRight(2), 2).ToCharArray
                        Else
                            .TermNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                        End If
                        If Not TermName Is Nothing Then
                            .TermName = TELTANORNetBase.QSSHPNET.VBStrToHPStr(TermName.PadRight(30), 30).ToCharArray
                        Else
                            .TermName = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(30), 30).ToCharArray
                        End If
                        If Not TermNameAbbr Is Nothing Then
                            .TermNameAbbr = TELTANORNetBase.QSSHPNET.VBStrToHPStr(TermNameAbbr.PadRight(8), 8).ToCharArray
                        Else
                            .TermNameAbbr = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                        End If
                        ' EffectiveDate and EffDate are two distinct fields, and both are written.
                        ' In this layout both use VBDateToHPUnsignedNum, while the HP branch
                        ' switches only EffectiveDate to VBDateToCOMP.
                        .EffectiveDate = TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(EffectiveDate).ToCharArray
                        ' UserField(0) to UserField(4) fill UserField_1 to UserField_5. The
                        ' Nothing check covers each element but not the array itself, so the array
                        ' must exist and hold at least five entries or the record fails through
                        ' the Catch.
                        If Not UserField(0) Is Nothing Then
                            ' Each of the five user fields is six positions wide. UserField(0)
                            ' "X1" is sent as "X1" and four spaces.
                            .UserField_1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(UserField(0).PadRight(6), 6).ToCharArray
                        Else
                            .UserField_1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(6), 6).ToCharArray
                        End If
                        If Not UserField(1) Is Nothing Then
                            .UserField_2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(UserField(1).PadRight(6), 6).ToCharArray
                        Else
                            .UserField_2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(6), 6).ToCharArray
                        End If
                        If Not UserField(2) Is Nothing Then
                            .UserField_3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(UserField(2).PadRight(6), 6).ToCharArray
                        Else
                            .UserField_3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(6), 6).ToCharArray
                        End If
                        If Not UserField(3) Is Nothing Then
                            .UserField_4 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(UserField(3).PadRight(6), 6).ToCharArray
                        Else
                            .UserField_4 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(6), 6).ToCharArray
                        End If
                        If Not UserField(4) Is Nothing Then
                            .UserField_5 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(UserField(4).PadRight(6), 6).ToCharArray
                        Else
                            .UserField_5 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(6), 6).ToCharArray
                        End If
                        ' AdjStartDate and EffDate are written after the user fields, and both
                        ' keep VBDateToHPUnsignedNum in the HP layout too.
                        .AdjStartDate = TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(AdjStartDate).ToCharArray
                        .EffDate = TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(EffDate).ToCharArray
                        ' EoFte is the only field in this branch whose pair starts with 1. Its (1,
                        ' 4) pair is kept unchanged in the HP branch.
                        .EoFte = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(EoFte, 1, 4).ToCharArray
                        If Not MaGroup Is Nothing Then
                            ' MaGroup is a single position. "A" passes through PadRight(1)
                            ' unchanged, and an empty string becomes one space.
                            .MaGroup = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MaGroup.PadRight(1), 1).ToCharArray
                        Else
                            .MaGroup = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        End If
                        If Not W4ControlGroup Is Nothing Then
                            ' W4ControlGroup takes four positions in both layouts.
                            .W4ControlGroup = TELTANORNetBase.QSSHPNET.VBStrToHPStr(W4ControlGroup.PadRight(4), 4).ToCharArray
                        Else
                            .W4ControlGroup = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                        End If
                        ' PayHourlyRate (3, 2) and PayBaseRet (6, 2) are narrower than the (9, 2)
                        ' money amounts above. Their pairs stay the same in both layouts, though
                        ' the HP branch uses a different converter for them.
                        .PayHourlyRate = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(PayHourlyRate, 3, 2).ToCharArray
                        .PayBaseRet = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(PayBaseRet, 6, 2).ToCharArray
                        If Not Rfu Is Nothing Then
                            ' Rfu takes 11 positions, and a Nothing value yields eleven blanks
                            ' before conversion, like every other string field.
                            .Rfu = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Rfu.PadRight(11), 11).ToCharArray
                        Else
                            .Rfu = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(11), 11).ToCharArray
                        End If
                        ' Flag(0) to Flag(19) fill Flag_1 to Flag_20, one position each. A Nothing
                        ' element becomes a single blank, but the array must exist and hold at
                        ' least twenty entries. An element longer than one character, such as
                        ' "YN", reaches VBStrToHPStr at full length with width 1.
                        If Not Flag(0) Is Nothing Then
                            ' Flag(0) "Y" passes unchanged, because PadRight(1) on a one-character
                            ' string adds nothing. An empty string becomes one space, the same as
                            ' the Nothing path.
                            .Flag_1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Flag(0).PadRight(1), 1).ToCharArray
                        Else
                            .Flag_1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        End If
                        If Not Flag(1) Is Nothing Then
                            .Flag_2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Flag(1).PadRight(1), 1).ToCharArray
                        Else
                            .Flag_2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        End If
                        If Not Flag(2) Is Nothing Then
                            .Flag_3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Flag(2).PadRight(1), 1).ToCharArray
                        Else
                            .Flag_3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        End If
                        If Not Flag(3) Is Nothing Then
                            .Flag_4 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Flag(3).PadRight(1), 1).ToCharArray
                        Else
                            .Flag_4 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        End If
                        If Not Flag(4) Is Nothing Then
                            .Flag_5 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Flag(4).PadRight(1), 1).ToCharArray
                        Else
                            .Flag_5 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        End If
                        If Not Flag(5) Is Nothing Then
                            .Flag_6 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Flag(5).PadRight(1), 1).ToCharArray
                        Else
                            .Flag_6 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        End If
                        If Not Flag(6) Is Nothing Then
                            .Flag_7 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Flag(6).PadRight(1), 1).ToCharArray
                        Else
                            .Flag_7 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        End If
                        If Not Flag(7) Is Nothing Then
                            .Flag_8 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Flag(7).PadRight(1), 1).ToCharArray
                        Else
                            .Flag_8 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        End If
                        If Not Flag(8) Is Nothing Then
                            .Flag_9 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Flag(8).PadRight(1), 1).ToCharArray
                        Else
                            .Flag_9 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        End If
                        If Not Flag(9) Is Nothing Then
                            ' From here the field suffix has two digits while the index stays one
                            ' lower: Flag(9) fills Flag_10 and Flag(19) fills Flag_20. When
                            ' inserting or reordering a flag, change the index and the field name
                            ' together.
                            .Flag_10 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Flag(9).PadRight(1), 1).ToCharArray
                        Else
                            .Flag_10 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        End If
                        If Not Flag(10) Is Nothing Then
                            .Flag_11 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Flag(10).PadRight(1), 1).ToCharArray
                        Else
                            .Flag_11 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        End If
                        If Not Flag(11) Is Nothing Then
                            .Flag_12 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Flag(11).PadRight(1), 1).ToCharArray
                        Else
                            .Flag_12 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        End If
                        If Not Flag(12) Is Nothing Then
                            .Flag_13 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Flag(12).PadRight(1), 1).ToCharArray
                        Else
                            .Flag_13 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        End If
                        If Not Flag(13) Is Nothing Then
                            .Flag_14 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Flag(13).PadRight(1), 1).ToCharArray
                        Else
                            .Flag_14 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        End If
                        If Not Flag(14) Is Nothing Then
                            .Flag_15 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Flag(14).PadRight(1), 1).ToCharArray
                        Else
                            .Flag_15 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        End If
                        If Not Flag(15) Is Nothing Then
                            .Flag_16 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Flag(15).PadRight(1), 1).ToCharArray
                        Else
                            .Flag_16 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        End If
                        If Not Flag(16) Is Nothing Then
                            .Flag_17 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Flag(16).PadRight(1), 1).ToCharArray
                        Else
                            .Flag_17 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        End If
                        If Not Flag(17) Is Nothing Then
                            .Flag_18 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Flag(17).PadRight(1), 1).ToCharArray
                        Else
                            .Flag_18 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        End If
                        If Not Flag(18) Is Nothing Then
                            .Flag_19 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Flag(18).PadRight(1), 1).ToCharArray
                        Else
                            .Flag_19 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        End If
                        If Not Flag(19) Is Nothing Then
                            .Flag_20 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Flag(19).PadRight(1), 1).ToCharArray
                        Else
                            .Flag_20 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        End If
                        If Not RecordId1 Is Nothing Then
                            ' RecordId1 and RecordId2 are plain string members, not array
                            ' elements. Each is one position wide in both layouts.
                            .RecordId1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(RecordId1.PadRight(1), 1).ToCharArray
                        Else
                            .RecordId1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        End If
                        If Not RecordId2 Is Nothing Then
                            .RecordId2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(RecordId2.PadRight(1), 1).ToCharArray
                        Else
                            .RecordId2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        End If
                        ' The audit user ids take eight positions in this layout but only four in
                        ' the HP branch.
                        If Not AuditAddId Is Nothing Then
                            .AuditAddId = TELTANORNetBase.QSSHPNET.VBStrToHPStr(AuditAddId.PadRight(8), 8).ToCharArray
                        Else
                            .AuditAddId = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                        End If
                        ' The audit time is written as a separate (8, 0) number next to its date.
                        ' The HP branch writes it with VarToCOMP and the same pair.
                        .AuditAddDate = TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(AuditAddDate).ToCharArray
                        ' AuditAddTime has no Nothing check. Its (8, 0) value goes straight to
                        ' VarToHPUnsignedNum, as Ssn and Position do.
                        .AuditAddTime = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(AuditAddTime, 8, 0).ToCharArray
                        If Not AuditChangeId Is Nothing Then
                            ' AuditChangeId has the same eight-position width as AuditAddId in
                            ' this layout.
                            .AuditChangeId = TELTANORNetBase.QSSHPNET.VBStrToHPStr(AuditChangeId.PadRight(8), 8).ToCharArray
                        Else
                            .AuditChangeId = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                        End If
                        ' AuditChangeDate and AuditChangeTime use the same date converter and the
                        ' same (8, 0) time pair as the add pair above, so both audit stamps are
                        ' written the same way.
                        .AuditChangeDate = TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(AuditChangeDate).ToCharArray
                        .AuditChangeTime = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(AuditChangeTime, 8, 0).ToCharArray
                    End With

                    ' The text comes from sQDBIInt.AsString, which reads the fields by name. The
                    ' field order and total length of the record are therefore set by that
                    ' structure, not by the order of the assignments above.
                    AsString = sQDBIInt.AsString()

                Catch ex As Exception

                    ' MsgBox shows a modal dialog and waits until it is closed, so the exception
                    ' below is raised only after someone dismisses it.
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>PHST_D_JOB_HIST.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    ' The caught exception is not attached as InnerException. Its message and
                    ' stack trace reach the caller only as text inside this ApplicationException's
                    ' message. Every failure inside the With block ends up here, including a
                    ' Nothing array or an index beyond its end.
                    Throw New System.ApplicationException("Error in public AsString.  Class>PERPAY and structure>PHST_D_JOB_HIST.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

                End Try

            Else

                ' The HP layout takes every format name other than QDBI. It carries Ssn0, PosDiNo
                ' and DiNo, which the QDBI branch never sets. It also uses narrower SsnDiNo,
                ' YearNo and audit-id fields.
                Try

                    ' As in the QDBI branch, this writes into the sHPInt field of this instance.
                    ' The values of the last HP call stay in sHPInt after return, and a failure
                    ' part-way leaves it partly updated.
                    With sHPInt

                        ' SsnDiNo takes two positions here and goes through VBStrToHPStr of
                        ' QSSHPNET, not InflateString as in the QDBI branch.
                        If Not SsnDiNo Is Nothing Then
                            ' A three-character SsnDiNo, which the QDBI width accepts, reaches
                            ' this converter at full length with width 2. "A" is sent as "A" and
                            ' one space.
                            .SsnDiNo = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(SsnDiNo.PadRight(2), 2).ToCharArray()
                        Else
                            .SsnDiNo = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray()
                        End If

                        ' Ssn0 is a one-digit unsigned number that only this layout carries.
                        .Ssn0 = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(Ssn0, 1, 0).ToCharArray
                        ' Ssn uses the same converter and (9, 0) pair as the QDBI branch, so only
                        ' the fields around it change between layouts.
                        .Ssn = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(Ssn, 9, 0).ToCharArray
                        ' PosDiNo and DiNo exist only in this layout and follow the same
                        ' blank-on-Nothing rule as the other strings.
                        If Not PosDiNo Is Nothing Then
                            ' PosDiNo "3" is sent as "3" and one space with width 2. DiNo below
                            ' follows the same rule.
                            .PosDiNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PosDiNo.PadRight(2), 2).ToCharArray
                        Else
                            .PosDiNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                        End If
                        ' Position is converted by exactly the same call as in the QDBI branch.
                        .Position = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(Position, 6, 0).ToCharArray
                        If Not DiNo Is Nothing Then
                            .DiNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(DiNo.PadRight(2), 2).ToCharArray
                        Else
                            .DiNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                        End If
                        ' The year takes only two positions here, against four in the QDBI layout.
                        ' A longer YearNo is passed at full length to VBStrToHPStr with width 2.
                        If Not YearNo Is Nothing Then
                            .YearNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(YearNo.PadRight(2), 2).ToCharArray
                        Else
                            ' A blank year in this layout goes through VBStrToHPStr with width 2,
                            ' so the "XXXX" argument of the QDBI year converter plays no part
                            ' here.
                            .YearNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                        End If
                        ' Each string call from LastName through PosNameAbbr matches the QDBI
                        ' branch in padding and width. Between the layouts, these fields differ
                        ' only in the record structure that receives them.
                        If Not LastName Is Nothing Then
                            .LastName = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LastName.PadRight(20), 20).ToCharArray
                        Else
                            .LastName = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(20), 20).ToCharArray
                        End If
                        If Not FirstName Is Nothing Then
                            .FirstName = TELTANORNetBase.QSSHPNET.VBStrToHPStr(FirstName.PadRight(12), 12).ToCharArray
                        Else
                            .FirstName = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(12), 12).ToCharArray
                        End If
                        If Not MidInit Is Nothing Then
                            .MidInit = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MidInit.PadRight(2), 2).ToCharArray
                        Else
                            .MidInit = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                        End If
                        If Not EmpType Is Nothing Then
                            .EmpType = TELTANORNetBase.QSSHPNET.VBStrToHPStr(EmpType.PadRight(2), 2).ToCharArray
                        Else
                            .EmpType = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                        End If
                        If Not BargUnitNo Is Nothing Then
                            .BargUnitNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(BargUnitNo.PadRight(2), 2).ToCharArray
                        Else
                            .BargUnitNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                        End If
                        If Not ReportCode Is Nothing Then
                            .ReportCode = TELTANORNetBase.QSSHPNET.VBStrToHPStr(ReportCode.PadRight(2), 2).ToCharArray
                        Else
                            .ReportCode = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                        End If
                        If Not ReportCodeName Is Nothing Then
                            .ReportCodeName = TELTANORNetBase.QSSHPNET.VBStrToHPStr(ReportCodeName.PadRight(30), 30).ToCharArray
                        Else
                            .ReportCodeName = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(30), 30).ToCharArray
                        End If
                        If Not ReportCodeNameAbbr Is Nothing Then
                            .ReportCodeNameAbbr = TELTANORNetBase.QSSHPNET.VBStrToHPStr(ReportCodeNameAbbr.PadRight(8), 8).ToCharArray
                        Else
                            .ReportCodeNameAbbr = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                        End If
                        If Not ContractType Is Nothing Then
                            .ContractType = TELTANORNetBase.QSSHPNET.VBStrToHPStr(ContractType.PadRight(2), 2).ToCharArray
                        Else
                            .ContractType = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                        End If
                        If Not PosName Is Nothing Then
                            .PosName = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PosName.PadRight(30), 30).ToCharArray
                        Else
                            .PosName = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(30), 30).ToCharArray
                        End If
                        If Not PosNameAbbr Is Nothing Then
                            .PosNameAbbr = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PosNameAbbr.PadRight(8), 8).ToCharArray
                        Else
                            .PosNameAbbr = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                        End If
                        ' Dates in this branch go through VBDateToCOMP, except AdjStartDate and
                        ' EffDate further down.
                        .PosStartDate = TELTANORNetBase.QSSHPNET.VBDateToCOMP(PosStartDate).ToCharArray
                        ' PosEndDate uses VBDateToCOMP like PosStartDate. An unset date is passed
                        ' through unchecked, as in the QDBI branch.
                        .PosEndDate = TELTANORNetBase.QSSHPNET.VBDateToCOMP(PosEndDate).ToCharArray
                        If Not PosComment Is Nothing Then
                            ' PosComment keeps its 40 positions in this layout too.
                            .PosComment = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PosComment.PadRight(40), 40).ToCharArray
                        Else
                            .PosComment = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(40), 40).ToCharArray
                        End If
                        ' JobCat, JobCode and Location use VarToCOMP here. Ssn and Position above
                        ' keep VarToHPUnsignedNum in this layout too.
                        .JobCat = TELTANORNetBase.QSSHPNET.VarToCOMP(JobCat, 4, 0).ToCharArray
                        If Not JobCatName Is Nothing Then
                            .JobCatName = TELTANORNetBase.QSSHPNET.VBStrToHPStr(JobCatName.PadRight(30), 30).ToCharArray
                        Else
                            .JobCatName = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(30), 30).ToCharArray
                        End If
                        If Not JobCatNameAbbr Is Nothing Then
                            .JobCatNameAbbr = TELTANORNetBase.QSSHPNET.VBStrToHPStr(JobCatNameAbbr.PadRight(8), 8).ToCharArray
                        Else
                            .JobCatNameAbbr = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                        End If
                        ' JobCode keeps its (6, 0) pair under VarToCOMP, as JobCat and Location
                        ' keep (4, 0).
                        .JobCode = TELTANORNetBase.QSSHPNET.VarToCOMP(JobCode, 6, 0).ToCharArray
                        If Not JobCodeName Is Nothing Then
                            .JobCodeName = TELTANORNetBase.QSSHPNET.VBStrToHPStr(JobCodeName.PadRight(30), 30).ToCharArray
                        Else
                            .JobCodeName = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(30), 30).ToCharArray
                        End If
                        If Not JobCodeNameAbbr Is Nothing Then
                            .JobCodeNameAbbr = TELTANORNetBase.QSSHPNET.VBStrToHPStr(JobCodeNameAbbr.PadRight(8), 8).ToCharArray
                        Else
                            .JobCodeNameAbbr = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                        End If
                        .Location = TELTANORNetBase.QSSHPNET.VarToCOMP(Location, 4, 0).ToCharArray
                        If Not LocationName Is Nothing Then
                            .LocationName = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LocationName.PadRight(30), 30).ToCharArray
                        Else
                            .LocationName = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(30), 30).ToCharArray
                        End If
                        If Not LocationNameAbbr Is Nothing Then
                            .LocationNameAbbr = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LocationNameAbbr.PadRight(8), 8).ToCharArray
                        Else
                            .LocationNameAbbr = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                        End If
                        ' VarToCOMP or VarToCOMP3 is chosen per field, not by digit count. Fte (3,
                        ' 4) and DaysYear (4, 2) both have six digits, yet Fte uses VarToCOMP3 and
                        ' DaysYear uses VarToCOMP. When adding a field, take the converter from
                        ' the record layout, not from a neighbour of similar size.
                        .Fte = TELTANORNetBase.QSSHPNET.VarToCOMP3(Fte, 3, 4).ToCharArray
                        .FteMultiplier = TELTANORNetBase.QSSHPNET.VarToCOMP3(FteMultiplier, 3, 4).ToCharArray
                        ' FteStartDate, EmpPosStartDate and EmpPosEndDate all switch to
                        ' VBDateToCOMP in this branch.
                        .FteStartDate = TELTANORNetBase.QSSHPNET.VBDateToCOMP(FteStartDate).ToCharArray
                        .EmpPosStartDate = TELTANORNetBase.QSSHPNET.VBDateToCOMP(EmpPosStartDate).ToCharArray
                        .EmpPosEndDate = TELTANORNetBase.QSSHPNET.VBDateToCOMP(EmpPosEndDate).ToCharArray
                        If Not EmpPosComment Is Nothing Then
                            .EmpPosComment = TELTANORNetBase.QSSHPNET.VBStrToHPStr(EmpPosComment.PadRight(30), 30).ToCharArray
                        Else
                            .EmpPosComment = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(30), 30).ToCharArray
                        End If
                        ' PercentOfPos joins Fte and FteMultiplier under VarToCOMP3 with (3, 4).
                        .PercentOfPos = TELTANORNetBase.QSSHPNET.VarToCOMP3(PercentOfPos, 3, 4).ToCharArray
                        ' HoursDay uses VarToCOMP with (2, 2), the same converter and pair as the
                        ' seven weekly entries that follow.
                        .HoursDay = TELTANORNetBase.QSSHPNET.VarToCOMP(HoursDay, 2, 2).ToCharArray
                        ' The weekly entries keep the zero-based mapping of the QDBI branch.
                        ' HoursDayWeek must again hold at least seven entries, or the record fails
                        ' through the Catch.
                        .HoursDayWeek_1 = TELTANORNetBase.QSSHPNET.VarToCOMP(HoursDayWeek(0), 2, 2).ToCharArray
                        .HoursDayWeek_2 = TELTANORNetBase.QSSHPNET.VarToCOMP(HoursDayWeek(1), 2, 2).ToCharArray
                        .HoursDayWeek_3 = TELTANORNetBase.QSSHPNET.VarToCOMP(HoursDayWeek(2), 2, 2).ToCharArray
                        .HoursDayWeek_4 = TELTANORNetBase.QSSHPNET.VarToCOMP(HoursDayWeek(3), 2, 2).ToCharArray
                        .HoursDayWeek_5 = TELTANORNetBase.QSSHPNET.VarToCOMP(HoursDayWeek(4), 2, 2).ToCharArray
                        .HoursDayWeek_6 = TELTANORNetBase.QSSHPNET.VarToCOMP(HoursDayWeek(5), 2, 2).ToCharArray
                        .HoursDayWeek_7 = TELTANORNetBase.QSSHPNET.VarToCOMP(HoursDayWeek(6), 2, 2).ToCharArray
                        ' DaysYear, MonthsYear, HoursDay, the weekly hours and PerDiemDays use
                        ' VarToCOMP. WorkCalDays, SeniorityHours, the FTE fields and the money
                        ' amounts use VarToCOMP3.
                        .DaysYear = TELTANORNetBase.QSSHPNET.VarToCOMP(DaysYear, 4, 2).ToCharArray
                        .MonthsYear = TELTANORNetBase.QSSHPNET.VarToCOMP(MonthsYear, 2, 2).ToCharArray
                        ' WorkCalDays uses VarToCOMP3, although DaysYear and MonthsYear just
                        ' before it use VarToCOMP.
                        .WorkCalDays = TELTANORNetBase.QSSHPNET.VarToCOMP3(WorkCalDays, 5, 2).ToCharArray
                        If Not SalarySched Is Nothing Then
                            .SalarySched = TELTANORNetBase.QSSHPNET.VBStrToHPStr(SalarySched.PadRight(2), 2).ToCharArray
                        Else
                            .SalarySched = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                        End If
                        If Not RangeOrClass Is Nothing Then
                            .RangeOrClass = TELTANORNetBase.QSSHPNET.VBStrToHPStr(RangeOrClass.PadRight(4), 4).ToCharArray
                        Else
                            .RangeOrClass = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                        End If
                        If Not [Step] Is Nothing Then
                            .Step = TELTANORNetBase.QSSHPNET.VBStrToHPStr([Step].PadRight(2), 2).ToCharArray
                        Else
                            .Step = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                        End If
                        ' CellAmount uses VarToCOMP3 with (9, 2), as do AdvCellAmount and every
                        ' money amount below.
                        .CellAmount = TELTANORNetBase.QSSHPNET.VarToCOMP3(CellAmount, 9, 2).ToCharArray
                        ' AdvDate uses VBDateToCOMP, like the other dates of this branch.
                        .AdvDate = TELTANORNetBase.QSSHPNET.VBDateToCOMP(AdvDate).ToCharArray
                        If Not AdvSalarySched Is Nothing Then
                            .AdvSalarySched = TELTANORNetBase.QSSHPNET.VBStrToHPStr(AdvSalarySched.PadRight(2), 2).ToCharArray
                        Else
                            .AdvSalarySched = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                        End If
                        If Not AdvRangeOrClass Is Nothing Then
                            .AdvRangeOrClass = TELTANORNetBase.QSSHPNET.VBStrToHPStr(AdvRangeOrClass.PadRight(4), 4).ToCharArray
                        Else
                            .AdvRangeOrClass = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                        End If
                        If Not AdvStep Is Nothing Then
                            .AdvStep = TELTANORNetBase.QSSHPNET.VBStrToHPStr(AdvStep.PadRight(2), 2).ToCharArray
                        Else
                            .AdvStep = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                        End If
                        .AdvCellAmount = TELTANORNetBase.QSSHPNET.VarToCOMP3(AdvCellAmount, 9, 2).ToCharArray
                        If Not Seniority Is Nothing Then
                            .Seniority = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Seniority.PadRight(2), 2).ToCharArray
                        Else
                            .Seniority = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                        End If
                        If Not SeniorityName Is Nothing Then
                            .SeniorityName = TELTANORNetBase.QSSHPNET.VBStrToHPStr(SeniorityName.PadRight(30), 30).ToCharArray
                        Else
                            .SeniorityName = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(30), 30).ToCharArray
                        End If
                        If Not SeniorityNameAbbr Is Nothing Then
                            .SeniorityNameAbbr = TELTANORNetBase.QSSHPNET.VBStrToHPStr(SeniorityNameAbbr.PadRight(8), 8).ToCharArray
                        Else
                            .SeniorityNameAbbr = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                        End If
                        ' SeniorityHours uses VarToCOMP3 with (5, 2), matching WorkCalDays in both
                        ' converter and pair.
                        .SeniorityHours = TELTANORNetBase.QSSHPNET.VarToCOMP3(SeniorityHours, 5, 2).ToCharArray
                        ' PerDiemDays uses VarToCOMP, while the PerDiemBonus amount a few lines on
                        ' uses VarToCOMP3.
                        .PerDiemDays = TELTANORNetBase.QSSHPNET.VarToCOMP(PerDiemDays, 2, 2).ToCharArray
                        ' The nine amounts from PayRateEo to OtherBonus all use VarToCOMP3 with
                        ' (9, 2). An amount added to this run would follow that call unless the
                        ' record layout says otherwise.
                        .PayRateEo = TELTANORNetBase.QSSHPNET.VarToCOMP3(PayRateEo, 9, 2).ToCharArray
                        .PayRatePpp = TELTANORNetBase.QSSHPNET.VarToCOMP3(PayRatePpp, 9, 2).ToCharArray
                        .AnnualBase = TELTANORNetBase.QSSHPNET.VarToCOMP3(AnnualBase, 9, 2).ToCharArray
                        .AddtlPay = TELTANORNetBase.QSSHPNET.VarToCOMP3(AddtlPay, 9, 2).ToCharArray
                        .DegreePay = TELTANORNetBase.QSSHPNET.VarToCOMP3(DegreePay, 9, 2).ToCharArray
                        .PercentBonus = TELTANORNetBase.QSSHPNET.VarToCOMP3(PercentBonus, 9, 2).ToCharArray
                        .PerDiemBonus = TELTANORNetBase.QSSHPNET.VarToCOMP3(PerDiemBonus, 9, 2).ToCharArray
                        .LongBonus = TELTANORNetBase.QSSHPNET.VarToCOMP3(LongBonus, 9, 2).ToCharArray
                        .OtherBonus = TELTANORNetBase.QSSHPNET.VarToCOMP3(OtherBonus, 9, 2).ToCharArray
                        ' PafDate uses VBDateToCOMP, while PafId, PafName and PafNameAbbr keep the
                        ' string widths 4, 30 and 8 of the QDBI layout.
                        .PafDate = TELTANORNetBase.QSSHPNET.VBDateToCOMP(PafDate).ToCharArray
                        If Not PafId Is Nothing Then
                            .PafId = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PafId.PadRight(4), 4).ToCharArray
                        Else
                            .PafId = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                        End If
                        If Not PafName Is Nothing Then
                            .PafName = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PafName.PadRight(30), 30).ToCharArray
                        Else
                            .PafName = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(30), 30).ToCharArray
                        End If
                        If Not PafNameAbbr Is Nothing Then
                            .PafNameAbbr = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PafNameAbbr.PadRight(8), 8).ToCharArray
                        Else
                            .PafNameAbbr = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                        End If
                        ' HireDate and TermDate switch to VBDateToCOMP here.
                        .HireDate = TELTANORNetBase.QSSHPNET.VBDateToCOMP(HireDate).ToCharArray
                        .TermDate = TELTANORNetBase.QSSHPNET.VBDateToCOMP(TermDate).ToCharArray
                        If Not TermNo Is Nothing Then
                            .TermNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(TermNo.PadRight(2), 2).ToCharArray
                        Else
                            .TermNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                        End If
                        If Not TermName Is Nothing Then
                            .TermName = TELTANORNetBase.QSSHPNET.VBStrToHPStr(TermName.PadRight(30), 30).ToCharArray
                        Else
                            .TermName = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(30), 30).ToCharArray
                        End If
                        If Not TermNameAbbr Is Nothing Then
                            .TermNameAbbr = TELTANORNetBase.QSSHPNET.VBStrToHPStr(TermNameAbbr.PadRight(8), 8).ToCharArray
                        Else
                            .TermNameAbbr = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                        End If
                        ' EffectiveDate uses VBDateToCOMP, while EffDate below keeps
                        ' VBDateToHPUnsignedNum. The two must not be merged or treated alike.
                        .EffectiveDate = TELTANORNetBase.QSSHPNET.VBDateToCOMP(EffectiveDate).ToCharArray
                        If Not UserField(0) Is Nothing Then
                            ' The five user fields keep the six-position width and the zero-based
                            ' mapping. UserField must hold at least five entries in this branch as
                            ' well.
                            .UserField_1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(UserField(0).PadRight(6), 6).ToCharArray
                        Else
                            .UserField_1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(6), 6).ToCharArray
                        End If
                        If Not UserField(1) Is Nothing Then
                            .UserField_2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(UserField(1).PadRight(6), 6).ToCharArray
                        Else
                            .UserField_2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(6), 6).ToCharArray
                        End If
                        If Not UserField(2) Is Nothing Then
                            .UserField_3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(UserField(2).PadRight(6), 6).ToCharArray
                        Else
                            .UserField_3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(6), 6).ToCharArray
                        End If
                        If Not UserField(3) Is Nothing Then
                            .UserField_4 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(UserField(3).PadRight(6), 6).ToCharArray
                        Else
                            .UserField_4 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(6), 6).ToCharArray
                        End If
                        If Not UserField(4) Is Nothing Then
                            .UserField_5 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(UserField(4).PadRight(6), 6).ToCharArray
                        Else
                            .UserField_5 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(6), 6).ToCharArray
                        End If
                        ' AdjStartDate and EffDate use VBDateToHPUnsignedNum in both layouts.
                        ' Every other date in this branch uses VBDateToCOMP, so these two must not
                        ' be changed to match their neighbours unless the record layout changes
                        ' with them.
                        .AdjStartDate = TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(AdjStartDate).ToCharArray
                        .EffDate = TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(EffDate).ToCharArray
                        ' EoFte, PayHourlyRate and PayBaseRet use VarToHPSignedNum here rather
                        ' than VarToCOMP or VarToCOMP3. They keep the same digit pairs as the QDBI
                        ' branch: (1, 4), (3, 2) and (6, 2).
                        .EoFte = TELTANORNetBase.QSSHPNET.VarToHPSignedNum(EoFte, 1, 4).ToCharArray
                        If Not MaGroup Is Nothing Then
                            ' MaGroup stays one position wide in this layout.
                            .MaGroup = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MaGroup.PadRight(1), 1).ToCharArray
                        Else
                            .MaGroup = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        End If
                        If Not W4ControlGroup Is Nothing Then
                            .W4ControlGroup = TELTANORNetBase.QSSHPNET.VBStrToHPStr(W4ControlGroup.PadRight(4), 4).ToCharArray
                        Else
                            .W4ControlGroup = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                        End If
                        ' PayHourlyRate and PayBaseRet use VarToHPSignedNum, the same converter as
                        ' EoFte above.
                        .PayHourlyRate = TELTANORNetBase.QSSHPNET.VarToHPSignedNum(PayHourlyRate, 3, 2).ToCharArray
                        .PayBaseRet = TELTANORNetBase.QSSHPNET.VarToHPSignedNum(PayBaseRet, 6, 2).ToCharArray
                        If Not Rfu Is Nothing Then
                            ' Rfu keeps its 11 positions here.
                            .Rfu = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Rfu.PadRight(11), 11).ToCharArray
                        Else
                            .Rfu = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(11), 11).ToCharArray
                        End If
                        If Not Flag(0) Is Nothing Then
                            ' The twenty flags follow the same index mapping, width 1 and
                            ' twenty-entry requirement as in the QDBI branch.
                            .Flag_1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Flag(0).PadRight(1), 1).ToCharArray
                        Else
                            .Flag_1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        End If
                        If Not Flag(1) Is Nothing Then
                            .Flag_2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Flag(1).PadRight(1), 1).ToCharArray
                        Else
                            .Flag_2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        End If
                        If Not Flag(2) Is Nothing Then
                            .Flag_3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Flag(2).PadRight(1), 1).ToCharArray
                        Else
                            .Flag_3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        End If
                        If Not Flag(3) Is Nothing Then
                            .Flag_4 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Flag(3).PadRight(1), 1).ToCharArray
                        Else
                            .Flag_4 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        End If
                        If Not Flag(4) Is Nothing Then
                            .Flag_5 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Flag(4).PadRight(1), 1).ToCharArray
                        Else
                            .Flag_5 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        End If
                        If Not Flag(5) Is Nothing Then
                            .Flag_6 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Flag(5).PadRight(1), 1).ToCharArray
                        Else
                            .Flag_6 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        End If
                        If Not Flag(6) Is Nothing Then
                            .Flag_7 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Flag(6).PadRight(1), 1).ToCharArray
                        Else
                            .Flag_7 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        End If
                        If Not Flag(7) Is Nothing Then
                            .Flag_8 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Flag(7).PadRight(1), 1).ToCharArray
                        Else
                            .Flag_8 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        End If
                        If Not Flag(8) Is Nothing Then
                            .Flag_9 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Flag(8).PadRight(1), 1).ToCharArray
                        Else
                            .Flag_9 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        End If
                        If Not Flag(9) Is Nothing Then
                            .Flag_10 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Flag(9).PadRight(1), 1).ToCharArray
                        Else
                            .Flag_10 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        End If
                        If Not Flag(10) Is Nothing Then
                            .Flag_11 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Flag(10).PadRight(1), 1).ToCharArray
                        Else
                            .Flag_11 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        End If
                        If Not Flag(11) Is Nothing Then
                            .Flag_12 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Flag(11).PadRight(1), 1).ToCharArray
                        Else
                            .Flag_12 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        End If
                        If Not Flag(12) Is Nothing Then
                            .Flag_13 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Flag(12).PadRight(1), 1).ToCharArray
                        Else
                            .Flag_13 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        End If
                        If Not Flag(13) Is Nothing Then
                            .Flag_14 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Flag(13).PadRight(1), 1).ToCharArray
                        Else
                            .Flag_14 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        End If
                        If Not Flag(14) Is Nothing Then
                            .Flag_15 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Flag(14).PadRight(1), 1).ToCharArray
                        Else
                            .Flag_15 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        End If
                        If Not Flag(15) Is Nothing Then
                            .Flag_16 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Flag(15).PadRight(1), 1).ToCharArray
                        Else
                            .Flag_16 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        End If
                        If Not Flag(16) Is Nothing Then
                            .Flag_17 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Flag(16).PadRight(1), 1).ToCharArray
                        Else
                            .Flag_17 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        End If
                        If Not Flag(17) Is Nothing Then
                            .Flag_18 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Flag(17).PadRight(1), 1).ToCharArray
                        Else
                            .Flag_18 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        End If
                        If Not Flag(18) Is Nothing Then
                            .Flag_19 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Flag(18).PadRight(1), 1).ToCharArray
                        Else
                            .Flag_19 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        End If
                        If Not Flag(19) Is Nothing Then
                            .Flag_20 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Flag(19).PadRight(1), 1).ToCharArray
                        Else
                            .Flag_20 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        End If
                        If Not RecordId1 Is Nothing Then
                            ' RecordId1 and RecordId2 are one position each, as in the QDBI
                            ' branch.
                            .RecordId1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(RecordId1.PadRight(1), 1).ToCharArray
                        Else
                            .RecordId1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        End If
                        If Not RecordId2 Is Nothing Then
                            .RecordId2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(RecordId2.PadRight(1), 1).ToCharArray
                        Else
                            .RecordId2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        End If
                        If Not AuditAddId Is Nothing Then
                            ' Audit ids take four positions here, half the eight of the QDBI
                            ' layout. An id longer than four characters reaches VBStrToHPStr at
                            ' full length after PadRight(4).
                            .AuditAddId = TELTANORNetBase.QSSHPNET.VBStrToHPStr(AuditAddId.PadRight(4), 4).ToCharArray
                        Else
                            .AuditAddId = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                        End If
                        ' AuditAddDate uses VBDateToCOMP, and AuditAddTime uses VarToCOMP with (8,
                        ' 0).
                        .AuditAddDate = TELTANORNetBase.QSSHPNET.VBDateToCOMP(AuditAddDate).ToCharArray
                        .AuditAddTime = TELTANORNetBase.QSSHPNET.VarToCOMP(AuditAddTime, 8, 0).ToCharArray
                        If Not AuditChangeId Is Nothing Then
                            ' AuditChangeId matches AuditAddId at four positions. A longer id is
                            ' passed at full length with width 4.
                            .AuditChangeId = TELTANORNetBase.QSSHPNET.VBStrToHPStr(AuditChangeId.PadRight(4), 4).ToCharArray
                        Else
                            .AuditChangeId = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                        End If
                        ' AuditChangeDate and AuditChangeTime mirror the add pair, with
                        ' VBDateToCOMP and VarToCOMP (8, 0).
                        .AuditChangeDate = TELTANORNetBase.QSSHPNET.VBDateToCOMP(AuditChangeDate).ToCharArray
                        .AuditChangeTime = TELTANORNetBase.QSSHPNET.VarToCOMP(AuditChangeTime, 8, 0).ToCharArray
                    End With

                    ' The record text comes from sHPInt.AsString, so field order and total length
                    ' are fixed by that structure.
                    AsString = sHPInt.AsString()

                Catch ex As Exception

                    ' This is the same handler as the QDBI branch. The dialog comes first, then an
                    ' ApplicationException that carries the message and stack trace only as text.
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>PHST_D_JOB_HIST.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    ' The message text carries the inner message and stack trace between the
                    ' markers "message>" and "<stacktrace>", the same as in the QDBI branch. A
                    ' caller cannot tell from the exception which layout was being built.
                    Throw New System.ApplicationException("Error in public AsString.  Class>PERPAY and structure>PHST_D_JOB_HIST.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

                End Try

            End If

        End Function

    End Structure

End Class
