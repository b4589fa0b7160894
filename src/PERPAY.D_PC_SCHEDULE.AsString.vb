Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY

    Partial Public Structure D_PC_SCHEDULE
        Implements TELTANORNetBase.IMasterfileRetriever
        ''' <summary>
        ''' Builds the fixed-width text of one pay-schedule record in the layout named by
        ''' DataFormatString. Each text field is padded with spaces to its width, and each number or
        ''' date goes through the converter for that layout before the buffer renders the whole
        ''' record. On any failure it shows a message box and throws an ApplicationException; it
        ''' never returns a partial string.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            ' The result holds Nothing until one branch calls its buffer's AsString. The Select
            ' ends in Case Else, so every call goes through exactly one of the two Try blocks. No
            ' path reaches the Return without that call having run, unless an exception was thrown
            ' first. The buffer's own AsString also runs inside the Try, so if it throws, that
            ' failure is reported through the same message box and ApplicationException as a
            ' failed field conversion.
            Dim sReturnValue As String
            ' Matching ignores letter case and surrounding spaces, so " qdbi " picks the QDBI
            ' layout. Only that one word does. Every other value, including an empty string or a
            ' misspelled format name, quietly gets the Case Else layout rather than an error. A
            ' new format needs its own Case above Case Else, or its records will be built in the
            ' Case Else layout.
            Select Case Trim(UCase(DataFormatString))
                ' Only the trimmed, upper-cased word QDBI reaches this branch. Its field set
                ' differs from the Case Else layout: DiNoX, YrNoX and Rfu38 are absent, and DiNo,
                ' YrNo and AuditId are wider.
                Case "QDBI"
                    ' The Try covers only filling this buffer and its AsString call. Every failure
                    ' in that span, including an index past the end of any array read below, ends
                    ' in the same message box and ApplicationException.
                    Try
                        ' Only sQDBIInt is filled when QDBI is selected; sHPInt is left as it was.
                        With sQDBIInt
                            ' Every text field follows the same rule. A set value is padded on the
                            ' right with spaces to the field width, and Nothing is replaced by
                            ' Space of that width, so the converter never receives Nothing. An
                            ' empty string and Nothing both reach the converter as the same run of
                            ' spaces.
                            If DiNo IsNot Nothing Then
                                ' DiNo takes 3 characters here but only 2 in the Case Else layout.
                                ' Only this layout passes it through InflateString, with "0" and
                                ' False as given. Example: "7" becomes "7  " before InflateString
                                ' sees it, while the other layout makes it "7 ". A Nothing value
                                ' reaches InflateString as 3 spaces, not as Nothing.
                                .DiNo = InflateString(DiNo.PadRight(3), 3, "0", False)
                            Else
                                ' This call differs from the set-path call only in its first
                                ' argument. The width 3, the fill "0" and the False flag are
                                ' written out twice, so a change to any of them has to be made on
                                ' both lines. Otherwise a blank DiNo and a set one would reach
                                ' InflateString with different settings, and the two cases would
                                ' no longer be built alike.
                                .DiNo = InflateString(Space(3), 3, "0", False)
                            End If
                            ' PadRight only adds spaces on the right, so leading spaces survive: "
                            ' 24" becomes " 24 ", not "24  ". A value longer than four characters,
                            ' such as "ABCDEF", is not cut here. It reaches VBStrToQDBIYear at its
                            ' full length, so any trimming or rejection of it is up to that
                            ' converter.
                            If YrNo IsNot Nothing Then
                                ' The year is padded to 4 characters and goes through
                                ' VBStrToQDBIYear rather than the plain text converter. The Case
                                ' Else layout stores YrNo as 2 plain characters. The set path and
                                ' the Nothing path pass the same "XXXX" argument, so a Nothing
                                ' year differs from a real one only in arriving as 4 spaces.
                                .YrNo = VBStrToQDBIYear(YrNo.PadRight(4), "XXXX")
                            Else
                                ' Calling PadRight on a Nothing YrNo would raise an error and end
                                ' the call in the Catch. That is why the unset case has its own
                                ' line, which builds the four spaces with Space instead and lets
                                ' the record be produced.
                                .YrNo = VBStrToQDBIYear(Space(4), "XXXX")
                            End If
                            If No IsNot Nothing Then
                                .No = VBStrToHPStr(No.PadRight(3), 2)
                            Else
                                .No = VBStrToHPStr(Space(3), 2)
                            End If
                            ' ModelNo has the same width and the same call in both layouts; it is
                            ' the only one of DiNo, YrNo, No and ModelNo that does. Text is
                            ' left-aligned, not zero-filled: "5" becomes "5 ", because in this
                            ' layout only DiNo is passed through InflateString with a "0".
                            If ModelNo IsNot Nothing Then
                                .ModelNo = VBStrToHPStr(ModelNo.PadRight(2), 2)
                            Else
                                .ModelNo = VBStrToHPStr(Space(2), 2)
                            End If
                            ' Dates have no Nothing check in either branch. AuditDate goes to
                            ' VBDateToHPUnsignedNum as it stands, so any handling of an unset date
                            ' comes from the converter.
                            .AuditDate = VBDateToHPUnsignedNum(AuditDate)
                            ' AuditTime uses the unsigned HP converter with 8, 0. The Case Else
                            ' branch keeps the 8, 0 pair but sends it through VarToCOMP.
                            .AuditTime = VarToHPUnsignedNum(AuditTime, 8, 0)
                            If AuditId IsNot Nothing Then
                                ' AuditId gets 8 characters in this layout and 4 in the Case Else
                                ' one. The same source value is therefore sized differently
                                ' depending on the format chosen.
                                .AuditId = VBStrToHPStr(AuditId.PadRight(8), 8)
                            Else
                                .AuditId = VBStrToHPStr(Space(8), 8)
                            End If
                            ' BuNo, like ModelNo, is 2 characters with the same call in both
                            ' layouts, so its text does not depend on DataFormatString. Example:
                            ' "X" becomes "X ", and a Nothing BuNo becomes two spaces without
                            ' PadRight ever being called on it.
                            If BuNo IsNot Nothing Then
                                .BuNo = VBStrToHPStr(BuNo.PadRight(2), 2)
                            Else
                                .BuNo = VBStrToHPStr(Space(2), 2)
                            End If
                            If Name IsNot Nothing Then
                                ' Name is 30 characters in both layouts. Example: "ABC" gets 27
                                ' spaces added to make 30, and Nothing becomes Space(30).
                                .Name = VBStrToHPStr(Name.PadRight(30), 30)
                            Else
                                .Name = VBStrToHPStr(Space(30), 30)
                            End If
                            ' The money fields use the signed QDBI converter with the size pair 5,
                            ' 2. The Case Else branch gives the same four fields the same pair
                            ' through VarToCOMP3. A change to one pair has to be made in the other
                            ' branch too, or the two layouts stop sizing the value alike.
                            .MasterPay = VarToQDBISignedNum(MasterPay, 5, 2)
                            ' The four money calls run one after another with no guard between
                            ' them. Suppose DoctorPay cannot be converted: MasterPay has already
                            ' been written into sQDBIInt, while DoctorPay, MiscBonus and ShiftDiff
                            ' keep whatever the buffer held before this call. The exception text
                            ' then comes from that one failing conversion.
                            .DoctorPay = VarToQDBISignedNum(DoctorPay, 5, 2)
                            .MiscBonus = VarToQDBISignedNum(MiscBonus, 5, 2)
                            ' MiscBonus and ShiftDiff share MasterPay's converter and pair, so the
                            ' four calls differ only in their source and target. Adding a fifth
                            ' money field means a new buffer member and a new line in each branch,
                            ' with the VarToCOMP3 form in the Case Else one.
                            .ShiftDiff = VarToQDBISignedNum(ShiftDiff, 5, 2)
                            ' CalcDefinition is unsigned with the pair 4, 0. The Case Else layout
                            ' matches it through VarToCOMP with 4, 0.
                            .CalcDefinition = VarToHPUnsignedNum(CalcDefinition, 4, 0)
                            If FteFactor IsNot Nothing Then
                                ' For one-character fields, PadRight(1) turns an empty value into
                                ' a single space and leaves anything longer untouched. A
                                ' two-letter code is therefore passed on at full length with a
                                ' width of 1. The same holds for every 1-character flag below.
                                .FteFactor = VBStrToHPStr(FteFactor.PadRight(1), 1)
                            Else
                                .FteFactor = VBStrToHPStr(Space(1), 1)
                            End If
                            ' CalcIncrease, like FteFactor above it, is one character with the
                            ' same call in both layouts. "Y" is passed as "Y", since PadRight(1)
                            ' adds nothing to a value that is already one character long.
                            If CalcIncrease IsNot Nothing Then
                                .CalcIncrease = VBStrToHPStr(CalcIncrease.PadRight(1), 1)
                            Else
                                .CalcIncrease = VBStrToHPStr(Space(1), 1)
                            End If
                            ' MaxStep and BegStep are both 2 characters in both layouts, and their
                            ' text is left-aligned. "3" becomes "3 " while "03" stays "03", so the
                            ' two spellings give different field text; nothing here brings them to
                            ' one form.
                            If MaxStep IsNot Nothing Then
                                .MaxStep = VBStrToHPStr(MaxStep.PadRight(2), 2)
                            Else
                                .MaxStep = VBStrToHPStr(Space(2), 2)
                            End If
                            ' BegStep has its own If block in each branch. Widening it means
                            ' changing the PadRight, the Space and both width arguments here, plus
                            ' the four matching places in the Case Else branch. Otherwise the two
                            ' layouts will size it differently.
                            If BegStep IsNot Nothing Then
                                .BegStep = VBStrToHPStr(BegStep.PadRight(2), 2)
                            Else
                                .BegStep = VBStrToHPStr(Space(2), 2)
                            End If
                            ' Both percentages use the pair 3, 4 in both branches. These are the
                            ' only numeric fields where the second argument is larger than the
                            ' first, so they should not be brought into line with the 5, 2 or 9, 2
                            ' fields.
                            .StepIncPercent = VarToQDBISignedNum(StepIncPercent, 3, 4)
                            ' RangeIncPercent repeats StepIncPercent's converter and its 3, 4 pair
                            ' exactly, so within either layout the two percentages are always
                            ' sized the same way.
                            .RangeIncPercent = VarToQDBISignedNum(RangeIncPercent, 3, 4)
                            ' LongBonus is read at indexes 0 through 19, so it must hold at least
                            ' 20 elements. Each member name suffix is the index plus one. If the
                            ' array holds fewer, the read fails inside the Try and ends in the
                            ' Catch below. Unlike the text fields, elements go to the converter
                            ' with no Nothing check, so an empty element is handled by
                            ' VarToQDBISignedNum alone.
                            .LongBonus_1 = VarToQDBISignedNum(LongBonus(0), 9, 2)
                            ' The buffer has 20 separately named LongBonus members, so each entry
                            ' needs its own line. A 21st entry would need three things: a new
                            ' buffer member, a new line here reading index 20, and a matching
                            ' VarToCOMP3 line in the Case Else branch.
                            .LongBonus_2 = VarToQDBISignedNum(LongBonus(1), 9, 2)
                            .LongBonus_3 = VarToQDBISignedNum(LongBonus(2), 9, 2)
                            .LongBonus_4 = VarToQDBISignedNum(LongBonus(3), 9, 2)
                            .LongBonus_5 = VarToQDBISignedNum(LongBonus(4), 9, 2)
                            .LongBonus_6 = VarToQDBISignedNum(LongBonus(5), 9, 2)
                            .LongBonus_7 = VarToQDBISignedNum(LongBonus(6), 9, 2)
                            .LongBonus_8 = VarToQDBISignedNum(LongBonus(7), 9, 2)
                            .LongBonus_9 = VarToQDBISignedNum(LongBonus(8), 9, 2)
                            .LongBonus_10 = VarToQDBISignedNum(LongBonus(9), 9, 2)
                            ' Worked failure: with a 10-element LongBonus, indexes 0 through 9
                            ' succeed. DiNo through LongBonus_10, 30 members in all, are written
                            ' before this read at index 10 raises an index error, which the Catch
                            ' turns into the ApplicationException. Only the element count decides
                            ' this, not the values: a 20-element array full of Nothing passes
                            ' every read and leaves each value to the converter.
                            .LongBonus_11 = VarToQDBISignedNum(LongBonus(10), 9, 2)
                            .LongBonus_12 = VarToQDBISignedNum(LongBonus(11), 9, 2)
                            .LongBonus_13 = VarToQDBISignedNum(LongBonus(12), 9, 2)
                            .LongBonus_14 = VarToQDBISignedNum(LongBonus(13), 9, 2)
                            .LongBonus_15 = VarToQDBISignedNum(LongBonus(14), 9, 2)
                            .LongBonus_16 = VarToQDBISignedNum(LongBonus(15), 9, 2)
                            .LongBonus_17 = VarToQDBISignedNum(LongBonus(16), 9, 2)
                            .LongBonus_18 = VarToQDBISignedNum(LongBonus(17), 9, 2)
                            .LongBonus_19 = VarToQDBISignedNum(LongBonus(18), 9, 2)
                            ' Index 19 is the last LongBonus element read. An array longer than 20
                            ' is accepted without error, and its elements from index 20 on are
                            ' ignored, so extra entries neither fail the call nor reach the
                            ' record.
                            .LongBonus_20 = VarToQDBISignedNum(LongBonus(19), 9, 2)
                            ' LongInc, like RoundRule, uses VarToHPUnsignedNum in both layouts
                            ' rather than a QDBI-specific converter. It is read at indexes 0
                            ' through 19, so it needs at least 20 elements, the same count as
                            ' LongBonus.
                            .LongInc_1 = VarToHPUnsignedNum(LongInc(0), 2, 0)
                            ' LongInc_2 takes element 1. As with LongBonus, the elements go to the
                            ' converter without a Nothing check, so VarToHPUnsignedNum, with the
                            ' 2, 0 pair, decides what an unset element turns into here.
                            .LongInc_2 = VarToHPUnsignedNum(LongInc(1), 2, 0)
                            .LongInc_3 = VarToHPUnsignedNum(LongInc(2), 2, 0)
                            .LongInc_4 = VarToHPUnsignedNum(LongInc(3), 2, 0)
                            .LongInc_5 = VarToHPUnsignedNum(LongInc(4), 2, 0)
                            .LongInc_6 = VarToHPUnsignedNum(LongInc(5), 2, 0)
                            .LongInc_7 = VarToHPUnsignedNum(LongInc(6), 2, 0)
                            .LongInc_8 = VarToHPUnsignedNum(LongInc(7), 2, 0)
                            .LongInc_9 = VarToHPUnsignedNum(LongInc(8), 2, 0)
                            .LongInc_10 = VarToHPUnsignedNum(LongInc(9), 2, 0)
                            ' Worked failure: suppose LongBonus holds 20 elements but LongInc only
                            ' 10. This read at index 10 fails after 50 members, DiNo through
                            ' LongInc_10, have been set. LongInc_11 onward, and every member after
                            ' them, keep the buffer's previous values.
                            .LongInc_11 = VarToHPUnsignedNum(LongInc(10), 2, 0)
                            .LongInc_12 = VarToHPUnsignedNum(LongInc(11), 2, 0)
                            .LongInc_13 = VarToHPUnsignedNum(LongInc(12), 2, 0)
                            .LongInc_14 = VarToHPUnsignedNum(LongInc(13), 2, 0)
                            .LongInc_15 = VarToHPUnsignedNum(LongInc(14), 2, 0)
                            .LongInc_16 = VarToHPUnsignedNum(LongInc(15), 2, 0)
                            .LongInc_17 = VarToHPUnsignedNum(LongInc(16), 2, 0)
                            .LongInc_18 = VarToHPUnsignedNum(LongInc(17), 2, 0)
                            .LongInc_19 = VarToHPUnsignedNum(LongInc(18), 2, 0)
                            ' LongInc(19) is the last element read in this group. As with
                            ' LongBonus, elements past index 19 are ignored rather than rejected.
                            .LongInc_20 = VarToHPUnsignedNum(LongInc(19), 2, 0)
                            ' PctFlag opens a run of seven one-character flags, PctFlag through
                            ' MdType. Each uses the same call with width 1 in both layouts, so
                            ' these seven fields are built by identical calls whichever
                            ' DataFormatString is given.
                            If PctFlag IsNot Nothing Then
                                .PctFlag = VBStrToHPStr(PctFlag.PadRight(1), 1)
                            Else
                                .PctFlag = VBStrToHPStr(Space(1), 1)
                            End If
                            If RangeType IsNot Nothing Then
                                .RangeType = VBStrToHPStr(RangeType.PadRight(1), 1)
                            Else
                                .RangeType = VBStrToHPStr(Space(1), 1)
                            End If
                            If Kind IsNot Nothing Then
                                .Kind = VBStrToHPStr(Kind.PadRight(1), 1)
                            Else
                                .Kind = VBStrToHPStr(Space(1), 1)
                            End If
                            ' AdvanceType and AdvanceVector are separate one-character fields,
                            ' each with its own Nothing test. Setting one to "A" and leaving the
                            ' other unset gives "A" and a single space.
                            If AdvanceType IsNot Nothing Then
                                .AdvanceType = VBStrToHPStr(AdvanceType.PadRight(1), 1)
                            Else
                                .AdvanceType = VBStrToHPStr(Space(1), 1)
                            End If
                            If AdvanceVector IsNot Nothing Then
                                .AdvanceVector = VBStrToHPStr(AdvanceVector.PadRight(1), 1)
                            Else
                                .AdvanceVector = VBStrToHPStr(Space(1), 1)
                            End If
                            If RangeIncType IsNot Nothing Then
                                .RangeIncType = VBStrToHPStr(RangeIncType.PadRight(1), 1)
                            Else
                                .RangeIncType = VBStrToHPStr(Space(1), 1)
                            End If
                            ' MdType ends the run of seven flags. RoundRule after it is numeric
                            ' and, unlike the text fields around it, is passed without a Nothing
                            ' check, so VarToHPUnsignedNum alone handles an unset RoundRule.
                            If MdType IsNot Nothing Then
                                .MdType = VBStrToHPStr(MdType.PadRight(1), 1)
                            Else
                                .MdType = VBStrToHPStr(Space(1), 1)
                            End If
                            ' RoundRule uses the pair 1, 0 with the same converter in both
                            ' layouts.
                            .RoundRule = VarToHPUnsignedNum(RoundRule, 1, 0)
                            ' PayClass is 2 characters in both layouts. Example: "A" becomes "A "
                            ' and "AB" is passed unchanged.
                            If PayClass IsNot Nothing Then
                                .PayClass = VBStrToHPStr(PayClass.PadRight(2), 2)
                            Else
                                .PayClass = VBStrToHPStr(Space(2), 2)
                            End If
                            ' StepIncType and CalcPriority below are one-character fields with the
                            ' same call in both layouts, and each is tested for Nothing on its
                            ' own.
                            If StepIncType IsNot Nothing Then
                                .StepIncType = VBStrToHPStr(StepIncType.PadRight(1), 1)
                            Else
                                .StepIncType = VBStrToHPStr(Space(1), 1)
                            End If
                            If CalcPriority IsNot Nothing Then
                                .CalcPriority = VBStrToHPStr(CalcPriority.PadRight(1), 1)
                            Else
                                .CalcPriority = VBStrToHPStr(Space(1), 1)
                            End If
                            ' DefaultCalendar is unsigned with 4, 0 here and goes through
                            ' VarToCOMP with 4, 0 in the Case Else layout.
                            .DefaultCalendar = VarToHPUnsignedNum(DefaultCalendar, 4, 0)
                            ' FaCutoffDate follows AuditDate: no Nothing check,
                            ' VBDateToHPUnsignedNum here and VBDateToCOMP in the other layout.
                            .FaCutoffDate = VBDateToHPUnsignedNum(FaCutoffDate)
                            ' PaySchedule is 6 characters in both layouts, the same width as
                            ' DegreeBonusCode and LongBonusCode further down. Example: "ABC"
                            ' becomes "ABC   ", three letters plus three spaces.
                            If PaySchedule IsNot Nothing Then
                                .PaySchedule = VBStrToHPStr(PaySchedule.PadRight(6), 6)
                            Else
                                .PaySchedule = VBStrToHPStr(Space(6), 6)
                            End If
                            ' PayType and PayTypeBonusNlu are both 4 characters in both layouts.
                            ' Example: "AB" becomes "AB  ". A Nothing PayType does not affect
                            ' PayTypeBonusNlu, which is tested separately just below.
                            If PayType IsNot Nothing Then
                                .PayType = VBStrToHPStr(PayType.PadRight(4), 4)
                            Else
                                .PayType = VBStrToHPStr(Space(4), 4)
                            End If
                            ' PayTypeBonusNlu keeps PayType's 4-character width in both layouts;
                            ' nothing here copies a value from one of these fields to the other.
                            If PayTypeBonusNlu IsNot Nothing Then
                                .PayTypeBonusNlu = VBStrToHPStr(PayTypeBonusNlu.PadRight(4), 4)
                            Else
                                .PayTypeBonusNlu = VBStrToHPStr(Space(4), 4)
                            End If
                            ' PayRate, RetBaseRate and PayCalcRule are three separate 2-character
                            ' fields with the same call. Each has its own Nothing test, so any mix
                            ' of set and unset values is accepted. For example, PayRate "A" with
                            ' RetBaseRate Nothing gives "A " and two spaces.
                            If PayRate IsNot Nothing Then
                                .PayRate = VBStrToHPStr(PayRate.PadRight(2), 2)
                            Else
                                .PayRate = VBStrToHPStr(Space(2), 2)
                            End If
                            If RetBaseRate IsNot Nothing Then
                                .RetBaseRate = VBStrToHPStr(RetBaseRate.PadRight(2), 2)
                            Else
                                .RetBaseRate = VBStrToHPStr(Space(2), 2)
                            End If
                            If PayCalcRule IsNot Nothing Then
                                .PayCalcRule = VBStrToHPStr(PayCalcRule.PadRight(2), 2)
                            Else
                                .PayCalcRule = VBStrToHPStr(Space(2), 2)
                            End If
                            ' PaySplitFlagNlu is read at 0 through 5, so it needs at least 6
                            ' elements. Each element is checked for Nothing, but the array itself
                            ' is indexed without a check. A failure on this read lands in the
                            ' Catch.
                            If PaySplitFlagNlu(0) IsNot Nothing Then
                                ' Worked example: for elements "Y", Nothing, "", "N", Nothing and
                                ' "Y", the six members receive "Y", a space, a space, "N", a space
                                ' and "Y" before conversion. The Nothing test applies to the
                                ' element here, not to the array.
                                .PaySplitFlagNlu_1 = VBStrToHPStr(PaySplitFlagNlu(0).PadRight(1), 1)
                            Else
                                .PaySplitFlagNlu_1 = VBStrToHPStr(Space(1), 1)
                            End If
                            If PaySplitFlagNlu(1) IsNot Nothing Then
                                .PaySplitFlagNlu_2 = VBStrToHPStr(PaySplitFlagNlu(1).PadRight(1), 1)
                            Else
                                .PaySplitFlagNlu_2 = VBStrToHPStr(Space(1), 1)
                            End If
                            If PaySplitFlagNlu(2) IsNot Nothing Then
                                .PaySplitFlagNlu_3 = VBStrToHPStr(PaySplitFlagNlu(2).PadRight(1), 1)
                            Else
                                .PaySplitFlagNlu_3 = VBStrToHPStr(Space(1), 1)
                            End If
                            If PaySplitFlagNlu(3) IsNot Nothing Then
                                .PaySplitFlagNlu_4 = VBStrToHPStr(PaySplitFlagNlu(3).PadRight(1), 1)
                            Else
                                .PaySplitFlagNlu_4 = VBStrToHPStr(Space(1), 1)
                            End If
                            ' Worked failure: a 4-element PaySplitFlagNlu sets PaySplitFlagNlu_1
                            ' through _4, then this test on index 4 fails after 83 members have
                            ' been written in this layout.
                            If PaySplitFlagNlu(4) IsNot Nothing Then
                                .PaySplitFlagNlu_5 = VBStrToHPStr(PaySplitFlagNlu(4).PadRight(1), 1)
                            Else
                                .PaySplitFlagNlu_5 = VBStrToHPStr(Space(1), 1)
                            End If
                            If PaySplitFlagNlu(5) IsNot Nothing Then
                                ' Element 5 is the last one read. A PaySplitFlagNlu longer than 6
                                ' elements is accepted, and the rest of it is ignored.
                                .PaySplitFlagNlu_6 = VBStrToHPStr(PaySplitFlagNlu(5).PadRight(1), 1)
                            Else
                                .PaySplitFlagNlu_6 = VBStrToHPStr(Space(1), 1)
                            End If
                            ' IncStepValue is 2 characters in both layouts and is left-aligned
                            ' like MaxStep and BegStep, so "4" becomes "4 ".
                            If IncStepValue IsNot Nothing Then
                                .IncStepValue = VBStrToHPStr(IncStepValue.PadRight(2), 2)
                            Else
                                .IncStepValue = VBStrToHPStr(Space(2), 2)
                            End If
                            ' Cm4Base uses the signed converter with 9, 2, the same pair as the
                            ' LongBonus entries. The other layout uses VarToCOMP3 with 9, 2.
                            .Cm4Base = VarToQDBISignedNum(Cm4Base, 9, 2)
                            ' LongRule and BonRoundRule are one-character fields with the same
                            ' call in both layouts, and each is tested for Nothing on its own.
                            If LongRule IsNot Nothing Then
                                .LongRule = VBStrToHPStr(LongRule.PadRight(1), 1)
                            Else
                                .LongRule = VBStrToHPStr(Space(1), 1)
                            End If
                            If BonRoundRule IsNot Nothing Then
                                .BonRoundRule = VBStrToHPStr(BonRoundRule.PadRight(1), 1)
                            Else
                                .BonRoundRule = VBStrToHPStr(Space(1), 1)
                            End If
                            ' BenMaskX is read at 0 through 31, so it needs at least 32 elements,
                            ' and member BenMaskX_n holds element n - 1. Each element becomes
                            ' exactly one padded character, and a Nothing element becomes a single
                            ' space.
                            If BenMaskX(0) IsNot Nothing Then
                                ' Worked example: with BenMaskX(0) = "1" and BenMaskX(1) =
                                ' Nothing, BenMaskX_1 gets "1" and BenMaskX_2 gets a single space.
                                ' Each of the 32 elements is tested and converted on its own, so
                                ' one Nothing element does not blank any other.
                                .BenMaskX_1 = VBStrToHPStr(BenMaskX(0).PadRight(1), 1)
                            Else
                                .BenMaskX_1 = VBStrToHPStr(Space(1), 1)
                            End If
                            If BenMaskX(1) IsNot Nothing Then
                                .BenMaskX_2 = VBStrToHPStr(BenMaskX(1).PadRight(1), 1)
                            Else
                                .BenMaskX_2 = VBStrToHPStr(Space(1), 1)
                            End If
                            If BenMaskX(2) IsNot Nothing Then
                                .BenMaskX_3 = VBStrToHPStr(BenMaskX(2).PadRight(1), 1)
                            Else
                                .BenMaskX_3 = VBStrToHPStr(Space(1), 1)
                            End If
                            If BenMaskX(3) IsNot Nothing Then
                                .BenMaskX_4 = VBStrToHPStr(BenMaskX(3).PadRight(1), 1)
                            Else
                                .BenMaskX_4 = VBStrToHPStr(Space(1), 1)
                            End If
                            If BenMaskX(4) IsNot Nothing Then
                                .BenMaskX_5 = VBStrToHPStr(BenMaskX(4).PadRight(1), 1)
                            Else
                                .BenMaskX_5 = VBStrToHPStr(Space(1), 1)
                            End If
                            If BenMaskX(5) IsNot Nothing Then
                                .BenMaskX_6 = VBStrToHPStr(BenMaskX(5).PadRight(1), 1)
                            Else
                                .BenMaskX_6 = VBStrToHPStr(Space(1), 1)
                            End If
                            If BenMaskX(6) IsNot Nothing Then
                                .BenMaskX_7 = VBStrToHPStr(BenMaskX(6).PadRight(1), 1)
                            Else
                                .BenMaskX_7 = VBStrToHPStr(Space(1), 1)
                            End If
                            If BenMaskX(7) IsNot Nothing Then
                                .BenMaskX_8 = VBStrToHPStr(BenMaskX(7).PadRight(1), 1)
                            Else
                                .BenMaskX_8 = VBStrToHPStr(Space(1), 1)
                            End If
                            If BenMaskX(8) IsNot Nothing Then
                                .BenMaskX_9 = VBStrToHPStr(BenMaskX(8).PadRight(1), 1)
                            Else
                                .BenMaskX_9 = VBStrToHPStr(Space(1), 1)
                            End If
                            If BenMaskX(9) IsNot Nothing Then
                                .BenMaskX_10 = VBStrToHPStr(BenMaskX(9).PadRight(1), 1)
                            Else
                                .BenMaskX_10 = VBStrToHPStr(Space(1), 1)
                            End If
                            If BenMaskX(10) IsNot Nothing Then
                                .BenMaskX_11 = VBStrToHPStr(BenMaskX(10).PadRight(1), 1)
                            Else
                                .BenMaskX_11 = VBStrToHPStr(Space(1), 1)
                            End If
                            If BenMaskX(11) IsNot Nothing Then
                                .BenMaskX_12 = VBStrToHPStr(BenMaskX(11).PadRight(1), 1)
                            Else
                                .BenMaskX_12 = VBStrToHPStr(Space(1), 1)
                            End If
                            If BenMaskX(12) IsNot Nothing Then
                                .BenMaskX_13 = VBStrToHPStr(BenMaskX(12).PadRight(1), 1)
                            Else
                                .BenMaskX_13 = VBStrToHPStr(Space(1), 1)
                            End If
                            If BenMaskX(13) IsNot Nothing Then
                                .BenMaskX_14 = VBStrToHPStr(BenMaskX(13).PadRight(1), 1)
                            Else
                                .BenMaskX_14 = VBStrToHPStr(Space(1), 1)
                            End If
                            If BenMaskX(14) IsNot Nothing Then
                                .BenMaskX_15 = VBStrToHPStr(BenMaskX(14).PadRight(1), 1)
                            Else
                                .BenMaskX_15 = VBStrToHPStr(Space(1), 1)
                            End If
                            If BenMaskX(15) IsNot Nothing Then
                                .BenMaskX_16 = VBStrToHPStr(BenMaskX(15).PadRight(1), 1)
                            Else
                                .BenMaskX_16 = VBStrToHPStr(Space(1), 1)
                            End If
                            ' Worked failure: a 16-element BenMaskX fills BenMaskX_1 through
                            ' BenMaskX_16, then this test on index 16 fails after 105 members have
                            ' been written in this layout.
                            If BenMaskX(16) IsNot Nothing Then
                                .BenMaskX_17 = VBStrToHPStr(BenMaskX(16).PadRight(1), 1)
                            Else
                                .BenMaskX_17 = VBStrToHPStr(Space(1), 1)
                            End If
                            If BenMaskX(17) IsNot Nothing Then
                                .BenMaskX_18 = VBStrToHPStr(BenMaskX(17).PadRight(1), 1)
                            Else
                                .BenMaskX_18 = VBStrToHPStr(Space(1), 1)
                            End If
                            If BenMaskX(18) IsNot Nothing Then
                                .BenMaskX_19 = VBStrToHPStr(BenMaskX(18).PadRight(1), 1)
                            Else
                                .BenMaskX_19 = VBStrToHPStr(Space(1), 1)
                            End If
                            If BenMaskX(19) IsNot Nothing Then
                                .BenMaskX_20 = VBStrToHPStr(BenMaskX(19).PadRight(1), 1)
                            Else
                                .BenMaskX_20 = VBStrToHPStr(Space(1), 1)
                            End If
                            If BenMaskX(20) IsNot Nothing Then
                                .BenMaskX_21 = VBStrToHPStr(BenMaskX(20).PadRight(1), 1)
                            Else
                                .BenMaskX_21 = VBStrToHPStr(Space(1), 1)
                            End If
                            If BenMaskX(21) IsNot Nothing Then
                                .BenMaskX_22 = VBStrToHPStr(BenMaskX(21).PadRight(1), 1)
                            Else
                                .BenMaskX_22 = VBStrToHPStr(Space(1), 1)
                            End If
                            If BenMaskX(22) IsNot Nothing Then
                                .BenMaskX_23 = VBStrToHPStr(BenMaskX(22).PadRight(1), 1)
                            Else
                                .BenMaskX_23 = VBStrToHPStr(Space(1), 1)
                            End If
                            If BenMaskX(23) IsNot Nothing Then
                                .BenMaskX_24 = VBStrToHPStr(BenMaskX(23).PadRight(1), 1)
                            Else
                                .BenMaskX_24 = VBStrToHPStr(Space(1), 1)
                            End If
                            If BenMaskX(24) IsNot Nothing Then
                                .BenMaskX_25 = VBStrToHPStr(BenMaskX(24).PadRight(1), 1)
                            Else
                                .BenMaskX_25 = VBStrToHPStr(Space(1), 1)
                            End If
                            If BenMaskX(25) IsNot Nothing Then
                                .BenMaskX_26 = VBStrToHPStr(BenMaskX(25).PadRight(1), 1)
                            Else
                                .BenMaskX_26 = VBStrToHPStr(Space(1), 1)
                            End If
                            If BenMaskX(26) IsNot Nothing Then
                                .BenMaskX_27 = VBStrToHPStr(BenMaskX(26).PadRight(1), 1)
                            Else
                                .BenMaskX_27 = VBStrToHPStr(Space(1), 1)
                            End If
                            If BenMaskX(27) IsNot Nothing Then
                                .BenMaskX_28 = VBStrToHPStr(BenMaskX(27).PadRight(1), 1)
                            Else
                                .BenMaskX_28 = VBStrToHPStr(Space(1), 1)
                            End If
                            If BenMaskX(28) IsNot Nothing Then
                                .BenMaskX_29 = VBStrToHPStr(BenMaskX(28).PadRight(1), 1)
                            Else
                                .BenMaskX_29 = VBStrToHPStr(Space(1), 1)
                            End If
                            If BenMaskX(29) IsNot Nothing Then
                                .BenMaskX_30 = VBStrToHPStr(BenMaskX(29).PadRight(1), 1)
                            Else
                                .BenMaskX_30 = VBStrToHPStr(Space(1), 1)
                            End If
                            If BenMaskX(30) IsNot Nothing Then
                                .BenMaskX_31 = VBStrToHPStr(BenMaskX(30).PadRight(1), 1)
                            Else
                                .BenMaskX_31 = VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 31 is the last BenMaskX element read. Any elements beyond it
                            ' are ignored, and the code moves on to NopAdditional.
                            If BenMaskX(31) IsNot Nothing Then
                                .BenMaskX_32 = VBStrToHPStr(BenMaskX(31).PadRight(1), 1)
                            Else
                                .BenMaskX_32 = VBStrToHPStr(Space(1), 1)
                            End If
                            ' NopAdditional and NopOther are one-character fields with the same
                            ' call in both layouts, and each is tested for Nothing separately.
                            If NopAdditional IsNot Nothing Then
                                .NopAdditional = VBStrToHPStr(NopAdditional.PadRight(1), 1)
                            Else
                                .NopAdditional = VBStrToHPStr(Space(1), 1)
                            End If
                            If NopOther IsNot Nothing Then
                                .NopOther = VBStrToHPStr(NopOther.PadRight(1), 1)
                            Else
                                .NopOther = VBStrToHPStr(Space(1), 1)
                            End If
                            ' EffectiveDate is read at 0 through 2, so it needs at least 3
                            ' elements. The elements go to the date converter without a Nothing
                            ' check.
                            .EffectiveDate_1 = VBDateToHPUnsignedNum(EffectiveDate(0))
                            ' EffectiveDate(1) is converted on its own. A failure on this element
                            ' leaves EffectiveDate_1 already written, while EffectiveDate_2 and _3
                            ' keep the buffer's previous values.
                            .EffectiveDate_2 = VBDateToHPUnsignedNum(EffectiveDate(1))
                            ' Index 2 is the last EffectiveDate element read; any elements after
                            ' it are ignored.
                            .EffectiveDate_3 = VBDateToHPUnsignedNum(EffectiveDate(2))
                            ' DegreeBonusCode and LongBonusCode are both 6 characters in both
                            ' layouts. Example: "D1" becomes "D1" followed by four spaces.
                            If DegreeBonusCode IsNot Nothing Then
                                .DegreeBonusCode = VBStrToHPStr(DegreeBonusCode.PadRight(6), 6)
                            Else
                                .DegreeBonusCode = VBStrToHPStr(Space(6), 6)
                            End If
                            If LongBonusCode IsNot Nothing Then
                                .LongBonusCode = VBStrToHPStr(LongBonusCode.PadRight(6), 6)
                            Else
                                .LongBonusCode = VBStrToHPStr(Space(6), 6)
                            End If
                            ' BenMaskX2 follows the same rule as BenMaskX: 32 elements read from 0
                            ' through 31, each checked for Nothing, one character each.
                            If BenMaskX2(0) IsNot Nothing Then
                                ' BenMaskX2_1 takes element 0, the same mapping as BenMaskX, so
                                ' BenMaskX_n and BenMaskX2_n each hold element n - 1 of their own
                                ' array.
                                .BenMaskX2_1 = VBStrToHPStr(BenMaskX2(0).PadRight(1), 1)
                            Else
                                .BenMaskX2_1 = VBStrToHPStr(Space(1), 1)
                            End If
                            If BenMaskX2(1) IsNot Nothing Then
                                .BenMaskX2_2 = VBStrToHPStr(BenMaskX2(1).PadRight(1), 1)
                            Else
                                .BenMaskX2_2 = VBStrToHPStr(Space(1), 1)
                            End If
                            If BenMaskX2(2) IsNot Nothing Then
                                .BenMaskX2_3 = VBStrToHPStr(BenMaskX2(2).PadRight(1), 1)
                            Else
                                .BenMaskX2_3 = VBStrToHPStr(Space(1), 1)
                            End If
                            If BenMaskX2(3) IsNot Nothing Then
                                .BenMaskX2_4 = VBStrToHPStr(BenMaskX2(3).PadRight(1), 1)
                            Else
                                .BenMaskX2_4 = VBStrToHPStr(Space(1), 1)
                            End If
                            If BenMaskX2(4) IsNot Nothing Then
                                .BenMaskX2_5 = VBStrToHPStr(BenMaskX2(4).PadRight(1), 1)
                            Else
                                .BenMaskX2_5 = VBStrToHPStr(Space(1), 1)
                            End If
                            If BenMaskX2(5) IsNot Nothing Then
                                .BenMaskX2_6 = VBStrToHPStr(BenMaskX2(5).PadRight(1), 1)
                            Else
                                .BenMaskX2_6 = VBStrToHPStr(Space(1), 1)
                            End If
                            If BenMaskX2(6) IsNot Nothing Then
                                .BenMaskX2_7 = VBStrToHPStr(BenMaskX2(6).PadRight(1), 1)
                            Else
                                .BenMaskX2_7 = VBStrToHPStr(Space(1), 1)
                            End If
                            If BenMaskX2(7) IsNot Nothing Then
                                .BenMaskX2_8 = VBStrToHPStr(BenMaskX2(7).PadRight(1), 1)
                            Else
                                .BenMaskX2_8 = VBStrToHPStr(Space(1), 1)
                            End If
                            If BenMaskX2(8) IsNot Nothing Then
                                .BenMaskX2_9 = VBStrToHPStr(BenMaskX2(8).PadRight(1), 1)
                            Else
                                .BenMaskX2_9 = VBStrToHPStr(Space(1), 1)
                            End If
                            If BenMaskX2(9) IsNot Nothing Then
                                .BenMaskX2_10 = VBStrToHPStr(BenMaskX2(9).PadRight(1), 1)
                            Else
                                .BenMaskX2_10 = VBStrToHPStr(Space(1), 1)
                            End If
                            If BenMaskX2(10) IsNot Nothing Then
                                .BenMaskX2_11 = VBStrToHPStr(BenMaskX2(10).PadRight(1), 1)
                            Else
                                .BenMaskX2_11 = VBStrToHPStr(Space(1), 1)
                            End If
                            If BenMaskX2(11) IsNot Nothing Then
                                .BenMaskX2_12 = VBStrToHPStr(BenMaskX2(11).PadRight(1), 1)
                            Else
                                .BenMaskX2_12 = VBStrToHPStr(Space(1), 1)
                            End If
                            If BenMaskX2(12) IsNot Nothing Then
                                .BenMaskX2_13 = VBStrToHPStr(BenMaskX2(12).PadRight(1), 1)
                            Else
                                .BenMaskX2_13 = VBStrToHPStr(Space(1), 1)
                            End If
                            If BenMaskX2(13) IsNot Nothing Then
                                .BenMaskX2_14 = VBStrToHPStr(BenMaskX2(13).PadRight(1), 1)
                            Else
                                .BenMaskX2_14 = VBStrToHPStr(Space(1), 1)
                            End If
                            If BenMaskX2(14) IsNot Nothing Then
                                .BenMaskX2_15 = VBStrToHPStr(BenMaskX2(14).PadRight(1), 1)
                            Else
                                .BenMaskX2_15 = VBStrToHPStr(Space(1), 1)
                            End If
                            If BenMaskX2(15) IsNot Nothing Then
                                .BenMaskX2_16 = VBStrToHPStr(BenMaskX2(15).PadRight(1), 1)
                            Else
                                .BenMaskX2_16 = VBStrToHPStr(Space(1), 1)
                            End If
                            If BenMaskX2(16) IsNot Nothing Then
                                .BenMaskX2_17 = VBStrToHPStr(BenMaskX2(16).PadRight(1), 1)
                            Else
                                .BenMaskX2_17 = VBStrToHPStr(Space(1), 1)
                            End If
                            If BenMaskX2(17) IsNot Nothing Then
                                .BenMaskX2_18 = VBStrToHPStr(BenMaskX2(17).PadRight(1), 1)
                            Else
                                .BenMaskX2_18 = VBStrToHPStr(Space(1), 1)
                            End If
                            If BenMaskX2(18) IsNot Nothing Then
                                .BenMaskX2_19 = VBStrToHPStr(BenMaskX2(18).PadRight(1), 1)
                            Else
                                .BenMaskX2_19 = VBStrToHPStr(Space(1), 1)
                            End If
                            If BenMaskX2(19) IsNot Nothing Then
                                .BenMaskX2_20 = VBStrToHPStr(BenMaskX2(19).PadRight(1), 1)
                            Else
                                .BenMaskX2_20 = VBStrToHPStr(Space(1), 1)
                            End If
                            ' Worked failure: with a 20-element BenMaskX2, BenMaskX2_1 through _20
                            ' are set, and this test on index 20 fails after 148 members in all.
                            ' The last twelve, BenMaskX2_21 through _32, are left untouched.
                            If BenMaskX2(20) IsNot Nothing Then
                                .BenMaskX2_21 = VBStrToHPStr(BenMaskX2(20).PadRight(1), 1)
                            Else
                                .BenMaskX2_21 = VBStrToHPStr(Space(1), 1)
                            End If
                            If BenMaskX2(21) IsNot Nothing Then
                                .BenMaskX2_22 = VBStrToHPStr(BenMaskX2(21).PadRight(1), 1)
                            Else
                                .BenMaskX2_22 = VBStrToHPStr(Space(1), 1)
                            End If
                            If BenMaskX2(22) IsNot Nothing Then
                                .BenMaskX2_23 = VBStrToHPStr(BenMaskX2(22).PadRight(1), 1)
                            Else
                                .BenMaskX2_23 = VBStrToHPStr(Space(1), 1)
                            End If
                            If BenMaskX2(23) IsNot Nothing Then
                                .BenMaskX2_24 = VBStrToHPStr(BenMaskX2(23).PadRight(1), 1)
                            Else
                                .BenMaskX2_24 = VBStrToHPStr(Space(1), 1)
                            End If
                            If BenMaskX2(24) IsNot Nothing Then
                                .BenMaskX2_25 = VBStrToHPStr(BenMaskX2(24).PadRight(1), 1)
                            Else
                                .BenMaskX2_25 = VBStrToHPStr(Space(1), 1)
                            End If
                            If BenMaskX2(25) IsNot Nothing Then
                                .BenMaskX2_26 = VBStrToHPStr(BenMaskX2(25).PadRight(1), 1)
                            Else
                                .BenMaskX2_26 = VBStrToHPStr(Space(1), 1)
                            End If
                            If BenMaskX2(26) IsNot Nothing Then
                                .BenMaskX2_27 = VBStrToHPStr(BenMaskX2(26).PadRight(1), 1)
                            Else
                                .BenMaskX2_27 = VBStrToHPStr(Space(1), 1)
                            End If
                            If BenMaskX2(27) IsNot Nothing Then
                                .BenMaskX2_28 = VBStrToHPStr(BenMaskX2(27).PadRight(1), 1)
                            Else
                                .BenMaskX2_28 = VBStrToHPStr(Space(1), 1)
                            End If
                            If BenMaskX2(28) IsNot Nothing Then
                                .BenMaskX2_29 = VBStrToHPStr(BenMaskX2(28).PadRight(1), 1)
                            Else
                                .BenMaskX2_29 = VBStrToHPStr(Space(1), 1)
                            End If
                            If BenMaskX2(29) IsNot Nothing Then
                                .BenMaskX2_30 = VBStrToHPStr(BenMaskX2(29).PadRight(1), 1)
                            Else
                                .BenMaskX2_30 = VBStrToHPStr(Space(1), 1)
                            End If
                            If BenMaskX2(30) IsNot Nothing Then
                                .BenMaskX2_31 = VBStrToHPStr(BenMaskX2(30).PadRight(1), 1)
                            Else
                                .BenMaskX2_31 = VBStrToHPStr(Space(1), 1)
                            End If
                            If BenMaskX2(31) IsNot Nothing Then
                                ' BenMaskX2(31) is the last value this layout reads. Once it is
                                ' written, only the buffer's AsString call is left in this Try.
                                .BenMaskX2_32 = VBStrToHPStr(BenMaskX2(31).PadRight(1), 1)
                            Else
                                .BenMaskX2_32 = VBStrToHPStr(Space(1), 1)
                            End If

                        End With
                        ' The buffer's own AsString builds the text. Each value sits in a named
                        ' member, so the order of the assignments above does not decide where it
                        ' lands in the output. A failure part way through leaves the members set
                        ' before it already overwritten in sQDBIInt.
                        sReturnValue = sQDBIInt.AsString
                    Catch ex As Exception
                        ' MsgBox shows a modal dialog, so the throw on the next line runs only
                        ' after someone dismisses it. The dialog shows the full stack trace as
                        ' well as the message. Closing the box does not end the failure; the
                        ' caller still has to catch the exception thrown below.
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>D_PC_SCHEDULE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        ' Callers always get a System.ApplicationException, whatever went wrong. A
                        ' handler looking for IndexOutOfRangeException, NullReferenceException or
                        ' a converter's own exception type will not see it. The original exception
                        ' is not attached as InnerException; only its message and stack trace
                        ' survive, flattened into this text.
                        Throw New System.ApplicationException("Error in public AsString.  Class>PERPAY and structure>D_PC_SCHEDULE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try

                ' This is the layout for every format string other than QDBI. It adds DiNoX, YrNoX
                ' and Rfu38, narrows DiNo, YrNo and AuditId to 2, 2 and 4 characters, and swaps
                ' the QDBI numeric and date converters for VarToCOMP, VarToCOMP3 and VBDateToCOMP.
                Case Else
                    ' This Try is separate from the QDBI one but carries identical error text, so
                    ' the message does not show which layout was being built.
                    Try
                        ' Only sHPInt is filled here and sQDBIInt is not touched, so each call
                        ' writes only the buffer of the chosen layout.
                        With sHPInt
                            ' Here DiNo is 2 characters and goes straight to VBStrToHPStr without
                            ' InflateString. The two layouts share neither a width nor a fill rule
                            ' for this field.
                            If DiNo IsNot Nothing Then
                                ' Both lines of this If carry the width 2 twice. Widening DiNo in
                                ' this layout means changing the PadRight, the Space and both
                                ' width arguments together, and it leaves the QDBI layout's
                                ' 3-character handling as it is.
                                .DiNo = VBStrToHPStr(DiNo.PadRight(2), 2)
                            Else
                                .DiNo = VBStrToHPStr(Space(2), 2)
                            End If
                            ' Unlike the QDBI layout, the year here is plain text 2 characters
                            ' wide, with no year conversion. PadRight(2) never shortens, so a
                            ' 4-character value such as "ABCD" reaches VBStrToHPStr whole, with a
                            ' width of 2.
                            If YrNo IsNot Nothing Then
                                .YrNo = VBStrToHPStr(YrNo.PadRight(2), 2)
                            Else
                                .YrNo = VBStrToHPStr(Space(2), 2)
                            End If
                            If No IsNot Nothing Then
                                .No = VBStrToHPStr(No.PadRight(2), 2)
                            Else
                                .No = VBStrToHPStr(Space(2), 2)
                            End If
                            If ModelNo IsNot Nothing Then
                                ' ModelNo's call is the same as in the QDBI branch, and an unset
                                ' ModelNo becomes two spaces in either layout.
                                .ModelNo = VBStrToHPStr(ModelNo.PadRight(2), 2)
                            Else
                                .ModelNo = VBStrToHPStr(Space(2), 2)
                            End If
                            ' DiNoX and YrNoX exist only in this layout; the QDBI branch never
                            ' writes them. They get the same 2-character, space-for-Nothing
                            ' handling as DiNo and YrNo here.
                            If DiNoX IsNot Nothing Then
                                ' Worked example: DiNoX = "A" and YrNoX = Nothing put "A " and two
                                ' spaces into sHPInt, next to the DiNo and YrNo written just
                                ' above. When "QDBI" is requested, these two fields are not read
                                ' at all.
                                .DiNoX = VBStrToHPStr(DiNoX.PadRight(2), 2)
                            Else
                                .DiNoX = VBStrToHPStr(Space(2), 2)
                            End If
                            If YrNoX IsNot Nothing Then
                                .YrNoX = VBStrToHPStr(YrNoX.PadRight(2), 2)
                            Else
                                .YrNoX = VBStrToHPStr(Space(2), 2)
                            End If
                            ' Dates in this layout go through VBDateToCOMP, where the QDBI layout
                            ' uses VBDateToHPUnsignedNum. Neither branch checks the date for
                            ' Nothing first.
                            .AuditDate = VBDateToCOMP(AuditDate)
                            ' AuditDate and AuditTime are converted separately. A failure
                            ' converting AuditTime comes after 7 members, DiNo through AuditDate,
                            ' have been set in sHPInt.
                            .AuditTime = VarToCOMP(AuditTime, 8, 0)
                            ' AuditId is 4 characters here against 8 in the QDBI layout. An
                            ' 8-character id still reaches VBStrToHPStr at full length, because
                            ' PadRight never shortens. How it fits into 4 is left to the
                            ' converter.
                            If AuditId IsNot Nothing Then
                                .AuditId = VBStrToHPStr(AuditId.PadRight(4), 4)
                            Else
                                .AuditId = VBStrToHPStr(Space(4), 4)
                            End If
                            If BuNo IsNot Nothing Then
                                ' BuNo's call is the same as in the QDBI branch, so a BuNo value
                                ' gives the same text in both records.
                                .BuNo = VBStrToHPStr(BuNo.PadRight(2), 2)
                            Else
                                .BuNo = VBStrToHPStr(Space(2), 2)
                            End If
                            If Name IsNot Nothing Then
                                ' Name has the same 30-character call in both branches. Keeping
                                ' the two If blocks in step keeps the field the same width in both
                                ' records.
                                .Name = VBStrToHPStr(Name.PadRight(30), 30)
                            Else
                                .Name = VBStrToHPStr(Space(30), 30)
                            End If
                            ' VarToCOMP3 is used here where the QDBI branch uses
                            ' VarToQDBISignedNum, with identical 5, 2 arguments. As in the other
                            ' branch, values go in without a Nothing check.
                            .MasterPay = VarToCOMP3(MasterPay, 5, 2)
                            ' Worked failure: if MasterPay converts but DoctorPay does not, 12
                            ' members, DiNo through MasterPay, are already set in sHPInt, and
                            ' MiscBonus onward keep their previous values.
                            .DoctorPay = VarToCOMP3(DoctorPay, 5, 2)
                            .MiscBonus = VarToCOMP3(MiscBonus, 5, 2)
                            .ShiftDiff = VarToCOMP3(ShiftDiff, 5, 2)
                            ' CalcDefinition uses VarToCOMP, not the VarToCOMP3 of the money
                            ' fields around it. The converter of each numeric field therefore has
                            ' to be read from its own line, not inferred from its neighbours.
                            .CalcDefinition = VarToCOMP(CalcDefinition, 4, 0)
                            If FteFactor IsNot Nothing Then
                                ' From FteFactor through BegStep, the widths and calls match the
                                ' QDBI branch exactly; only the target buffer differs.
                                .FteFactor = VBStrToHPStr(FteFactor.PadRight(1), 1)
                            Else
                                .FteFactor = VBStrToHPStr(Space(1), 1)
                            End If
                            If CalcIncrease IsNot Nothing Then
                                .CalcIncrease = VBStrToHPStr(CalcIncrease.PadRight(1), 1)
                            Else
                                .CalcIncrease = VBStrToHPStr(Space(1), 1)
                            End If
                            If MaxStep IsNot Nothing Then
                                .MaxStep = VBStrToHPStr(MaxStep.PadRight(2), 2)
                            Else
                                .MaxStep = VBStrToHPStr(Space(2), 2)
                            End If
                            If BegStep IsNot Nothing Then
                                .BegStep = VBStrToHPStr(BegStep.PadRight(2), 2)
                            Else
                                .BegStep = VBStrToHPStr(Space(2), 2)
                            End If
                            ' The two percentages are the only VarToCOMP3 calls in this branch
                            ' with 3, 4. The money fields use 5, 2, and LongBonus and Cm4Base use
                            ' 9, 2.
                            .StepIncPercent = VarToCOMP3(StepIncPercent, 3, 4)
                            .RangeIncPercent = VarToCOMP3(RangeIncPercent, 3, 4)
                            ' The 20 LongBonus entries use VarToCOMP3 with 9, 2 here. They use the
                            ' same indexes 0 through 19 as the QDBI branch and likewise have no
                            ' per-element Nothing check.
                            .LongBonus_1 = VarToCOMP3(LongBonus(0), 9, 2)
                            ' LongBonus_2 takes element 1 here as well, so the same element fills
                            ' the same numbered member in both buffers.
                            .LongBonus_2 = VarToCOMP3(LongBonus(1), 9, 2)
                            .LongBonus_3 = VarToCOMP3(LongBonus(2), 9, 2)
                            .LongBonus_4 = VarToCOMP3(LongBonus(3), 9, 2)
                            .LongBonus_5 = VarToCOMP3(LongBonus(4), 9, 2)
                            .LongBonus_6 = VarToCOMP3(LongBonus(5), 9, 2)
                            .LongBonus_7 = VarToCOMP3(LongBonus(6), 9, 2)
                            .LongBonus_8 = VarToCOMP3(LongBonus(7), 9, 2)
                            .LongBonus_9 = VarToCOMP3(LongBonus(8), 9, 2)
                            .LongBonus_10 = VarToCOMP3(LongBonus(9), 9, 2)
                            ' Worked failure: a 10-element LongBonus fails at this read of index
                            ' 10 after 32 members are set. That is two more than in the QDBI
                            ' layout, because DiNoX and YrNoX come first here.
                            .LongBonus_11 = VarToCOMP3(LongBonus(10), 9, 2)
                            .LongBonus_12 = VarToCOMP3(LongBonus(11), 9, 2)
                            .LongBonus_13 = VarToCOMP3(LongBonus(12), 9, 2)
                            .LongBonus_14 = VarToCOMP3(LongBonus(13), 9, 2)
                            .LongBonus_15 = VarToCOMP3(LongBonus(14), 9, 2)
                            .LongBonus_16 = VarToCOMP3(LongBonus(15), 9, 2)
                            .LongBonus_17 = VarToCOMP3(LongBonus(16), 9, 2)
                            .LongBonus_18 = VarToCOMP3(LongBonus(17), 9, 2)
                            .LongBonus_19 = VarToCOMP3(LongBonus(18), 9, 2)
                            ' Index 19 is the last LongBonus element read, the same range as in
                            ' the QDBI branch; extra elements are ignored here too.
                            .LongBonus_20 = VarToCOMP3(LongBonus(19), 9, 2)
                            ' In this layout LongInc and RoundRule stay on VarToHPUnsignedNum,
                            ' while AuditTime, CalcDefinition and DefaultCalendar use VarToCOMP.
                            ' The converter is chosen per field, not per layout.
                            .LongInc_1 = VarToHPUnsignedNum(LongInc(0), 2, 0)
                            .LongInc_2 = VarToHPUnsignedNum(LongInc(1), 2, 0)
                            .LongInc_3 = VarToHPUnsignedNum(LongInc(2), 2, 0)
                            .LongInc_4 = VarToHPUnsignedNum(LongInc(3), 2, 0)
                            .LongInc_5 = VarToHPUnsignedNum(LongInc(4), 2, 0)
                            .LongInc_6 = VarToHPUnsignedNum(LongInc(5), 2, 0)
                            .LongInc_7 = VarToHPUnsignedNum(LongInc(6), 2, 0)
                            .LongInc_8 = VarToHPUnsignedNum(LongInc(7), 2, 0)
                            .LongInc_9 = VarToHPUnsignedNum(LongInc(8), 2, 0)
                            .LongInc_10 = VarToHPUnsignedNum(LongInc(9), 2, 0)
                            ' Worked failure: if LongInc has 10 elements, this read of index 10
                            ' fails after 52 members are set in this layout.
                            .LongInc_11 = VarToHPUnsignedNum(LongInc(10), 2, 0)
                            .LongInc_12 = VarToHPUnsignedNum(LongInc(11), 2, 0)
                            .LongInc_13 = VarToHPUnsignedNum(LongInc(12), 2, 0)
                            .LongInc_14 = VarToHPUnsignedNum(LongInc(13), 2, 0)
                            .LongInc_15 = VarToHPUnsignedNum(LongInc(14), 2, 0)
                            .LongInc_16 = VarToHPUnsignedNum(LongInc(15), 2, 0)
                            .LongInc_17 = VarToHPUnsignedNum(LongInc(16), 2, 0)
                            .LongInc_18 = VarToHPUnsignedNum(LongInc(17), 2, 0)
                            .LongInc_19 = VarToHPUnsignedNum(LongInc(18), 2, 0)
                            .LongInc_20 = VarToHPUnsignedNum(LongInc(19), 2, 0)
                            ' The seven one-character flags from PctFlag to MdType repeat the QDBI
                            ' branch call for call; only the buffer they go into differs.
                            If PctFlag IsNot Nothing Then
                                .PctFlag = VBStrToHPStr(PctFlag.PadRight(1), 1)
                            Else
                                .PctFlag = VBStrToHPStr(Space(1), 1)
                            End If
                            If RangeType IsNot Nothing Then
                                .RangeType = VBStrToHPStr(RangeType.PadRight(1), 1)
                            Else
                                .RangeType = VBStrToHPStr(Space(1), 1)
                            End If
                            If Kind IsNot Nothing Then
                                .Kind = VBStrToHPStr(Kind.PadRight(1), 1)
                            Else
                                .Kind = VBStrToHPStr(Space(1), 1)
                            End If
                            If AdvanceType IsNot Nothing Then
                                .AdvanceType = VBStrToHPStr(AdvanceType.PadRight(1), 1)
                            Else
                                .AdvanceType = VBStrToHPStr(Space(1), 1)
                            End If
                            If AdvanceVector IsNot Nothing Then
                                .AdvanceVector = VBStrToHPStr(AdvanceVector.PadRight(1), 1)
                            Else
                                .AdvanceVector = VBStrToHPStr(Space(1), 1)
                            End If
                            If RangeIncType IsNot Nothing Then
                                .RangeIncType = VBStrToHPStr(RangeIncType.PadRight(1), 1)
                            Else
                                .RangeIncType = VBStrToHPStr(Space(1), 1)
                            End If
                            If MdType IsNot Nothing Then
                                .MdType = VBStrToHPStr(MdType.PadRight(1), 1)
                            Else
                                .MdType = VBStrToHPStr(Space(1), 1)
                            End If
                            ' RoundRule goes in without a Nothing check, unlike the text fields on
                            ' either side of it, so VarToHPUnsignedNum alone decides what an unset
                            ' RoundRule becomes.
                            .RoundRule = VarToHPUnsignedNum(RoundRule, 1, 0)
                            ' PayClass, StepIncType and CalcPriority match the QDBI branch in
                            ' width and call.
                            If PayClass IsNot Nothing Then
                                .PayClass = VBStrToHPStr(PayClass.PadRight(2), 2)
                            Else
                                .PayClass = VBStrToHPStr(Space(2), 2)
                            End If
                            If StepIncType IsNot Nothing Then
                                .StepIncType = VBStrToHPStr(StepIncType.PadRight(1), 1)
                            Else
                                .StepIncType = VBStrToHPStr(Space(1), 1)
                            End If
                            If CalcPriority IsNot Nothing Then
                                .CalcPriority = VBStrToHPStr(CalcPriority.PadRight(1), 1)
                            Else
                                .CalcPriority = VBStrToHPStr(Space(1), 1)
                            End If
                            ' DefaultCalendar is converted just before FaCutoffDate. A failure
                            ' here leaves FaCutoffDate and everything after it at the buffer's
                            ' previous values.
                            .DefaultCalendar = VarToCOMP(DefaultCalendar, 4, 0)
                            .FaCutoffDate = VBDateToCOMP(FaCutoffDate)
                            ' From PaySchedule to PayCalcRule, the six text fields keep the widths
                            ' 6, 4, 4, 2, 2 and 2, the same as in the QDBI branch.
                            If PaySchedule IsNot Nothing Then
                                .PaySchedule = VBStrToHPStr(PaySchedule.PadRight(6), 6)
                            Else
                                .PaySchedule = VBStrToHPStr(Space(6), 6)
                            End If
                            If PayType IsNot Nothing Then
                                .PayType = VBStrToHPStr(PayType.PadRight(4), 4)
                            Else
                                .PayType = VBStrToHPStr(Space(4), 4)
                            End If
                            If PayTypeBonusNlu IsNot Nothing Then
                                .PayTypeBonusNlu = VBStrToHPStr(PayTypeBonusNlu.PadRight(4), 4)
                            Else
                                .PayTypeBonusNlu = VBStrToHPStr(Space(4), 4)
                            End If
                            If PayRate IsNot Nothing Then
                                .PayRate = VBStrToHPStr(PayRate.PadRight(2), 2)
                            Else
                                .PayRate = VBStrToHPStr(Space(2), 2)
                            End If
                            If RetBaseRate IsNot Nothing Then
                                .RetBaseRate = VBStrToHPStr(RetBaseRate.PadRight(2), 2)
                            Else
                                .RetBaseRate = VBStrToHPStr(Space(2), 2)
                            End If
                            If PayCalcRule IsNot Nothing Then
                                .PayCalcRule = VBStrToHPStr(PayCalcRule.PadRight(2), 2)
                            Else
                                .PayCalcRule = VBStrToHPStr(Space(2), 2)
                            End If
                            If PaySplitFlagNlu(0) IsNot Nothing Then
                                .PaySplitFlagNlu_1 = VBStrToHPStr(PaySplitFlagNlu(0).PadRight(1), 1)
                            Else
                                .PaySplitFlagNlu_1 = VBStrToHPStr(Space(1), 1)
                            End If
                            If PaySplitFlagNlu(1) IsNot Nothing Then
                                .PaySplitFlagNlu_2 = VBStrToHPStr(PaySplitFlagNlu(1).PadRight(1), 1)
                            Else
                                .PaySplitFlagNlu_2 = VBStrToHPStr(Space(1), 1)
                            End If
                            If PaySplitFlagNlu(2) IsNot Nothing Then
                                .PaySplitFlagNlu_3 = VBStrToHPStr(PaySplitFlagNlu(2).PadRight(1), 1)
                            Else
                                .PaySplitFlagNlu_3 = VBStrToHPStr(Space(1), 1)
                            End If
                            If PaySplitFlagNlu(3) IsNot Nothing Then
                                .PaySplitFlagNlu_4 = VBStrToHPStr(PaySplitFlagNlu(3).PadRight(1), 1)
                            Else
                                .PaySplitFlagNlu_4 = VBStrToHPStr(Space(1), 1)
                            End If
                            ' Worked failure: a 4-element PaySplitFlagNlu fails at this test on
                            ' index 4 after 85 members in this layout, against 83 in the QDBI one.
                            ' The difference is DiNoX and YrNoX.
                            If PaySplitFlagNlu(4) IsNot Nothing Then
                                .PaySplitFlagNlu_5 = VBStrToHPStr(PaySplitFlagNlu(4).PadRight(1), 1)
                            Else
                                .PaySplitFlagNlu_5 = VBStrToHPStr(Space(1), 1)
                            End If
                            If PaySplitFlagNlu(5) IsNot Nothing Then
                                .PaySplitFlagNlu_6 = VBStrToHPStr(PaySplitFlagNlu(5).PadRight(1), 1)
                            Else
                                .PaySplitFlagNlu_6 = VBStrToHPStr(Space(1), 1)
                            End If
                            ' IncStepValue, Cm4Base, LongRule and BonRoundRule come in the same
                            ' order, with the same widths and pairs, as in the QDBI branch; only
                            ' Cm4Base changes converter.
                            If IncStepValue IsNot Nothing Then
                                .IncStepValue = VBStrToHPStr(IncStepValue.PadRight(2), 2)
                            Else
                                .IncStepValue = VBStrToHPStr(Space(2), 2)
                            End If
                            ' Cm4Base shares the 9, 2 pair with LongBonus and, like those entries,
                            ' is passed without a Nothing check.
                            .Cm4Base = VarToCOMP3(Cm4Base, 9, 2)
                            If LongRule IsNot Nothing Then
                                .LongRule = VBStrToHPStr(LongRule.PadRight(1), 1)
                            Else
                                .LongRule = VBStrToHPStr(Space(1), 1)
                            End If
                            If BonRoundRule IsNot Nothing Then
                                .BonRoundRule = VBStrToHPStr(BonRoundRule.PadRight(1), 1)
                            Else
                                .BonRoundRule = VBStrToHPStr(Space(1), 1)
                            End If
                            ' BenMaskX again needs 32 elements, each one character. The handling
                            ' matches the QDBI branch except that the values go into sHPInt.
                            If BenMaskX(0) IsNot Nothing Then
                                ' BenMaskX_1 takes element 0 here too, so each element lands in
                                ' the same numbered member in both buffers.
                                .BenMaskX_1 = VBStrToHPStr(BenMaskX(0).PadRight(1), 1)
                            Else
                                .BenMaskX_1 = VBStrToHPStr(Space(1), 1)
                            End If
                            If BenMaskX(1) IsNot Nothing Then
                                .BenMaskX_2 = VBStrToHPStr(BenMaskX(1).PadRight(1), 1)
                            Else
                                .BenMaskX_2 = VBStrToHPStr(Space(1), 1)
                            End If
                            If BenMaskX(2) IsNot Nothing Then
                                .BenMaskX_3 = VBStrToHPStr(BenMaskX(2).PadRight(1), 1)
                            Else
                                .BenMaskX_3 = VBStrToHPStr(Space(1), 1)
                            End If
                            If BenMaskX(3) IsNot Nothing Then
                                .BenMaskX_4 = VBStrToHPStr(BenMaskX(3).PadRight(1), 1)
                            Else
                                .BenMaskX_4 = VBStrToHPStr(Space(1), 1)
                            End If
                            If BenMaskX(4) IsNot Nothing Then
                                .BenMaskX_5 = VBStrToHPStr(BenMaskX(4).PadRight(1), 1)
                            Else
                                .BenMaskX_5 = VBStrToHPStr(Space(1), 1)
                            End If
                            If BenMaskX(5) IsNot Nothing Then
                                .BenMaskX_6 = VBStrToHPStr(BenMaskX(5).PadRight(1), 1)
                            Else
                                .BenMaskX_6 = VBStrToHPStr(Space(1), 1)
                            End If
                            If BenMaskX(6) IsNot Nothing Then
                                .BenMaskX_7 = VBStrToHPStr(BenMaskX(6).PadRight(1), 1)
                            Else
                                .BenMaskX_7 = VBStrToHPStr(Space(1), 1)
                            End If
                            If BenMaskX(7) IsNot Nothing Then
                                .BenMaskX_8 = VBStrToHPStr(BenMaskX(7).PadRight(1), 1)
                            Else
                                .BenMaskX_8 = VBStrToHPStr(Space(1), 1)
                            End If
                            If BenMaskX(8) IsNot Nothing Then
                                .BenMaskX_9 = VBStrToHPStr(BenMaskX(8).PadRight(1), 1)
                            Else
                                .BenMaskX_9 = VBStrToHPStr(Space(1), 1)
                            End If
                            If BenMaskX(9) IsNot Nothing Then
                                .BenMaskX_10 = VBStrToHPStr(BenMaskX(9).PadRight(1), 1)
                            Else
                                .BenMaskX_10 = VBStrToHPStr(Space(1), 1)
                            End If
                            If BenMaskX(10) IsNot Nothing Then
                                .BenMaskX_11 = VBStrToHPStr(BenMaskX(10).PadRight(1), 1)
                            Else
                                .BenMaskX_11 = VBStrToHPStr(Space(1), 1)
                            End If
                            If BenMaskX(11) IsNot Nothing Then
                                .BenMaskX_12 = VBStrToHPStr(BenMaskX(11).PadRight(1), 1)
                            Else
                                .BenMaskX_12 = VBStrToHPStr(Space(1), 1)
                            End If
                            If BenMaskX(12) IsNot Nothing Then
                                .BenMaskX_13 = VBStrToHPStr(BenMaskX(12).PadRight(1), 1)
                            Else
                                .BenMaskX_13 = VBStrToHPStr(Space(1), 1)
                            End If
                            If BenMaskX(13) IsNot Nothing Then
                                .BenMaskX_14 = VBStrToHPStr(BenMaskX(13).PadRight(1), 1)
                            Else
                                .BenMaskX_14 = VBStrToHPStr(Space(1), 1)
                            End If
                            If BenMaskX(14) IsNot Nothing Then
                                .BenMaskX_15 = VBStrToHPStr(BenMaskX(14).PadRight(1), 1)
                            Else
                                .BenMaskX_15 = VBStrToHPStr(Space(1), 1)
                            End If
                            If BenMaskX(15) IsNot Nothing Then
                                .BenMaskX_16 = VBStrToHPStr(BenMaskX(15).PadRight(1), 1)
                            Else
                                .BenMaskX_16 = VBStrToHPStr(Space(1), 1)
                            End If
                            ' Worked failure: a 16-element BenMaskX fails at this test on index 16
                            ' after 107 members in this layout.
                            If BenMaskX(16) IsNot Nothing Then
                                .BenMaskX_17 = VBStrToHPStr(BenMaskX(16).PadRight(1), 1)
                            Else
                                .BenMaskX_17 = VBStrToHPStr(Space(1), 1)
                            End If
                            If BenMaskX(17) IsNot Nothing Then
                                .BenMaskX_18 = VBStrToHPStr(BenMaskX(17).PadRight(1), 1)
                            Else
                                .BenMaskX_18 = VBStrToHPStr(Space(1), 1)
                            End If
                            If BenMaskX(18) IsNot Nothing Then
                                .BenMaskX_19 = VBStrToHPStr(BenMaskX(18).PadRight(1), 1)
                            Else
                                .BenMaskX_19 = VBStrToHPStr(Space(1), 1)
                            End If
                            If BenMaskX(19) IsNot Nothing Then
                                .BenMaskX_20 = VBStrToHPStr(BenMaskX(19).PadRight(1), 1)
                            Else
                                .BenMaskX_20 = VBStrToHPStr(Space(1), 1)
                            End If
                            If BenMaskX(20) IsNot Nothing Then
                                .BenMaskX_21 = VBStrToHPStr(BenMaskX(20).PadRight(1), 1)
                            Else
                                .BenMaskX_21 = VBStrToHPStr(Space(1), 1)
                            End If
                            If BenMaskX(21) IsNot Nothing Then
                                .BenMaskX_22 = VBStrToHPStr(BenMaskX(21).PadRight(1), 1)
                            Else
                                .BenMaskX_22 = VBStrToHPStr(Space(1), 1)
                            End If
                            If BenMaskX(22) IsNot Nothing Then
                                .BenMaskX_23 = VBStrToHPStr(BenMaskX(22).PadRight(1), 1)
                            Else
                                .BenMaskX_23 = VBStrToHPStr(Space(1), 1)
                            End If
                            If BenMaskX(23) IsNot Nothing Then
                                .BenMaskX_24 = VBStrToHPStr(BenMaskX(23).PadRight(1), 1)
                            Else
                                .BenMaskX_24 = VBStrToHPStr(Space(1), 1)
                            End If
                            If BenMaskX(24) IsNot Nothing Then
                                .BenMaskX_25 = VBStrToHPStr(BenMaskX(24).PadRight(1), 1)
                            Else
                                .BenMaskX_25 = VBStrToHPStr(Space(1), 1)
                            End If
                            If BenMaskX(25) IsNot Nothing Then
                                .BenMaskX_26 = VBStrToHPStr(BenMaskX(25).PadRight(1), 1)
                            Else
                                .BenMaskX_26 = VBStrToHPStr(Space(1), 1)
                            End If
                            If BenMaskX(26) IsNot Nothing Then
                                .BenMaskX_27 = VBStrToHPStr(BenMaskX(26).PadRight(1), 1)
                            Else
                                .BenMaskX_27 = VBStrToHPStr(Space(1), 1)
                            End If
                            If BenMaskX(27) IsNot Nothing Then
                                .BenMaskX_28 = VBStrToHPStr(BenMaskX(27).PadRight(1), 1)
                            Else
                                .BenMaskX_28 = VBStrToHPStr(Space(1), 1)
                            End If
                            If BenMaskX(28) IsNot Nothing Then
                                .BenMaskX_29 = VBStrToHPStr(BenMaskX(28).PadRight(1), 1)
                            Else
                                .BenMaskX_29 = VBStrToHPStr(Space(1), 1)
                            End If
                            If BenMaskX(29) IsNot Nothing Then
                                .BenMaskX_30 = VBStrToHPStr(BenMaskX(29).PadRight(1), 1)
                            Else
                                .BenMaskX_30 = VBStrToHPStr(Space(1), 1)
                            End If
                            If BenMaskX(30) IsNot Nothing Then
                                .BenMaskX_31 = VBStrToHPStr(BenMaskX(30).PadRight(1), 1)
                            Else
                                .BenMaskX_31 = VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 31 is the last BenMaskX element read in this layout as well,
                            ' and any further elements are ignored.
                            If BenMaskX(31) IsNot Nothing Then
                                .BenMaskX_32 = VBStrToHPStr(BenMaskX(31).PadRight(1), 1)
                            Else
                                .BenMaskX_32 = VBStrToHPStr(Space(1), 1)
                            End If
                            ' NopAdditional and NopOther match the QDBI branch exactly.
                            If NopAdditional IsNot Nothing Then
                                .NopAdditional = VBStrToHPStr(NopAdditional.PadRight(1), 1)
                            Else
                                .NopAdditional = VBStrToHPStr(Space(1), 1)
                            End If
                            If NopOther IsNot Nothing Then
                                .NopOther = VBStrToHPStr(NopOther.PadRight(1), 1)
                            Else
                                .NopOther = VBStrToHPStr(Space(1), 1)
                            End If
                            ' EffectiveDate uses the same three elements as the QDBI branch, now
                            ' through VBDateToCOMP, so at least 3 elements are needed.
                            .EffectiveDate_1 = VBDateToCOMP(EffectiveDate(0))
                            ' Each EffectiveDate element is converted on its own. A failure on
                            ' element 1 leaves EffectiveDate_1 written and the other two
                            ' unchanged.
                            .EffectiveDate_2 = VBDateToCOMP(EffectiveDate(1))
                            .EffectiveDate_3 = VBDateToCOMP(EffectiveDate(2))
                            ' DegreeBonusCode and LongBonusCode stay at 6 characters, as in the
                            ' QDBI branch.
                            If DegreeBonusCode IsNot Nothing Then
                                .DegreeBonusCode = VBStrToHPStr(DegreeBonusCode.PadRight(6), 6)
                            Else
                                .DegreeBonusCode = VBStrToHPStr(Space(6), 6)
                            End If
                            If LongBonusCode IsNot Nothing Then
                                .LongBonusCode = VBStrToHPStr(LongBonusCode.PadRight(6), 6)
                            Else
                                .LongBonusCode = VBStrToHPStr(Space(6), 6)
                            End If
                            ' BenMaskX2 is not the last group in this layout, because Rfu38
                            ' follows it. A short BenMaskX2 here therefore also leaves Rfu38
                            ' unwritten.
                            If BenMaskX2(0) IsNot Nothing Then
                                .BenMaskX2_1 = VBStrToHPStr(BenMaskX2(0).PadRight(1), 1)
                            Else
                                .BenMaskX2_1 = VBStrToHPStr(Space(1), 1)
                            End If
                            If BenMaskX2(1) IsNot Nothing Then
                                .BenMaskX2_2 = VBStrToHPStr(BenMaskX2(1).PadRight(1), 1)
                            Else
                                .BenMaskX2_2 = VBStrToHPStr(Space(1), 1)
                            End If
                            If BenMaskX2(2) IsNot Nothing Then
                                .BenMaskX2_3 = VBStrToHPStr(BenMaskX2(2).PadRight(1), 1)
                            Else
                                .BenMaskX2_3 = VBStrToHPStr(Space(1), 1)
                            End If
                            If BenMaskX2(3) IsNot Nothing Then
                                .BenMaskX2_4 = VBStrToHPStr(BenMaskX2(3).PadRight(1), 1)
                            Else
                                .BenMaskX2_4 = VBStrToHPStr(Space(1), 1)
                            End If
                            If BenMaskX2(4) IsNot Nothing Then
                                .BenMaskX2_5 = VBStrToHPStr(BenMaskX2(4).PadRight(1), 1)
                            Else
                                .BenMaskX2_5 = VBStrToHPStr(Space(1), 1)
                            End If
                            If BenMaskX2(5) IsNot Nothing Then
                                .BenMaskX2_6 = VBStrToHPStr(BenMaskX2(5).PadRight(1), 1)
                            Else
                                .BenMaskX2_6 = VBStrToHPStr(Space(1), 1)
                            End If
                            If BenMaskX2(6) IsNot Nothing Then
                                .BenMaskX2_7 = VBStrToHPStr(BenMaskX2(6).PadRight(1), 1)
                            Else
                                .BenMaskX2_7 = VBStrToHPStr(Space(1), 1)
                            End If
                            If BenMaskX2(7) IsNot Nothing Then
                                .BenMaskX2_8 = VBStrToHPStr(BenMaskX2(7).PadRight(1), 1)
                            Else
                                .BenMaskX2_8 = VBStrToHPStr(Space(1), 1)
                            End If
                            If BenMaskX2(8) IsNot Nothing Then
                                .BenMaskX2_9 = VBStrToHPStr(BenMaskX2(8).PadRight(1), 1)
                            Else
                                .BenMaskX2_9 = VBStrToHPStr(Space(1), 1)
                            End If
                            If BenMaskX2(9) IsNot Nothing Then
                                .BenMaskX2_10 = VBStrToHPStr(BenMaskX2(9).PadRight(1), 1)
                            Else
                                .BenMaskX2_10 = VBStrToHPStr(Space(1), 1)
                            End If
                            If BenMaskX2(10) IsNot Nothing Then
                                .BenMaskX2_11 = VBStrToHPStr(BenMaskX2(10).PadRight(1), 1)
                            Else
                                .BenMaskX2_11 = VBStrToHPStr(Space(1), 1)
                            End If
                            If BenMaskX2(11) IsNot Nothing Then
                                .BenMaskX2_12 = VBStrToHPStr(BenMaskX2(11).PadRight(1), 1)
                            Else
                                .BenMaskX2_12 = VBStrToHPStr(Space(1), 1)
                            End If
                            If BenMaskX2(12) IsNot Nothing Then
                                .BenMaskX2_13 = VBStrToHPStr(BenMaskX2(12).PadRight(1), 1)
                            Else
                                .BenMaskX2_13 = VBStrToHPStr(Space(1), 1)
                            End If
                            If BenMaskX2(13) IsNot Nothing Then
                                .BenMaskX2_14 = VBStrToHPStr(BenMaskX2(13).PadRight(1), 1)
                            Else
                                .BenMaskX2_14 = VBStrToHPStr(Space(1), 1)
                            End If
                            If BenMaskX2(14) IsNot Nothing Then
                                .BenMaskX2_15 = VBStrToHPStr(BenMaskX2(14).PadRight(1), 1)
                            Else
                                .BenMaskX2_15 = VBStrToHPStr(Space(1), 1)
                            End If
                            If BenMaskX2(15) IsNot Nothing Then
                                .BenMaskX2_16 = VBStrToHPStr(BenMaskX2(15).PadRight(1), 1)
                            Else
                                .BenMaskX2_16 = VBStrToHPStr(Space(1), 1)
                            End If
                            If BenMaskX2(16) IsNot Nothing Then
                                .BenMaskX2_17 = VBStrToHPStr(BenMaskX2(16).PadRight(1), 1)
                            Else
                                .BenMaskX2_17 = VBStrToHPStr(Space(1), 1)
                            End If
                            If BenMaskX2(17) IsNot Nothing Then
                                .BenMaskX2_18 = VBStrToHPStr(BenMaskX2(17).PadRight(1), 1)
                            Else
                                .BenMaskX2_18 = VBStrToHPStr(Space(1), 1)
                            End If
                            If BenMaskX2(18) IsNot Nothing Then
                                .BenMaskX2_19 = VBStrToHPStr(BenMaskX2(18).PadRight(1), 1)
                            Else
                                .BenMaskX2_19 = VBStrToHPStr(Space(1), 1)
                            End If
                            If BenMaskX2(19) IsNot Nothing Then
                                .BenMaskX2_20 = VBStrToHPStr(BenMaskX2(19).PadRight(1), 1)
                            Else
                                .BenMaskX2_20 = VBStrToHPStr(Space(1), 1)
                            End If
                            ' Worked failure: a 20-element BenMaskX2 fails at this test on index
                            ' 20 after 150 members. BenMaskX2_21 through _32 and Rfu38, 13 members
                            ' in all, keep their previous values.
                            If BenMaskX2(20) IsNot Nothing Then
                                .BenMaskX2_21 = VBStrToHPStr(BenMaskX2(20).PadRight(1), 1)
                            Else
                                .BenMaskX2_21 = VBStrToHPStr(Space(1), 1)
                            End If
                            If BenMaskX2(21) IsNot Nothing Then
                                .BenMaskX2_22 = VBStrToHPStr(BenMaskX2(21).PadRight(1), 1)
                            Else
                                .BenMaskX2_22 = VBStrToHPStr(Space(1), 1)
                            End If
                            If BenMaskX2(22) IsNot Nothing Then
                                .BenMaskX2_23 = VBStrToHPStr(BenMaskX2(22).PadRight(1), 1)
                            Else
                                .BenMaskX2_23 = VBStrToHPStr(Space(1), 1)
                            End If
                            If BenMaskX2(23) IsNot Nothing Then
                                .BenMaskX2_24 = VBStrToHPStr(BenMaskX2(23).PadRight(1), 1)
                            Else
                                .BenMaskX2_24 = VBStrToHPStr(Space(1), 1)
                            End If
                            If BenMaskX2(24) IsNot Nothing Then
                                .BenMaskX2_25 = VBStrToHPStr(BenMaskX2(24).PadRight(1), 1)
                            Else
                                .BenMaskX2_25 = VBStrToHPStr(Space(1), 1)
                            End If
                            If BenMaskX2(25) IsNot Nothing Then
                                .BenMaskX2_26 = VBStrToHPStr(BenMaskX2(25).PadRight(1), 1)
                            Else
                                .BenMaskX2_26 = VBStrToHPStr(Space(1), 1)
                            End If
                            If BenMaskX2(26) IsNot Nothing Then
                                .BenMaskX2_27 = VBStrToHPStr(BenMaskX2(26).PadRight(1), 1)
                            Else
                                .BenMaskX2_27 = VBStrToHPStr(Space(1), 1)
                            End If
                            If BenMaskX2(27) IsNot Nothing Then
                                .BenMaskX2_28 = VBStrToHPStr(BenMaskX2(27).PadRight(1), 1)
                            Else
                                .BenMaskX2_28 = VBStrToHPStr(Space(1), 1)
                            End If
                            If BenMaskX2(28) IsNot Nothing Then
                                .BenMaskX2_29 = VBStrToHPStr(BenMaskX2(28).PadRight(1), 1)
                            Else
                                .BenMaskX2_29 = VBStrToHPStr(Space(1), 1)
                            End If
                            If BenMaskX2(29) IsNot Nothing Then
                                .BenMaskX2_30 = VBStrToHPStr(BenMaskX2(29).PadRight(1), 1)
                            Else
                                .BenMaskX2_30 = VBStrToHPStr(Space(1), 1)
                            End If
                            If BenMaskX2(30) IsNot Nothing Then
                                .BenMaskX2_31 = VBStrToHPStr(BenMaskX2(30).PadRight(1), 1)
                            Else
                                .BenMaskX2_31 = VBStrToHPStr(Space(1), 1)
                            End If
                            ' BenMaskX2(31) is the last array element this layout reads; after it,
                            ' only Rfu38 remains.
                            If BenMaskX2(31) IsNot Nothing Then
                                .BenMaskX2_32 = VBStrToHPStr(BenMaskX2(31).PadRight(1), 1)
                            Else
                                .BenMaskX2_32 = VBStrToHPStr(Space(1), 1)
                            End If
                            ' Rfu38 is written only in this layout. The QDBI branch has no
                            ' matching member, so the value is not carried into a QDBI record.
                            ' Nothing becomes 6 spaces.
                            If Rfu38 IsNot Nothing Then
                                ' Worked example: Rfu38 = "AB" becomes "AB" followed by four
                                ' spaces, six characters in all, the same width as PaySchedule and
                                ' the two bonus codes.
                                .Rfu38 = VBStrToHPStr(Rfu38.PadRight(6), 6)
                            Else
                                ' Rfu38 is the last member written in this layout. A call that
                                ' gets past this If has made all 163 assignments of this branch,
                                ' and only the buffer's AsString call remains.
                                .Rfu38 = VBStrToHPStr(Space(6), 6)
                            End If

                        End With
                        ' As in the QDBI branch, sHPInt.AsString produces the text, and members
                        ' set before a failure stay overwritten.
                        sReturnValue = sHPInt.AsString
                    Catch ex As Exception
                        ' The message box and its text are the same as in the QDBI branch and
                        ' appear before the throw below.
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>D_PC_SCHEDULE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        ' This is the same ApplicationException as in the QDBI branch. The
                        ' original exception is not attached here either, and the text does not
                        ' say which layout failed.
                        Throw New System.ApplicationException("Error in public AsString.  Class>PERPAY and structure>D_PC_SCHEDULE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try

            End Select
            ' sReturnValue is assigned only as the last step of a branch, after the whole buffer
            ' has been filled. Both Catch blocks throw, so control reaches this Return only on
            ' success and never hands back a partly built record.
            Return sReturnValue
        End Function


    End Structure


End Class
