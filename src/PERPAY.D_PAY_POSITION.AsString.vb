Partial Public Class PERPAY

    ' QDBI, 4-13-2016, For the Administrator Masterfile, the QDBI strings have a full complement of
    ' characters for every variable's "short form".
    Partial Public Structure D_PAY_POSITION
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Builds the fixed-width record for this pay position. "QDBI" selects the full-width
        ''' layout, written through sQDBIInt. Every other format string, including an empty one,
        ''' selects the packed layout, written through sHPInt. Every path either returns the
        ''' serialized record or throws System.ApplicationException.
        ''' </summary>
        Public Overloads Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString

            ' Trimming and upper-casing make the match ignore case and surrounding blanks, so "
            ' qdbi" and "QDBI" pick the same layout. A misspelled format name does not fail; it
            ' silently produces the packed layout.
            Select Case Trim(UCase(DataFormatString))
                ' The full-width branch and the packed branch each have their own Try and Catch,
                ' so a failure while building one layout is reported from inside that branch and
                ' never falls through to the other layout.
                Case "QDBI"

                    ' Any exception from a converter, an array index or the final serialization
                    ' abandons the whole record. No partial string is ever returned.
                    Try

                        ' Names with a leading dot are fields of sQDBIInt; the same names without
                        ' a dot are this structure's own members. The record text comes from
                        ' sQDBIInt.AsString. Field positions are therefore fixed there, not by the
                        ' order of the assignments below.
                        With sQDBIInt
                            ' Text fields all follow the same rule. A value of Nothing is replaced
                            ' by blanks of the field width before conversion, so Nothing, an empty
                            ' string and an all-blank string all produce the same output. PadRight
                            ' only lengthens, e.g. "AB".PadRight(4) gives "AB  ". A longer value
                            ' reaches the converter at its full length, and the width argument is
                            ' then its only limit.
                            If PpoDiSsn IsNot Nothing Then
                                ' This field is 3 wide here and goes through InflateString with
                                ' "0" as its argument. The packed layout writes it 2 wide through
                                ' VBStrToHPStr instead.
                                .PpoDiSsn = TELTANORNetBase.QSSHPNET.InflateString(PpoDiSsn.PadRight(3), 3, "0").ToCharArray()
                            Else
                                ' This call must keep the same width 3 and the same "0" argument
                                ' as the call in the Then branch; if only one of them changes, a
                                ' set member and an unset member are no longer converted alike.
                                .PpoDiSsn = TELTANORNetBase.QSSHPNET.InflateString(Space(3), 3, "0").ToCharArray()
                            End If

                            ' No PpoSsn0 is written in this layout. The packed layout writes
                            ' PpoSsn0 separately, ahead of PpoSsn.
                            .PpoSsn = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(PpoSsn, 9).ToCharArray()

                            ' Worked example: a two-digit value "16" becomes "16" followed by two
                            ' blanks after PadRight(4), and that four-character text goes to
                            ' VBStrToQDBIYear; "2016" needs no padding and is passed unchanged.
                            If PpoYrNo IsNot Nothing Then
                                ' The year is 4 wide here and goes through VBStrToQDBIYear with
                                ' the "XXXX" argument; the packed layout writes it as 2-wide text.
                                ' Both branches call the same converter, so a missing year is
                                ' handled exactly like a blank one.
                                .PpoYrNo = TELTANORNetBase.QSSHPNET.VBStrToQDBIYear(PpoYrNo.PadRight(4), "XXXX").ToCharArray()
                            Else
                                ' Space(4) here has to stay in step with PadRight(4) and the
                                ' "XXXX" argument in the Then branch, so that an unset year is
                                ' converted with the same width as a set one.
                                .PpoYrNo = TELTANORNetBase.QSSHPNET.VBStrToQDBIYear(Space(4), "XXXX").ToCharArray()
                            End If
                            ' Numeric members go straight to the converter with no Nothing test,
                            ' unlike the text members. Whatever the converter does with a value
                            ' that does not fit width 2 is its own concern, and any exception it
                            ' raises ends in the Catch.
                            .PpoSeqNo = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(PpoSeqNo, 2).ToCharArray()

                            ' PpoSeqNo and PpoPosSeqNo use the same converter and width 2 in both
                            ' layouts, so these two fields take the same form whichever format
                            ' string is given.
                            .PpoPosSeqNo = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(PpoPosSeqNo, 2).ToCharArray()
                            ' The job code gets width 6 in the packed branch as well. The same
                            ' width is given to PpoPositNoDoNotUse in both layouts.
                            .PpoJobCode = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(PpoJobCode, 6).ToCharArray()
                            ' The four contract members are 2, 2, 2 and 4 wide here and have
                            ' exactly these widths in the packed branch. A change of width has to
                            ' be made in both branches, in the Then call and in the Else call.
                            If PpoContractType IsNot Nothing Then
                                ' Worked example: a type of "R" becomes "R " after PadRight(2), so
                                ' "R" and "R " reach VBStrToHPStr as the same two characters and
                                ' give the same field.
                                .PpoContractType = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PpoContractType.PadRight(2), 2).ToCharArray()
                            Else
                                ' Space(2) matches the PadRight(2) above. Both width arguments in
                                ' this call must change together with the ones in the Then branch.
                                .PpoContractType = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray()
                            End If

                            ' The contract number is handled as text through VBStrToHPStr, not
                            ' through a numeric converter, so a value such as "05" keeps its
                            ' leading zero on its way to the converter.
                            If PpoContractNo IsNot Nothing Then
                                .PpoContractNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PpoContractNo.PadRight(2), 2).ToCharArray()
                            Else
                                ' An unset contract number becomes two blanks, the same input an
                                ' empty string would give after PadRight(2).
                                .PpoContractNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray()
                            End If

                            ' The revision follows the same two-character rule: "A" is padded to
                            ' "A " before conversion, and an unset revision becomes two blanks.
                            If PpoContractRev IsNot Nothing Then
                                .PpoContractRev = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PpoContractRev.PadRight(2), 2).ToCharArray()
                            Else
                                .PpoContractRev = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray()
                            End If

                            ' The event code is the only contract member that is 4 wide. "E1"
                            ' becomes "E1" plus two blanks, and an unset event becomes four
                            ' blanks.
                            If PpoContractEvent IsNot Nothing Then
                                .PpoContractEvent = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PpoContractEvent.PadRight(4), 4).ToCharArray()
                            Else
                                .PpoContractEvent = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray()
                            End If

                            ' PpoSched, PpoRange and PpoStep are 2, 4 and 2 wide, the same widths
                            ' the packed branch gives them.
                            If PpoSched IsNot Nothing Then
                                .PpoSched = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PpoSched.PadRight(2), 2).ToCharArray()
                            Else
                                .PpoSched = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray()
                            End If

                            ' A range of "A" is padded to "A" plus three blanks. A six-character
                            ' range is not cut by PadRight and reaches VBStrToHPStr at length six.
                            If PpoRange IsNot Nothing Then
                                .PpoRange = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PpoRange.PadRight(4), 4).ToCharArray()
                            Else
                                .PpoRange = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray()
                            End If

                            ' The step uses width 2 in both the padded call and the blank call, so
                            ' "5" becomes "5 ".
                            If PpoStep IsNot Nothing Then
                                .PpoStep = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PpoStep.PadRight(2), 2).ToCharArray()
                            Else
                                .PpoStep = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray()
                            End If

                            ' Every numeric field in this layout uses VarToQDBISignedNum, and the
                            ' two numbers are passed to it unchanged as size arguments. The packed
                            ' layout uses VarToCOMP or VarToCOMP3 for the same members, and for
                            ' some of them different sizes.
                            .PpoDaysYear = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(PpoDaysYear, 4, 2).ToCharArray
                            ' PpoHoursDay and PpoMonthsYear both take 2, 2, while PpoDaysYear
                            ' above takes 4, 2. The packed branch passes the same pairs to
                            ' VarToCOMP, so for these three members only the converter differs
                            ' between layouts.
                            .PpoHoursDay = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(PpoHoursDay, 2, 2).ToCharArray
                            .PpoMonthsYear = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(PpoMonthsYear, 2, 2).ToCharArray
                            ' PpoFte and PpoPayBonusPercent are the only members given 3, 4. That
                            ' is the one size pair in this method whose second argument is larger
                            ' than its first.
                            .PpoFte = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(PpoFte, 3, 4).ToCharArray

                            ' The calendar and the location are each 4 wide, and the three members
                            ' after them are each 2 wide. All five have the same widths in the
                            ' packed branch.
                            If PpoWorkCalendar IsNot Nothing Then
                                .PpoWorkCalendar = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PpoWorkCalendar.PadRight(4), 4).ToCharArray()
                            Else
                                .PpoWorkCalendar = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray()
                            End If

                            ' As with the calendar, "L1" becomes "L1" plus two blanks before
                            ' conversion, and an unset location becomes four blanks.
                            If PpoWorkLocation IsNot Nothing Then
                                .PpoWorkLocation = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PpoWorkLocation.PadRight(4), 4).ToCharArray()
                            Else
                                .PpoWorkLocation = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray()
                            End If

                            ' PpoBuNo, PpoClass and PpoLinkage are 2 wide each, and each becomes
                            ' two blanks when unset.
                            If PpoBuNo IsNot Nothing Then
                                .PpoBuNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PpoBuNo.PadRight(2), 2).ToCharArray()
                            Else
                                .PpoBuNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray()
                            End If

                            ' A one-character class such as "7" is padded to "7 " before it
                            ' reaches VBStrToHPStr.
                            If PpoClass IsNot Nothing Then
                                .PpoClass = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PpoClass.PadRight(2), 2).ToCharArray()
                            Else
                                .PpoClass = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray()
                            End If

                            If PpoLinkage IsNot Nothing Then
                                .PpoLinkage = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PpoLinkage.PadRight(2), 2).ToCharArray()
                            Else
                                .PpoLinkage = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray()
                            End If

                            ' Dates in this layout go through VBDateToHPUnsignedNum. The packed
                            ' layout uses VBDateToCOMP for the same three dates: start, end and
                            ' audit.
                            .PpoDateStart = TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(PpoDateStart).ToCharArray()
                            ' The date converters take no width argument, so the width of each
                            ' date field is set inside the converter. The dates are passed with no
                            ' Nothing test, like the numeric members.
                            .PpoDateEnd = TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(PpoDateEnd).ToCharArray()
                            ' The pay and retirement bases take size arguments 7, 2 here but 5, 2
                            ' in the packed layout. A change to one layout does not carry over to
                            ' the other.
                            .PpoPayBase = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(PpoPayBase, 7, 2).ToCharArray()
                            ' Both bases share 7, 2 in this layout, so the pay base and the
                            ' retirement base get matching size arguments.
                            .PpoRetBase = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(PpoRetBase, 7, 2).ToCharArray()
                            ' The bonus amounts that follow use 5, 2, the same pair the packed
                            ' branch gives them. Among these money members, only the two bases
                            ' change size between layouts.
                            .PpoPayBonus = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(PpoPayBonus, 5, 2).ToCharArray()
                            .PpoRetBonus = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(PpoRetBonus, 5, 2).ToCharArray()
                            .PpoPayBonusAddtl = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(PpoPayBonusAddtl, 5, 2).ToCharArray()
                            .PpoRetBonusAddtl = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(PpoRetBonusAddtl, 5, 2).ToCharArray()
                            ' The bonus percent takes 3, 4 like PpoFte, not the 5, 2 of the
                            ' amounts around it. The packed branch also gives it 3, 4.
                            .PpoPayBonusPercent = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(PpoPayBonusPercent, 3, 4).ToCharArray()
                            ' The percent amounts return to 5, 2, so the pay percent amount and
                            ' the retirement percent amount have matching sizes.
                            .PpoPayBonusPercentAmt = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(PpoPayBonusPercentAmt, 5, 2).ToCharArray()
                            .PpoRetBonusPercentAmt = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(PpoRetBonusPercentAmt, 5, 2).ToCharArray()

                            ' Indexes 0 to 9 of PpoBonusCode fill fields _1 to _10, so the array
                            ' must hold at least ten entries. A shorter array throws
                            ' IndexOutOfRangeException and an array of Nothing throws
                            ' NullReferenceException; both end in the Catch below. Entries past
                            ' index 9 are never written.
                            If PpoBonusCode(0) IsNot Nothing Then
                                ' Worked example: a code of "AB" becomes "AB" plus four blanks
                                ' after PadRight(6), and the converter receives six characters
                                ' with width 6.
                                .PpoBonusCode_1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PpoBonusCode(0).PadRight(6), 6).ToCharArray()
                            Else
                                .PpoBonusCode_1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(6), 6).ToCharArray()
                            End If

                            ' Each bonus-code field number is one more than the index it reads: _2
                            ' reads index 1, and _10 reads index 9.
                            If PpoBonusCode(1) IsNot Nothing Then
                                .PpoBonusCode_2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PpoBonusCode(1).PadRight(6), 6).ToCharArray()
                            Else
                                .PpoBonusCode_2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(6), 6).ToCharArray()
                            End If

                            If PpoBonusCode(2) IsNot Nothing Then
                                .PpoBonusCode_3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PpoBonusCode(2).PadRight(6), 6).ToCharArray()
                            Else
                                .PpoBonusCode_3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(6), 6).ToCharArray()
                            End If

                            ' Each entry is tested on its own, so a Nothing at index 3 becomes six
                            ' blanks without affecting entries 0 to 2 or 4 to 9.
                            If PpoBonusCode(3) IsNot Nothing Then
                                .PpoBonusCode_4 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PpoBonusCode(3).PadRight(6), 6).ToCharArray()
                            Else
                                .PpoBonusCode_4 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(6), 6).ToCharArray()
                            End If

                            If PpoBonusCode(4) IsNot Nothing Then
                                .PpoBonusCode_5 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PpoBonusCode(4).PadRight(6), 6).ToCharArray()
                            Else
                                .PpoBonusCode_5 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(6), 6).ToCharArray()
                            End If

                            If PpoBonusCode(5) IsNot Nothing Then
                                .PpoBonusCode_6 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PpoBonusCode(5).PadRight(6), 6).ToCharArray()
                            Else
                                .PpoBonusCode_6 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(6), 6).ToCharArray()
                            End If

                            ' With an array of exactly six entries, indexes 0 to 5 are written and
                            ' the read of index 6 here throws IndexOutOfRangeException. Fields _1
                            ' to _6 of sQDBIInt keep the values just assigned, but no record is
                            ' returned.
                            If PpoBonusCode(6) IsNot Nothing Then
                                .PpoBonusCode_7 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PpoBonusCode(6).PadRight(6), 6).ToCharArray()
                            Else
                                .PpoBonusCode_7 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(6), 6).ToCharArray()
                            End If

                            If PpoBonusCode(7) IsNot Nothing Then
                                .PpoBonusCode_8 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PpoBonusCode(7).PadRight(6), 6).ToCharArray()
                            Else
                                .PpoBonusCode_8 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(6), 6).ToCharArray()
                            End If

                            If PpoBonusCode(8) IsNot Nothing Then
                                .PpoBonusCode_9 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PpoBonusCode(8).PadRight(6), 6).ToCharArray()
                            Else
                                .PpoBonusCode_9 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(6), 6).ToCharArray()
                            End If

                            ' This is the last of the ten bonus-code blocks. In every block the
                            ' Then call and the Else call both use width 6, and they must stay
                            ' equal so that set and unset codes have the same length before
                            ' conversion.
                            If PpoBonusCode(9) IsNot Nothing Then
                                .PpoBonusCode_10 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PpoBonusCode(9).PadRight(6), 6).ToCharArray()
                            Else
                                .PpoBonusCode_10 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(6), 6).ToCharArray()
                            End If

                            ' PpoBonusPay and PpoBonusRet are read at indexes 0 to 9 and need at
                            ' least ten entries each. Unlike the text arrays, each element goes to
                            ' the converter as it is, with no check for Nothing here.
                            .PpoBonusPay_1 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(PpoBonusPay(0), 5, 2).ToCharArray
                            ' Fields already set in sQDBIInt before a failing element keep their
                            ' new values. The throw only stops later fields from being written and
                            ' the record from being returned.
                            .PpoBonusPay_2 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(PpoBonusPay(1), 5, 2).ToCharArray
                            .PpoBonusPay_3 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(PpoBonusPay(2), 5, 2).ToCharArray
                            .PpoBonusPay_4 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(PpoBonusPay(3), 5, 2).ToCharArray
                            .PpoBonusPay_5 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(PpoBonusPay(4), 5, 2).ToCharArray
                            .PpoBonusPay_6 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(PpoBonusPay(5), 5, 2).ToCharArray
                            .PpoBonusPay_7 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(PpoBonusPay(6), 5, 2).ToCharArray
                            .PpoBonusPay_8 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(PpoBonusPay(7), 5, 2).ToCharArray
                            .PpoBonusPay_9 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(PpoBonusPay(8), 5, 2).ToCharArray
                            .PpoBonusPay_10 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(PpoBonusPay(9), 5, 2).ToCharArray
                            ' Pay and retirement entries with the same index go to fields with the
                            ' same number. For example, PpoBonusPay(9) fills PpoBonusPay_10 and
                            ' PpoBonusRet(9) fills PpoBonusRet_10, all with 5, 2.
                            .PpoBonusRet_1 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(PpoBonusRet(0), 5, 2).ToCharArray
                            .PpoBonusRet_2 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(PpoBonusRet(1), 5, 2).ToCharArray
                            .PpoBonusRet_3 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(PpoBonusRet(2), 5, 2).ToCharArray
                            .PpoBonusRet_4 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(PpoBonusRet(3), 5, 2).ToCharArray
                            .PpoBonusRet_5 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(PpoBonusRet(4), 5, 2).ToCharArray
                            .PpoBonusRet_6 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(PpoBonusRet(5), 5, 2).ToCharArray
                            .PpoBonusRet_7 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(PpoBonusRet(6), 5, 2).ToCharArray
                            .PpoBonusRet_8 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(PpoBonusRet(7), 5, 2).ToCharArray
                            .PpoBonusRet_9 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(PpoBonusRet(8), 5, 2).ToCharArray
                            ' Reading index 9 is what makes ten retirement entries necessary. A
                            ' nine-entry PpoBonusRet array throws here, after all ten pay entries
                            ' and nine retirement entries are already written.
                            .PpoBonusRet_10 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(PpoBonusRet(9), 5, 2).ToCharArray

                            ' The four flags that follow are 1 wide. "Y".PadRight(1) stays "Y", an
                            ' empty string becomes one blank, and "YES" keeps all three characters
                            ' when it is handed to the converter.
                            If PpoActive IsNot Nothing Then
                                .PpoActive = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PpoActive.PadRight(1), 1).ToCharArray()
                            Else
                                .PpoActive = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray()
                            End If

                            ' The pay base override flag follows the same 1-wide rule, and an
                            ' unset flag becomes one blank.
                            If PpoPayBaseOver IsNot Nothing Then
                                .PpoPayBaseOver = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PpoPayBaseOver.PadRight(1), 1).ToCharArray()
                            Else
                                .PpoPayBaseOver = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray()
                            End If

                            If PpoRetBaseOver IsNot Nothing Then
                                .PpoRetBaseOver = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PpoRetBaseOver.PadRight(1), 1).ToCharArray()
                            Else
                                .PpoRetBaseOver = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray()
                            End If

                            ' The manual compute flag is the last of the four 1-wide flags. Its
                            ' Else call passes Space(1), the same input an empty string gives.
                            If PpoManualCompute IsNot Nothing Then
                                .PpoManualCompute = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PpoManualCompute.PadRight(1), 1).ToCharArray()
                            Else
                                .PpoManualCompute = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray()
                            End If

                            ' PpoRfuFlags is copied through like any other text field and is 16
                            ' wide in both layouts. PpoRfu below is 10 wide in both.
                            If PpoRfuFlags IsNot Nothing Then
                                ' Worked example: "AB".PadRight(16) gives "AB" followed by
                                ' fourteen blanks, and unset flags become sixteen blanks.
                                .PpoRfuFlags = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PpoRfuFlags.PadRight(16), 16).ToCharArray()
                            Else
                                .PpoRfuFlags = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(16), 16).ToCharArray()
                            End If

                            ' The hourly rate and the daily rate both take 5, 2, and the packed
                            ' branch gives them the same pair through VarToCOMP3.
                            .PpoRateHr = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(PpoRateHr, 5, 2).ToCharArray
                            .PpoRateDa = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(PpoRateDa, 5, 2).ToCharArray
                            ' PpoPositNoDoNotUse is still converted, in both layouts, with the
                            ' same call and width 6.
                            .PpoPositNoDoNotUse = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(PpoPositNoDoNotUse, 6).ToCharArray()

                            ' PpoBonusRateType needs at least ten entries, indexes 0 to 9, each
                            ' written as a 1-wide field.
                            If PpoBonusRateType(0) IsNot Nothing Then
                                ' Each rate-type entry is one character. "".PadRight(1) gives a
                                ' single blank, the same as the Space(1) in the Else call.
                                .PpoBonusRateType_1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PpoBonusRateType(0).PadRight(1), 1).ToCharArray()
                            Else
                                .PpoBonusRateType_1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray()
                            End If

                            If PpoBonusRateType(1) IsNot Nothing Then
                                ' Rate-type field _2 reads index 1, following the same one-more
                                ' rule as the bonus codes.
                                .PpoBonusRateType_2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PpoBonusRateType(1).PadRight(1), 1).ToCharArray()
                            Else
                                .PpoBonusRateType_2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray()
                            End If

                            If PpoBonusRateType(2) IsNot Nothing Then
                                .PpoBonusRateType_3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PpoBonusRateType(2).PadRight(1), 1).ToCharArray()
                            Else
                                .PpoBonusRateType_3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray()
                            End If

                            If PpoBonusRateType(3) IsNot Nothing Then
                                .PpoBonusRateType_4 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PpoBonusRateType(3).PadRight(1), 1).ToCharArray()
                            Else
                                .PpoBonusRateType_4 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray()
                            End If

                            If PpoBonusRateType(4) IsNot Nothing Then
                                .PpoBonusRateType_5 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PpoBonusRateType(4).PadRight(1), 1).ToCharArray()
                            Else
                                .PpoBonusRateType_5 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray()
                            End If

                            If PpoBonusRateType(5) IsNot Nothing Then
                                .PpoBonusRateType_6 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PpoBonusRateType(5).PadRight(1), 1).ToCharArray()
                            Else
                                .PpoBonusRateType_6 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray()
                            End If

                            If PpoBonusRateType(6) IsNot Nothing Then
                                .PpoBonusRateType_7 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PpoBonusRateType(6).PadRight(1), 1).ToCharArray()
                            Else
                                .PpoBonusRateType_7 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray()
                            End If

                            If PpoBonusRateType(7) IsNot Nothing Then
                                .PpoBonusRateType_8 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PpoBonusRateType(7).PadRight(1), 1).ToCharArray()
                            Else
                                .PpoBonusRateType_8 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray()
                            End If

                            If PpoBonusRateType(8) IsNot Nothing Then
                                .PpoBonusRateType_9 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PpoBonusRateType(8).PadRight(1), 1).ToCharArray()
                            Else
                                .PpoBonusRateType_9 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray()
                            End If

                            If PpoBonusRateType(9) IsNot Nothing Then
                                ' Index 9 is the last rate type read. A nine-entry array throws
                                ' here and sends control to the Catch.
                                .PpoBonusRateType_10 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PpoBonusRateType(9).PadRight(1), 1).ToCharArray()
                            Else
                                .PpoBonusRateType_10 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray()
                            End If

                            ' PpoFteCode is read only at indexes 0 to 7. It needs at least eight
                            ' entries and fills fields _1 to _8.
                            If PpoFteCode(0) IsNot Nothing Then
                                ' Each FTE code entry is 1 wide. Eight entries are enough for this
                                ' array, whereas the bonus and rate-type arrays need ten.
                                .PpoFteCode_1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PpoFteCode(0).PadRight(1), 1).ToCharArray()
                            Else
                                .PpoFteCode_1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray()
                            End If

                            If PpoFteCode(1) IsNot Nothing Then
                                .PpoFteCode_2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PpoFteCode(1).PadRight(1), 1).ToCharArray()
                            Else
                                .PpoFteCode_2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray()
                            End If

                            If PpoFteCode(2) IsNot Nothing Then
                                .PpoFteCode_3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PpoFteCode(2).PadRight(1), 1).ToCharArray()
                            Else
                                .PpoFteCode_3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray()
                            End If

                            If PpoFteCode(3) IsNot Nothing Then
                                .PpoFteCode_4 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PpoFteCode(3).PadRight(1), 1).ToCharArray()
                            Else
                                .PpoFteCode_4 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray()
                            End If

                            If PpoFteCode(4) IsNot Nothing Then
                                .PpoFteCode_5 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PpoFteCode(4).PadRight(1), 1).ToCharArray()
                            Else
                                .PpoFteCode_5 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray()
                            End If

                            If PpoFteCode(5) IsNot Nothing Then
                                .PpoFteCode_6 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PpoFteCode(5).PadRight(1), 1).ToCharArray()
                            Else
                                .PpoFteCode_6 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray()
                            End If

                            If PpoFteCode(6) IsNot Nothing Then
                                .PpoFteCode_7 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PpoFteCode(6).PadRight(1), 1).ToCharArray()
                            Else
                                .PpoFteCode_7 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray()
                            End If

                            If PpoFteCode(7) IsNot Nothing Then
                                ' An array of exactly eight FTE codes passes this block without
                                ' error, and index 7 fills PpoFteCode_8.
                                .PpoFteCode_8 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PpoFteCode(7).PadRight(1), 1).ToCharArray()
                            Else
                                .PpoFteCode_8 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray()
                            End If

                            ' The cell type is 2 wide in both layouts, so "A" becomes "A ".
                            If PpoCellType IsNot Nothing Then
                                .PpoCellType = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PpoCellType.PadRight(2), 2).ToCharArray()
                            Else
                                .PpoCellType = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray()
                            End If

                            ' Like the other numeric members, PpoCellValue is given to the
                            ' converter without a Nothing test.
                            .PpoCellValue = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(PpoCellValue, 9, 2).ToCharArray()

                            If PpoRfu IsNot Nothing Then
                                ' "X".PadRight(10) gives "X" plus nine blanks, and an unset value
                                ' becomes ten blanks.
                                .PpoRfu = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PpoRfu.PadRight(10), 10).ToCharArray()
                            Else
                                .PpoRfu = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(10), 10).ToCharArray()
                            End If

                            ' The audit id is 8 wide in this layout and 4 wide in the packed one.
                            If PpoAuditId IsNot Nothing Then
                                ' Worked example: "ABCDE" becomes "ABCDE" plus three blanks here.
                                ' In the packed branch, PadRight(4) leaves it five characters
                                ' long, and width 4 in the converter is then its only limit.
                                .PpoAuditId = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PpoAuditId.PadRight(8), 8).ToCharArray()
                            Else
                                .PpoAuditId = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray()
                            End If

                            ' The audit date uses the same converter as PpoDateStart and
                            ' PpoDateEnd in this layout, so all three dates take one form here.
                            .PpoAuditDate = TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(PpoAuditDate).ToCharArray()
                            ' The audit time uses the unsigned conversion with width 8 here,
                            ' whereas the packed layout uses VarToCOMP with 8, 0.
                            .PpoAuditTime = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(PpoAuditTime, 8).ToCharArray()

                            ' The Return is inside the Try, so a failure in sQDBIInt.AsString is
                            ' also reported through the Catch below.
                            Return sQDBIInt.AsString()

                        End With

                    Catch ex As Exception
                        ' The message box is modal and is shown before the rethrow, so the caller
                        ' only receives the exception after someone dismisses the box. Both carry
                        ' the same text.
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>D_PAY_POSITION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        ' Only System.ApplicationException leaves this method. The original
                        ' exception is not attached as InnerException, so its type, message and
                        ' stack trace survive only as text inside the new message.
                        Throw New System.ApplicationException("Error in public AsString.  Class>PERPAY and structure>D_PAY_POSITION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try

                ' Default branch. Any format string other than "QDBI" writes the same members
                ' through sHPInt, using packed numeric converters and narrower id, year and audit
                ' id fields.
                Case Else

                    ' The packed branch has the same shape as the full-width branch: one Try
                    ' around all assignments and the Return, and a Catch that shows a box and then
                    ' rethrows.
                    Try

                        ' Names with a leading dot are fields of sHPInt, and the field order of
                        ' the output is fixed by sHPInt.AsString. Widths here differ from the
                        ' full-width layout for PpoDiSsn, PpoYrNo, PpoAuditId and the two bases.
                        With sHPInt
                            ' Worked example: "7" becomes "7 " here and goes straight to
                            ' VBStrToHPStr. The full-width branch pads it to "7" plus two blanks
                            ' and passes it to InflateString with "0".
                            If PpoDiSsn IsNot Nothing Then
                                ' This field is 2 wide here, against 3 in the full-width layout,
                                ' and it is not passed through InflateString.
                                .PpoDiSsn = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PpoDiSsn.PadRight(2), 2).ToCharArray()
                            Else
                                ' Space(2) must stay equal to the PadRight(2) width in the Then
                                ' branch.
                                .PpoDiSsn = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray()
                            End If
                            ' PpoSsn0 exists only in this layout. It is written with width 1 ahead
                            ' of PpoSsn, which here also takes an extra 0 argument.
                            .PpoSsn0 = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(PpoSsn0, 1).ToCharArray()
                            ' Neither PpoSsn0 nor PpoSsn is tested for Nothing; each goes to the
                            ' converter as it is.
                            .PpoSsn = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(PpoSsn, 9, 0).ToCharArray()

                            ' The year is plain 2-wide text here, with no year converter.
                            If PpoYrNo IsNot Nothing Then
                                ' Worked example: "16" fits width 2 exactly, while "2016" stays
                                ' four characters after PadRight(2) and reaches VBStrToHPStr at
                                ' full length. The full-width branch would pass "2016" to
                                ' VBStrToQDBIYear unchanged.
                                .PpoYrNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PpoYrNo.PadRight(2), 2).ToCharArray()
                            Else
                                ' An unset year becomes two blanks here, against four blanks in
                                ' the full-width branch.
                                .PpoYrNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray()
                            End If
                            ' The sequence numbers and the job code take the same converter and
                            ' widths, 2, 2 and 6, as in the full-width branch.
                            .PpoSeqNo = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(PpoSeqNo, 2).ToCharArray()

                            .PpoPosSeqNo = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(PpoPosSeqNo, 2).ToCharArray()
                            .PpoJobCode = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(PpoJobCode, 6).ToCharArray()
                            ' From here to the step, each text member matches the full-width
                            ' branch call for call, with the same converter and the same width.
                            If PpoContractType IsNot Nothing Then
                                .PpoContractType = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PpoContractType.PadRight(2), 2).ToCharArray()
                            Else
                                .PpoContractType = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray()
                            End If

                            If PpoContractNo IsNot Nothing Then
                                .PpoContractNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PpoContractNo.PadRight(2), 2).ToCharArray()
                            Else
                                .PpoContractNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray()
                            End If

                            If PpoContractRev IsNot Nothing Then
                                .PpoContractRev = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PpoContractRev.PadRight(2), 2).ToCharArray()
                            Else
                                .PpoContractRev = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray()
                            End If

                            If PpoContractEvent IsNot Nothing Then
                                ' "E1" again becomes "E1" plus two blanks, and an unset event
                                ' becomes four blanks.
                                .PpoContractEvent = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PpoContractEvent.PadRight(4), 4).ToCharArray()
                            Else
                                .PpoContractEvent = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray()
                            End If

                            If PpoSched IsNot Nothing Then
                                .PpoSched = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PpoSched.PadRight(2), 2).ToCharArray()
                            Else
                                .PpoSched = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray()
                            End If

                            If PpoRange IsNot Nothing Then
                                .PpoRange = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PpoRange.PadRight(4), 4).ToCharArray()
                            Else
                                .PpoRange = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray()
                            End If

                            If PpoStep IsNot Nothing Then
                                .PpoStep = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PpoStep.PadRight(2), 2).ToCharArray()
                            Else
                                .PpoStep = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray()
                            End If

                            ' Days per year, hours per day and months per year use VarToCOMP,
                            ' while PpoFte and the money fields use VarToCOMP3. Each member keeps
                            ' its own converter and size arguments; the full-width layout uses
                            ' VarToQDBISignedNum for all of them.
                            .PpoDaysYear = TELTANORNetBase.QSSHPNET.VarToCOMP(PpoDaysYear, 4, 2).ToCharArray
                            ' Hours per day and months per year both take 2, 2 here, and days per
                            ' year takes 4, 2, the same pairs the full-width branch uses.
                            .PpoHoursDay = TELTANORNetBase.QSSHPNET.VarToCOMP(PpoHoursDay, 2, 2).ToCharArray
                            .PpoMonthsYear = TELTANORNetBase.QSSHPNET.VarToCOMP(PpoMonthsYear, 2, 2).ToCharArray
                            ' PpoFte keeps the 3, 4 it has in the full-width branch; only the
                            ' converter differs.
                            .PpoFte = TELTANORNetBase.QSSHPNET.VarToCOMP3(PpoFte, 3, 4).ToCharArray

                            ' The calendar, location, unit, class and linkage fields use the same
                            ' widths, 4, 4, 2, 2 and 2, as in the full-width branch.
                            If PpoWorkCalendar IsNot Nothing Then
                                .PpoWorkCalendar = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PpoWorkCalendar.PadRight(4), 4).ToCharArray()
                            Else
                                .PpoWorkCalendar = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray()
                            End If

                            If PpoWorkLocation IsNot Nothing Then
                                .PpoWorkLocation = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PpoWorkLocation.PadRight(4), 4).ToCharArray()
                            Else
                                .PpoWorkLocation = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray()
                            End If

                            If PpoBuNo IsNot Nothing Then
                                .PpoBuNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PpoBuNo.PadRight(2), 2).ToCharArray()
                            Else
                                .PpoBuNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray()
                            End If

                            If PpoClass IsNot Nothing Then
                                .PpoClass = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PpoClass.PadRight(2), 2).ToCharArray()
                            Else
                                .PpoClass = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray()
                            End If

                            If PpoLinkage IsNot Nothing Then
                                .PpoLinkage = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PpoLinkage.PadRight(2), 2).ToCharArray()
                            Else
                                .PpoLinkage = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray()
                            End If

                            ' Dates here go through VBDateToCOMP, in contrast to
                            ' VBDateToHPUnsignedNum in the full-width layout.
                            .PpoDateStart = TELTANORNetBase.QSSHPNET.VBDateToCOMP(PpoDateStart).ToCharArray()
                            ' The start and end dates are passed with no width and no Nothing
                            ' test, as in the full-width branch.
                            .PpoDateEnd = TELTANORNetBase.QSSHPNET.VBDateToCOMP(PpoDateEnd).ToCharArray()
                            ' The size arguments are 5, 2 here, against 7, 2 in the full-width
                            ' layout.
                            .PpoPayBase = TELTANORNetBase.QSSHPNET.VarToCOMP3(PpoPayBase, 5, 2).ToCharArray()
                            ' The retirement base also drops to 5, 2, so a base that the
                            ' full-width branch writes with size 7 is given size 5 here.
                            .PpoRetBase = TELTANORNetBase.QSSHPNET.VarToCOMP3(PpoRetBase, 5, 2).ToCharArray()
                            ' From the bonus amounts on, each numeric member takes the same size
                            ' pair as in the full-width branch.
                            .PpoPayBonus = TELTANORNetBase.QSSHPNET.VarToCOMP3(PpoPayBonus, 5, 2).ToCharArray()
                            .PpoRetBonus = TELTANORNetBase.QSSHPNET.VarToCOMP3(PpoRetBonus, 5, 2).ToCharArray()
                            .PpoPayBonusAddtl = TELTANORNetBase.QSSHPNET.VarToCOMP3(PpoPayBonusAddtl, 5, 2).ToCharArray()
                            .PpoRetBonusAddtl = TELTANORNetBase.QSSHPNET.VarToCOMP3(PpoRetBonusAddtl, 5, 2).ToCharArray()
                            ' The bonus percent keeps 3, 4 here as well.
                            .PpoPayBonusPercent = TELTANORNetBase.QSSHPNET.VarToCOMP3(PpoPayBonusPercent, 3, 4).ToCharArray()
                            .PpoPayBonusPercentAmt = TELTANORNetBase.QSSHPNET.VarToCOMP3(PpoPayBonusPercentAmt, 5, 2).ToCharArray()
                            .PpoRetBonusPercentAmt = TELTANORNetBase.QSSHPNET.VarToCOMP3(PpoRetBonusPercentAmt, 5, 2).ToCharArray()

                            ' The same ten-entry rule applies as in the full-width layout. A short
                            ' or missing PpoBonusCode array throws and ends in the Catch below.
                            If PpoBonusCode(0) IsNot Nothing Then
                                ' Worked example: "AB" becomes "AB" plus four blanks, as in the
                                ' full-width branch. Bonus codes are 6 wide in both layouts.
                                .PpoBonusCode_1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PpoBonusCode(0).PadRight(6), 6).ToCharArray()
                            Else
                                .PpoBonusCode_1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(6), 6).ToCharArray()
                            End If

                            If PpoBonusCode(1) IsNot Nothing Then
                                .PpoBonusCode_2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PpoBonusCode(1).PadRight(6), 6).ToCharArray()
                            Else
                                .PpoBonusCode_2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(6), 6).ToCharArray()
                            End If

                            If PpoBonusCode(2) IsNot Nothing Then
                                .PpoBonusCode_3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PpoBonusCode(2).PadRight(6), 6).ToCharArray()
                            Else
                                .PpoBonusCode_3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(6), 6).ToCharArray()
                            End If

                            If PpoBonusCode(3) IsNot Nothing Then
                                .PpoBonusCode_4 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PpoBonusCode(3).PadRight(6), 6).ToCharArray()
                            Else
                                .PpoBonusCode_4 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(6), 6).ToCharArray()
                            End If

                            If PpoBonusCode(4) IsNot Nothing Then
                                .PpoBonusCode_5 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PpoBonusCode(4).PadRight(6), 6).ToCharArray()
                            Else
                                .PpoBonusCode_5 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(6), 6).ToCharArray()
                            End If

                            If PpoBonusCode(5) IsNot Nothing Then
                                .PpoBonusCode_6 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PpoBonusCode(5).PadRight(6), 6).ToCharArray()
                            Else
                                .PpoBonusCode_6 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(6), 6).ToCharArray()
                            End If

                            ' With an array of exactly six entries, indexes 0 to 5 are written and
                            ' the read of index 6 here throws. Fields _1 to _6 of sHPInt are left
                            ' assigned, but no record is returned.
                            If PpoBonusCode(6) IsNot Nothing Then
                                .PpoBonusCode_7 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PpoBonusCode(6).PadRight(6), 6).ToCharArray()
                            Else
                                .PpoBonusCode_7 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(6), 6).ToCharArray()
                            End If

                            If PpoBonusCode(7) IsNot Nothing Then
                                .PpoBonusCode_8 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PpoBonusCode(7).PadRight(6), 6).ToCharArray()
                            Else
                                .PpoBonusCode_8 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(6), 6).ToCharArray()
                            End If

                            If PpoBonusCode(8) IsNot Nothing Then
                                .PpoBonusCode_9 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PpoBonusCode(8).PadRight(6), 6).ToCharArray()
                            Else
                                .PpoBonusCode_9 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(6), 6).ToCharArray()
                            End If

                            If PpoBonusCode(9) IsNot Nothing Then
                                .PpoBonusCode_10 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PpoBonusCode(9).PadRight(6), 6).ToCharArray()
                            Else
                                ' The Else call at index 9 closes the bonus codes. PpoBonusCode_10
                                ' is the last code field written in this layout, as in the other.
                                .PpoBonusCode_10 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(6), 6).ToCharArray()
                            End If

                            ' PpoBonusPay and PpoBonusRet again need at least ten entries each,
                            ' and their elements are passed to VarToCOMP3 unchecked.
                            .PpoBonusPay_1 = TELTANORNetBase.QSSHPNET.VarToCOMP3(PpoBonusPay(0), 5, 2).ToCharArray()
                            ' Each pay entry at index i fills the PpoBonusPay field numbered i
                            ' plus one. For example, index 4 fills PpoBonusPay_5.
                            .PpoBonusPay_2 = TELTANORNetBase.QSSHPNET.VarToCOMP3(PpoBonusPay(1), 5, 2).ToCharArray()
                            .PpoBonusPay_3 = TELTANORNetBase.QSSHPNET.VarToCOMP3(PpoBonusPay(2), 5, 2).ToCharArray()
                            .PpoBonusPay_4 = TELTANORNetBase.QSSHPNET.VarToCOMP3(PpoBonusPay(3), 5, 2).ToCharArray()
                            .PpoBonusPay_5 = TELTANORNetBase.QSSHPNET.VarToCOMP3(PpoBonusPay(4), 5, 2).ToCharArray()
                            .PpoBonusPay_6 = TELTANORNetBase.QSSHPNET.VarToCOMP3(PpoBonusPay(5), 5, 2).ToCharArray()
                            .PpoBonusPay_7 = TELTANORNetBase.QSSHPNET.VarToCOMP3(PpoBonusPay(6), 5, 2).ToCharArray()
                            .PpoBonusPay_8 = TELTANORNetBase.QSSHPNET.VarToCOMP3(PpoBonusPay(7), 5, 2).ToCharArray()
                            .PpoBonusPay_9 = TELTANORNetBase.QSSHPNET.VarToCOMP3(PpoBonusPay(8), 5, 2).ToCharArray()
                            .PpoBonusPay_10 = TELTANORNetBase.QSSHPNET.VarToCOMP3(PpoBonusPay(9), 5, 2).ToCharArray()
                            ' The retirement entries use the same 5, 2 pair as the pay entries, so
                            ' PpoBonusRet(0) and PpoBonusPay(0) are converted alike.
                            .PpoBonusRet_1 = TELTANORNetBase.QSSHPNET.VarToCOMP3(PpoBonusRet(0), 5, 2).ToCharArray()
                            .PpoBonusRet_2 = TELTANORNetBase.QSSHPNET.VarToCOMP3(PpoBonusRet(1), 5, 2).ToCharArray()
                            .PpoBonusRet_3 = TELTANORNetBase.QSSHPNET.VarToCOMP3(PpoBonusRet(2), 5, 2).ToCharArray()
                            .PpoBonusRet_4 = TELTANORNetBase.QSSHPNET.VarToCOMP3(PpoBonusRet(3), 5, 2).ToCharArray()
                            .PpoBonusRet_5 = TELTANORNetBase.QSSHPNET.VarToCOMP3(PpoBonusRet(4), 5, 2).ToCharArray()
                            .PpoBonusRet_6 = TELTANORNetBase.QSSHPNET.VarToCOMP3(PpoBonusRet(5), 5, 2).ToCharArray()
                            .PpoBonusRet_7 = TELTANORNetBase.QSSHPNET.VarToCOMP3(PpoBonusRet(6), 5, 2).ToCharArray()
                            .PpoBonusRet_8 = TELTANORNetBase.QSSHPNET.VarToCOMP3(PpoBonusRet(7), 5, 2).ToCharArray()
                            .PpoBonusRet_9 = TELTANORNetBase.QSSHPNET.VarToCOMP3(PpoBonusRet(8), 5, 2).ToCharArray()
                            ' The read of index 9 makes a ten-entry PpoBonusRet array necessary
                            ' here too. A shorter array throws after all the pay entries are
                            ' already set.
                            .PpoBonusRet_10 = TELTANORNetBase.QSSHPNET.VarToCOMP3(PpoBonusRet(9), 5, 2).ToCharArray()

                            ' The four 1-wide flags follow the same rule as in the full-width
                            ' branch: "Y" passes unchanged, and an unset flag becomes one blank.
                            If PpoActive IsNot Nothing Then
                                .PpoActive = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PpoActive.PadRight(1), 1).ToCharArray()
                            Else
                                .PpoActive = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray()
                            End If

                            If PpoPayBaseOver IsNot Nothing Then
                                .PpoPayBaseOver = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PpoPayBaseOver.PadRight(1), 1).ToCharArray()
                            Else
                                .PpoPayBaseOver = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray()
                            End If

                            If PpoRetBaseOver IsNot Nothing Then
                                .PpoRetBaseOver = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PpoRetBaseOver.PadRight(1), 1).ToCharArray()
                            Else
                                .PpoRetBaseOver = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray()
                            End If

                            If PpoManualCompute IsNot Nothing Then
                                .PpoManualCompute = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PpoManualCompute.PadRight(1), 1).ToCharArray()
                            Else
                                .PpoManualCompute = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray()
                            End If

                            If PpoRfuFlags IsNot Nothing Then
                                ' PpoRfuFlags keeps width 16 here, so "AB" becomes "AB" plus
                                ' fourteen blanks.
                                .PpoRfuFlags = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PpoRfuFlags.PadRight(16), 16).ToCharArray()
                            Else
                                .PpoRfuFlags = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(16), 16).ToCharArray()
                            End If

                            ' Both rates use VarToCOMP3 with 5, 2, the same pair they have in the
                            ' full-width branch.
                            .PpoRateHr = TELTANORNetBase.QSSHPNET.VarToCOMP3(PpoRateHr, 5, 2).ToCharArray()
                            .PpoRateDa = TELTANORNetBase.QSSHPNET.VarToCOMP3(PpoRateDa, 5, 2).ToCharArray()
                            .PpoPositNoDoNotUse = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(PpoPositNoDoNotUse, 6).ToCharArray()

                            ' PpoBonusRateType needs indexes 0 to 9, each 1 wide.
                            If PpoBonusRateType(0) IsNot Nothing Then
                                ' A rate type of "" becomes one blank after PadRight(1), the same
                                ' as the Space(1) in the Else call.
                                .PpoBonusRateType_1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PpoBonusRateType(0).PadRight(1), 1).ToCharArray()
                            Else
                                .PpoBonusRateType_1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray()
                            End If

                            If PpoBonusRateType(1) IsNot Nothing Then
                                .PpoBonusRateType_2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PpoBonusRateType(1).PadRight(1), 1).ToCharArray()
                            Else
                                .PpoBonusRateType_2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray()
                            End If

                            If PpoBonusRateType(2) IsNot Nothing Then
                                .PpoBonusRateType_3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PpoBonusRateType(2).PadRight(1), 1).ToCharArray()
                            Else
                                .PpoBonusRateType_3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray()
                            End If

                            If PpoBonusRateType(3) IsNot Nothing Then
                                .PpoBonusRateType_4 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PpoBonusRateType(3).PadRight(1), 1).ToCharArray()
                            Else
                                .PpoBonusRateType_4 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray()
                            End If

                            If PpoBonusRateType(4) IsNot Nothing Then
                                .PpoBonusRateType_5 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PpoBonusRateType(4).PadRight(1), 1).ToCharArray()
                            Else
                                .PpoBonusRateType_5 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray()
                            End If

                            If PpoBonusRateType(5) IsNot Nothing Then
                                .PpoBonusRateType_6 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PpoBonusRateType(5).PadRight(1), 1).ToCharArray()
                            Else
                                .PpoBonusRateType_6 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray()
                            End If

                            If PpoBonusRateType(6) IsNot Nothing Then
                                .PpoBonusRateType_7 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PpoBonusRateType(6).PadRight(1), 1).ToCharArray()
                            Else
                                .PpoBonusRateType_7 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray()
                            End If

                            If PpoBonusRateType(7) IsNot Nothing Then
                                .PpoBonusRateType_8 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PpoBonusRateType(7).PadRight(1), 1).ToCharArray()
                            Else
                                .PpoBonusRateType_8 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray()
                            End If

                            If PpoBonusRateType(8) IsNot Nothing Then
                                .PpoBonusRateType_9 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PpoBonusRateType(8).PadRight(1), 1).ToCharArray()
                            Else
                                .PpoBonusRateType_9 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray()
                            End If

                            ' The last rate type read is index 9. A nine-entry array throws here,
                            ' and the Catch reports it.
                            If PpoBonusRateType(9) IsNot Nothing Then
                                .PpoBonusRateType_10 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PpoBonusRateType(9).PadRight(1), 1).ToCharArray()
                            Else
                                .PpoBonusRateType_10 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray()
                            End If

                            ' PpoFteCode needs indexes 0 to 7. Entries past index 7 are ignored.
                            If PpoFteCode(0) IsNot Nothing Then
                                ' FTE codes need only eight entries, fewer than the ten of the
                                ' other arrays. Field _1 reads index 0.
                                .PpoFteCode_1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PpoFteCode(0).PadRight(1), 1).ToCharArray()
                            Else
                                .PpoFteCode_1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray()
                            End If

                            If PpoFteCode(1) IsNot Nothing Then
                                .PpoFteCode_2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PpoFteCode(1).PadRight(1), 1).ToCharArray()
                            Else
                                .PpoFteCode_2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray()
                            End If

                            If PpoFteCode(2) IsNot Nothing Then
                                .PpoFteCode_3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PpoFteCode(2).PadRight(1), 1).ToCharArray()
                            Else
                                .PpoFteCode_3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray()
                            End If

                            If PpoFteCode(3) IsNot Nothing Then
                                .PpoFteCode_4 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PpoFteCode(3).PadRight(1), 1).ToCharArray()
                            Else
                                .PpoFteCode_4 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray()
                            End If

                            If PpoFteCode(4) IsNot Nothing Then
                                .PpoFteCode_5 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PpoFteCode(4).PadRight(1), 1).ToCharArray()
                            Else
                                .PpoFteCode_5 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray()
                            End If

                            If PpoFteCode(5) IsNot Nothing Then
                                .PpoFteCode_6 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PpoFteCode(5).PadRight(1), 1).ToCharArray()
                            Else
                                .PpoFteCode_6 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray()
                            End If

                            If PpoFteCode(6) IsNot Nothing Then
                                .PpoFteCode_7 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PpoFteCode(6).PadRight(1), 1).ToCharArray()
                            Else
                                .PpoFteCode_7 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray()
                            End If

                            If PpoFteCode(7) IsNot Nothing Then
                                ' Index 7 fills PpoFteCode_8, the last FTE field in this layout.
                                .PpoFteCode_8 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PpoFteCode(7).PadRight(1), 1).ToCharArray()
                            Else
                                .PpoFteCode_8 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray()
                            End If

                            ' The cell type stays 2 wide here, matching the full-width branch.
                            If PpoCellType IsNot Nothing Then
                                .PpoCellType = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PpoCellType.PadRight(2), 2).ToCharArray()
                            Else
                                .PpoCellType = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray()
                            End If

                            ' PpoCellValue takes the largest size arguments, 9, 2, in both
                            ' layouts.
                            .PpoCellValue = TELTANORNetBase.QSSHPNET.VarToCOMP3(PpoCellValue, 9, 2).ToCharArray()

                            If PpoRfu IsNot Nothing Then
                                ' PpoRfu keeps width 10, so "X" becomes "X" plus nine blanks.
                                .PpoRfu = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PpoRfu.PadRight(10), 10).ToCharArray()
                            Else
                                .PpoRfu = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(10), 10).ToCharArray()
                            End If

                            ' The audit id is 4 wide here, half its width in the full-width
                            ' layout.
                            If PpoAuditId IsNot Nothing Then
                                ' Worked example: "ABCD" fits exactly, and "AB" becomes "AB" plus
                                ' two blanks. An unset id becomes four blanks, not the eight of
                                ' the full-width branch.
                                .PpoAuditId = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PpoAuditId.PadRight(4), 4).ToCharArray()
                            Else
                                .PpoAuditId = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray()
                            End If

                            ' The audit date uses VBDateToCOMP, like the start and end dates in
                            ' this branch, so all three dates share one converter here.
                            .PpoAuditDate = TELTANORNetBase.QSSHPNET.VBDateToCOMP(PpoAuditDate).ToCharArray()
                            ' The audit time goes through VarToCOMP with 8, 0, not through the
                            ' unsigned text conversion used in the full-width layout.
                            .PpoAuditTime = TELTANORNetBase.QSSHPNET.VarToCOMP(PpoAuditTime, 8, 0).ToCharArray()

                            ' The Return is inside the Try, so a failure in sHPInt.AsString is
                            ' reported through the Catch below.
                            Return sHPInt.AsString()

                        End With

                    Catch ex As Exception
                        ' The text here is the same as in the full-width branch, so the message
                        ' alone does not tell which layout failed.
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>D_PAY_POSITION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        ' The message text is built twice in each branch, once for the box and
                        ' once for the exception. A change of wording has to be made in all four
                        ' strings to keep them equal.
                        Throw New System.ApplicationException("Error in public AsString.  Class>PERPAY and structure>D_PAY_POSITION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try

            End Select

        End Function

    End Structure

End Class
