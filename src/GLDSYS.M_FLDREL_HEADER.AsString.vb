Partial Public Class GLDSYS

    Partial Public Structure M_FLDREL_HEADER
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever


        ''' <summary>
        ''' Builds the fixed-width record text for this header in one of two layouts, chosen by
        ''' DataFormatString. "QDBI", in any letter case and with any surrounding blanks,
        ''' selects the sQDBIInt layout. Every other value, including an empty or null one,
        ''' selects the sHPInt layout. The layouts differ in three ways: the fiscal-year width
        ''' (4 against 2), the audit id width (8 against 4), and the converters used for the
        ''' audit date and time. The method either returns the complete text or throws; it never
        ''' returns a partly built string.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString

            ' Set only on the last line of each With block. Every failure path throws before
            ' the return, so the method returns this value only when that line has run.
            Dim teltanorNETSTR As String
            ' The comparison ignores letter case and leading or trailing blanks, so " qdbi "
            ' selects the QDBI layout. A null argument compares as an empty string in Visual
            ' Basic, so it does not equal "QDBI" and falls through to the sHPInt branch
            ' instead of failing.
            Dim DataFormatStringTrimmed As String = Trim(UCase(DataFormatString))
            ' True only for the QDBI spelling. This branch rewrites sQDBIInt and leaves sHPInt
            ' untouched, and the Else branch does the reverse. Both branches read the same fields
            ' of this structure, so one call with "QDBI" and one with anything else produce both
            ' layouts from one set of values. Each record member keeps whatever the last call for
            ' its own layout left there.
            If DataFormatStringTrimmed = "QDBI" Then
                ' The Try covers every field conversion and the final AsString call. An
                ' exception from any helper, or from an array index, ends in the same message
                ' box and ApplicationException.
                Try
                    ' The converted values are written into the member sQDBIInt itself and
                    ' remain there after the call. If a conversion throws partway, the fields
                    ' already assigned hold the new values and the rest keep whatever they
                    ' held before.
                    With sQDBIInt
                        ' Inside the With block, a name with a leading dot is a member of
                        ' sQDBIInt, and a bare name such as FldrelHId is this structure's own
                        ' field, so each pair of lines copies an outer value into the inner
                        ' record. Because M_FLDREL_HEADER is a structure, these writes change the
                        ' instance the call runs on. A call through an IMasterfileRetriever
                        ' variable holding a boxed copy changes that copy, not the variable it was
                        ' taken from.
                        If FldrelHId IsNot Nothing Then
                            ' PadRight only lengthens. "AB12" becomes "AB12" followed by eight
                            ' blanks, 12 characters in all. A value longer than 12 characters
                            ' is passed on at its full length, so only the width argument of
                            ' VBStrToHPStr limits it.
                            .FldrelHId = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHId.PadRight(12), 12)
                        Else
                            ' A null id is written as 12 blanks, the same result an empty
                            ' string gives after PadRight. The record therefore cannot tell
                            ' null from empty here, and the same holds for every string field
                            ' below.
                            .FldrelHId = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(12), 12)
                        End If

                        ' Tests this structure's FldrelHName, not the one on sQDBIInt. The inner
                        ' member of the same name is only ever written in this method, so whatever
                        ' an earlier call left there has no effect on the new value.
                        If FldrelHName IsNot Nothing Then
                            ' Same padding rule with a width of 30; a 5-character name gets 25
                            ' trailing blanks.
                            .FldrelHName = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHName.PadRight(30), 30)
                        Else
                            ' Space(30) already matches the width argument, so on this path
                            ' VBStrToHPStr receives a string of exactly its requested length. Only
                            ' the non-null path can hand it a longer one.
                            .FldrelHName = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(30), 30)
                        End If

                        ' A one-character year "7" becomes "7" plus three blanks. A six-character
                        ' value passes PadRight unchanged and reaches VBStrToHPStr at length 6, so
                        ' the width argument 4 is the only limit applied to it.
                        If FldrelHFy IsNot Nothing Then
                            ' The QDBI layout keeps 4 characters of fiscal year, while the
                            ' sHPInt branch keeps only 2. A value such as "A1" is written here
                            ' as "A1" plus two blanks.
                            .FldrelHFy = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHFy.PadRight(4), 4)
                        Else
                            ' A null year is four blanks in this layout and two in the sHPInt
                            ' layout, so the same empty source field gives blank runs of different
                            ' lengths depending on DataFormatString.
                            .FldrelHFy = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If

                        ' Unlike DataFormatString, this value is neither trimmed nor upper-cased.
                        ' So "y" and "Y" reach the record as different characters, and a value "
                        ' Y" with a leading blank arrives at length 2.
                        If FldrelHRuleType IsNot Nothing Then
                            ' One-character field. PadRight(1) turns an empty string into a
                            ' single blank and leaves a longer string unchanged, for
                            ' VBStrToHPStr to handle at width 1.
                            .FldrelHRuleType = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHRuleType.PadRight(1), 1)
                        Else
                            ' Space(1) and the width 1 agree, so the null path never passes
                            ' VBStrToHPStr more characters than the field holds.
                            .FldrelHRuleType = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        ' The flag's content is not checked. Whatever the source holds, one
                        ' character or several, is what VBStrToHPStr receives, padded to at least
                        ' one character.
                        If FldrelHEnabledFlag IsNot Nothing Then
                            ' Same one-character rule as the rule type above.
                            .FldrelHEnabledFlag = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHEnabledFlag.PadRight(1), 1)
                        Else
                            .FldrelHEnabledFlag = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        ' FldrelHFieldId is read at indexes 0 to 5 and written to
                        ' FldrelHFieldId_1 to FldrelHFieldId_6, so index n lands in field n+1.
                        ' The array must exist and hold at least six entries. A null array or
                        ' a shorter one throws inside the Try and surfaces as the
                        ' ApplicationException below. Each entry is padded to 4 characters, so
                        ' "7" is written as "7" with three blanks.
                        If FldrelHFieldId(0) IsNot Nothing Then
                            ' Entry 0 feeds field 1. With ids {"10", Nothing, "3", ...}, field 1
                            ' gets "10" plus two blanks, field 2 gets four blanks from the Else
                            ' path, and field 3 gets "3" plus three blanks.
                            .FldrelHFieldId_1 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHFieldId(0).PadRight(4), 4)
                        Else
                            ' A null entry blanks only its own field. Each index is tested on its
                            ' own, so gaps in the array do not shift later ids into earlier
                            ' fields.
                            .FldrelHFieldId_1 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If

                        ' With a one-entry array, the read of index 1 in this test throws. By then
                        ' FldrelHFieldId_1 and every field above it in sQDBIInt have already been
                        ' overwritten, while the later ids, all flags and the audit fields keep
                        ' their earlier values.
                        If FldrelHFieldId(1) IsNot Nothing Then
                            ' Entry 1 feeds field 2. A null or short value here changes only this
                            ' field; fields 1 and 3 are filled from their own entries.
                            .FldrelHFieldId_2 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHFieldId(1).PadRight(4), 4)
                        Else
                            .FldrelHFieldId_2 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If

                        ' Index 2 goes into field 3. An array of exactly three entries (upper
                        ' bound 2) gets through this pair and fails at the test for index 3.
                        If FldrelHFieldId(2) IsNot Nothing Then
                            .FldrelHFieldId_3 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHFieldId(2).PadRight(4), 4)
                        Else
                            .FldrelHFieldId_3 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If

                        If FldrelHFieldId(3) IsNot Nothing Then
                            ' Index 3 goes into field 4 with the same 4-character padding. An id
                            ' "12345" is passed at length 5, and fitting it to 4 is left to
                            ' VBStrToHPStr.
                            .FldrelHFieldId_4 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHFieldId(3).PadRight(4), 4)
                        Else
                            .FldrelHFieldId_4 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If

                        ' Index 4 goes into field 5. An array of five entries stops at the next
                        ' test, so FldrelHFieldId_6 and everything after it keep the values they
                        ' held before the call.
                        If FldrelHFieldId(4) IsNot Nothing Then
                            .FldrelHFieldId_5 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHFieldId(4).PadRight(4), 4)
                        Else
                            .FldrelHFieldId_5 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If

                        ' Index 5 is the last id read. An array declared as x(5), with six
                        ' entries, is the smallest that passes, and entries past index 5 are never
                        ' copied.
                        If FldrelHFieldId(5) IsNot Nothing Then
                            .FldrelHFieldId_6 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHFieldId(5).PadRight(4), 4)
                        Else
                            ' If all six ids are null, the six Else paths together supply 24
                            ' blanks, 4 per field.
                            .FldrelHFieldId_6 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If

                        ' The hundred distribution flags FldrelHDist(0) to FldrelHDist(99) map
                        ' one to one onto FldrelHDist_1 to FldrelHDist_100, each one character
                        ' wide. The array needs at least 100 entries. With fewer, the first
                        ' missing index throws and none of the later flags, audit fields or
                        ' the result are set. A null entry becomes a single blank.
                        If FldrelHDist(0) IsNot Nothing Then
                            ' The flag's content is not checked: "Y", "N" or any other character
                            ' passes through as given, and an empty string becomes one blank
                            ' through PadRight(1).
                            .FldrelHDist_1 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(0).PadRight(1), 1)
                        Else
                            ' A null first flag gives a single blank in FldrelHDist_1. Later flags
                            ' are tested independently and are not affected.
                            .FldrelHDist_1 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        ' Index 1 goes into FldrelHDist_2. In every pair the field number is the
                        ' index plus one, so the source of FldrelHDist_k is FldrelHDist(k - 1).
                        If FldrelHDist(1) IsNot Nothing Then
                            .FldrelHDist_2 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(1).PadRight(1), 1)
                        Else
                            .FldrelHDist_2 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(2) IsNot Nothing Then
                            .FldrelHDist_3 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(2).PadRight(1), 1)
                        Else
                            .FldrelHDist_3 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(3) IsNot Nothing Then
                            .FldrelHDist_4 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(3).PadRight(1), 1)
                        Else
                            .FldrelHDist_4 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(4) IsNot Nothing Then
                            .FldrelHDist_5 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(4).PadRight(1), 1)
                        Else
                            .FldrelHDist_5 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(5) IsNot Nothing Then
                            .FldrelHDist_6 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(5).PadRight(1), 1)
                        Else
                            .FldrelHDist_6 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(6) IsNot Nothing Then
                            .FldrelHDist_7 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(6).PadRight(1), 1)
                        Else
                            .FldrelHDist_7 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(7) IsNot Nothing Then
                            .FldrelHDist_8 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(7).PadRight(1), 1)
                        Else
                            .FldrelHDist_8 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(8) IsNot Nothing Then
                            .FldrelHDist_9 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(8).PadRight(1), 1)
                        Else
                            .FldrelHDist_9 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        ' Index 9 goes into FldrelHDist_10. An array declared x(9) has ten
                        ' entries: it passes this pair, then throws at the test for index 10,
                        ' leaving FldrelHDist_11 to FldrelHDist_100 and the audit fields as they
                        ' were.
                        If FldrelHDist(9) IsNot Nothing Then
                            .FldrelHDist_10 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(9).PadRight(1), 1)
                        Else
                            .FldrelHDist_10 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(10) IsNot Nothing Then
                            .FldrelHDist_11 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(10).PadRight(1), 1)
                        Else
                            .FldrelHDist_11 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(11) IsNot Nothing Then
                            .FldrelHDist_12 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(11).PadRight(1), 1)
                        Else
                            .FldrelHDist_12 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(12) IsNot Nothing Then
                            .FldrelHDist_13 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(12).PadRight(1), 1)
                        Else
                            .FldrelHDist_13 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(13) IsNot Nothing Then
                            .FldrelHDist_14 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(13).PadRight(1), 1)
                        Else
                            .FldrelHDist_14 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(14) IsNot Nothing Then
                            .FldrelHDist_15 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(14).PadRight(1), 1)
                        Else
                            .FldrelHDist_15 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(15) IsNot Nothing Then
                            .FldrelHDist_16 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(15).PadRight(1), 1)
                        Else
                            .FldrelHDist_16 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(16) IsNot Nothing Then
                            .FldrelHDist_17 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(16).PadRight(1), 1)
                        Else
                            .FldrelHDist_17 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(17) IsNot Nothing Then
                            .FldrelHDist_18 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(17).PadRight(1), 1)
                        Else
                            .FldrelHDist_18 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(18) IsNot Nothing Then
                            .FldrelHDist_19 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(18).PadRight(1), 1)
                        Else
                            .FldrelHDist_19 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        ' Index 19 goes into FldrelHDist_20, so the first 20 flags are set once
                        ' this pair completes.
                        If FldrelHDist(19) IsNot Nothing Then
                            .FldrelHDist_20 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(19).PadRight(1), 1)
                        Else
                            .FldrelHDist_20 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(20) IsNot Nothing Then
                            .FldrelHDist_21 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(20).PadRight(1), 1)
                        Else
                            .FldrelHDist_21 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(21) IsNot Nothing Then
                            .FldrelHDist_22 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(21).PadRight(1), 1)
                        Else
                            .FldrelHDist_22 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(22) IsNot Nothing Then
                            .FldrelHDist_23 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(22).PadRight(1), 1)
                        Else
                            .FldrelHDist_23 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(23) IsNot Nothing Then
                            .FldrelHDist_24 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(23).PadRight(1), 1)
                        Else
                            .FldrelHDist_24 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(24) IsNot Nothing Then
                            .FldrelHDist_25 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(24).PadRight(1), 1)
                        Else
                            .FldrelHDist_25 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(25) IsNot Nothing Then
                            .FldrelHDist_26 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(25).PadRight(1), 1)
                        Else
                            .FldrelHDist_26 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(26) IsNot Nothing Then
                            .FldrelHDist_27 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(26).PadRight(1), 1)
                        Else
                            .FldrelHDist_27 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(27) IsNot Nothing Then
                            .FldrelHDist_28 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(27).PadRight(1), 1)
                        Else
                            .FldrelHDist_28 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(28) IsNot Nothing Then
                            .FldrelHDist_29 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(28).PadRight(1), 1)
                        Else
                            .FldrelHDist_29 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(29) IsNot Nothing Then
                            .FldrelHDist_30 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(29).PadRight(1), 1)
                        Else
                            .FldrelHDist_30 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(30) IsNot Nothing Then
                            .FldrelHDist_31 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(30).PadRight(1), 1)
                        Else
                            .FldrelHDist_31 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(31) IsNot Nothing Then
                            .FldrelHDist_32 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(31).PadRight(1), 1)
                        Else
                            .FldrelHDist_32 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(32) IsNot Nothing Then
                            .FldrelHDist_33 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(32).PadRight(1), 1)
                        Else
                            .FldrelHDist_33 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(33) IsNot Nothing Then
                            .FldrelHDist_34 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(33).PadRight(1), 1)
                        Else
                            .FldrelHDist_34 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(34) IsNot Nothing Then
                            .FldrelHDist_35 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(34).PadRight(1), 1)
                        Else
                            .FldrelHDist_35 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(35) IsNot Nothing Then
                            .FldrelHDist_36 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(35).PadRight(1), 1)
                        Else
                            .FldrelHDist_36 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(36) IsNot Nothing Then
                            .FldrelHDist_37 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(36).PadRight(1), 1)
                        Else
                            .FldrelHDist_37 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(37) IsNot Nothing Then
                            .FldrelHDist_38 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(37).PadRight(1), 1)
                        Else
                            .FldrelHDist_38 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(38) IsNot Nothing Then
                            .FldrelHDist_39 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(38).PadRight(1), 1)
                        Else
                            .FldrelHDist_39 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(39) IsNot Nothing Then
                            .FldrelHDist_40 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(39).PadRight(1), 1)
                        Else
                            .FldrelHDist_40 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(40) IsNot Nothing Then
                            .FldrelHDist_41 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(40).PadRight(1), 1)
                        Else
                            .FldrelHDist_41 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(41) IsNot Nothing Then
                            .FldrelHDist_42 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(41).PadRight(1), 1)
                        Else
                            .FldrelHDist_42 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(42) IsNot Nothing Then
                            .FldrelHDist_43 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(42).PadRight(1), 1)
                        Else
                            .FldrelHDist_43 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(43) IsNot Nothing Then
                            .FldrelHDist_44 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(43).PadRight(1), 1)
                        Else
                            .FldrelHDist_44 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(44) IsNot Nothing Then
                            .FldrelHDist_45 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(44).PadRight(1), 1)
                        Else
                            .FldrelHDist_45 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(45) IsNot Nothing Then
                            .FldrelHDist_46 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(45).PadRight(1), 1)
                        Else
                            .FldrelHDist_46 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(46) IsNot Nothing Then
                            .FldrelHDist_47 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(46).PadRight(1), 1)
                        Else
                            .FldrelHDist_47 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(47) IsNot Nothing Then
                            .FldrelHDist_48 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(47).PadRight(1), 1)
                        Else
                            .FldrelHDist_48 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(48) IsNot Nothing Then
                            .FldrelHDist_49 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(48).PadRight(1), 1)
                        Else
                            .FldrelHDist_49 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        ' Index 49 goes into FldrelHDist_50, the midpoint. An array of 50 entries
                        ' fills exactly the first half of the flags before the read of index 50
                        ' throws.
                        If FldrelHDist(49) IsNot Nothing Then
                            .FldrelHDist_50 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(49).PadRight(1), 1)
                        Else
                            .FldrelHDist_50 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        ' Index 50 goes into FldrelHDist_51, the first flag of the second half. An
                        ' array shorter than 51 entries never reaches this line.
                        If FldrelHDist(50) IsNot Nothing Then
                            .FldrelHDist_51 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(50).PadRight(1), 1)
                        Else
                            .FldrelHDist_51 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(51) IsNot Nothing Then
                            .FldrelHDist_52 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(51).PadRight(1), 1)
                        Else
                            .FldrelHDist_52 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(52) IsNot Nothing Then
                            .FldrelHDist_53 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(52).PadRight(1), 1)
                        Else
                            .FldrelHDist_53 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(53) IsNot Nothing Then
                            .FldrelHDist_54 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(53).PadRight(1), 1)
                        Else
                            .FldrelHDist_54 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(54) IsNot Nothing Then
                            .FldrelHDist_55 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(54).PadRight(1), 1)
                        Else
                            .FldrelHDist_55 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(55) IsNot Nothing Then
                            .FldrelHDist_56 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(55).PadRight(1), 1)
                        Else
                            .FldrelHDist_56 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(56) IsNot Nothing Then
                            .FldrelHDist_57 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(56).PadRight(1), 1)
                        Else
                            .FldrelHDist_57 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(57) IsNot Nothing Then
                            .FldrelHDist_58 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(57).PadRight(1), 1)
                        Else
                            .FldrelHDist_58 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(58) IsNot Nothing Then
                            .FldrelHDist_59 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(58).PadRight(1), 1)
                        Else
                            .FldrelHDist_59 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(59) IsNot Nothing Then
                            .FldrelHDist_60 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(59).PadRight(1), 1)
                        Else
                            .FldrelHDist_60 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(60) IsNot Nothing Then
                            .FldrelHDist_61 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(60).PadRight(1), 1)
                        Else
                            .FldrelHDist_61 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(61) IsNot Nothing Then
                            .FldrelHDist_62 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(61).PadRight(1), 1)
                        Else
                            .FldrelHDist_62 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(62) IsNot Nothing Then
                            .FldrelHDist_63 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(62).PadRight(1), 1)
                        Else
                            .FldrelHDist_63 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(63) IsNot Nothing Then
                            .FldrelHDist_64 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(63).PadRight(1), 1)
                        Else
                            .FldrelHDist_64 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(64) IsNot Nothing Then
                            .FldrelHDist_65 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(64).PadRight(1), 1)
                        Else
                            .FldrelHDist_65 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(65) IsNot Nothing Then
                            .FldrelHDist_66 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(65).PadRight(1), 1)
                        Else
                            .FldrelHDist_66 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(66) IsNot Nothing Then
                            .FldrelHDist_67 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(66).PadRight(1), 1)
                        Else
                            .FldrelHDist_67 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(67) IsNot Nothing Then
                            .FldrelHDist_68 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(67).PadRight(1), 1)
                        Else
                            .FldrelHDist_68 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(68) IsNot Nothing Then
                            .FldrelHDist_69 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(68).PadRight(1), 1)
                        Else
                            .FldrelHDist_69 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        ' Index 69 goes into FldrelHDist_70. The flags are copied in index order,
                        ' so a failure at a missing index k leaves FldrelHDist_1 to FldrelHDist_k
                        ' new and the rest old; here k would be 70 if index 70 is missing.
                        If FldrelHDist(69) IsNot Nothing Then
                            .FldrelHDist_70 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(69).PadRight(1), 1)
                        Else
                            .FldrelHDist_70 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(70) IsNot Nothing Then
                            .FldrelHDist_71 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(70).PadRight(1), 1)
                        Else
                            .FldrelHDist_71 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(71) IsNot Nothing Then
                            .FldrelHDist_72 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(71).PadRight(1), 1)
                        Else
                            .FldrelHDist_72 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(72) IsNot Nothing Then
                            .FldrelHDist_73 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(72).PadRight(1), 1)
                        Else
                            .FldrelHDist_73 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(73) IsNot Nothing Then
                            .FldrelHDist_74 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(73).PadRight(1), 1)
                        Else
                            .FldrelHDist_74 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(74) IsNot Nothing Then
                            .FldrelHDist_75 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(74).PadRight(1), 1)
                        Else
                            .FldrelHDist_75 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(75) IsNot Nothing Then
                            .FldrelHDist_76 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(75).PadRight(1), 1)
                        Else
                            .FldrelHDist_76 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(76) IsNot Nothing Then
                            .FldrelHDist_77 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(76).PadRight(1), 1)
                        Else
                            .FldrelHDist_77 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(77) IsNot Nothing Then
                            .FldrelHDist_78 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(77).PadRight(1), 1)
                        Else
                            .FldrelHDist_78 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(78) IsNot Nothing Then
                            .FldrelHDist_79 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(78).PadRight(1), 1)
                        Else
                            .FldrelHDist_79 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        ' Index 79 goes into FldrelHDist_80, so four fifths of the flags are
                        ' written by the end of this pair.
                        If FldrelHDist(79) IsNot Nothing Then
                            .FldrelHDist_80 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(79).PadRight(1), 1)
                        Else
                            .FldrelHDist_80 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(80) IsNot Nothing Then
                            .FldrelHDist_81 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(80).PadRight(1), 1)
                        Else
                            .FldrelHDist_81 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(81) IsNot Nothing Then
                            .FldrelHDist_82 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(81).PadRight(1), 1)
                        Else
                            .FldrelHDist_82 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(82) IsNot Nothing Then
                            .FldrelHDist_83 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(82).PadRight(1), 1)
                        Else
                            .FldrelHDist_83 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(83) IsNot Nothing Then
                            .FldrelHDist_84 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(83).PadRight(1), 1)
                        Else
                            .FldrelHDist_84 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(84) IsNot Nothing Then
                            .FldrelHDist_85 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(84).PadRight(1), 1)
                        Else
                            .FldrelHDist_85 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(85) IsNot Nothing Then
                            .FldrelHDist_86 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(85).PadRight(1), 1)
                        Else
                            .FldrelHDist_86 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(86) IsNot Nothing Then
                            .FldrelHDist_87 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(86).PadRight(1), 1)
                        Else
                            .FldrelHDist_87 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(87) IsNot Nothing Then
                            .FldrelHDist_88 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(87).PadRight(1), 1)
                        Else
                            .FldrelHDist_88 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(88) IsNot Nothing Then
                            .FldrelHDist_89 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(88).PadRight(1), 1)
                        Else
                            .FldrelHDist_89 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        ' Index 89 goes into FldrelHDist_90. An array of 90 entries fails at the
                        ' next test. The catch then reports the original exception's text with no
                        ' field name added, so the message alone does not say which flag was
                        ' missing.
                        If FldrelHDist(89) IsNot Nothing Then
                            .FldrelHDist_90 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(89).PadRight(1), 1)
                        Else
                            .FldrelHDist_90 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(90) IsNot Nothing Then
                            .FldrelHDist_91 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(90).PadRight(1), 1)
                        Else
                            .FldrelHDist_91 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(91) IsNot Nothing Then
                            .FldrelHDist_92 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(91).PadRight(1), 1)
                        Else
                            .FldrelHDist_92 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(92) IsNot Nothing Then
                            .FldrelHDist_93 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(92).PadRight(1), 1)
                        Else
                            .FldrelHDist_93 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(93) IsNot Nothing Then
                            .FldrelHDist_94 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(93).PadRight(1), 1)
                        Else
                            .FldrelHDist_94 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(94) IsNot Nothing Then
                            .FldrelHDist_95 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(94).PadRight(1), 1)
                        Else
                            .FldrelHDist_95 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(95) IsNot Nothing Then
                            .FldrelHDist_96 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(95).PadRight(1), 1)
                        Else
                            .FldrelHDist_96 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(96) IsNot Nothing Then
                            .FldrelHDist_97 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(96).PadRight(1), 1)
                        Else
                            .FldrelHDist_97 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(97) IsNot Nothing Then
                            .FldrelHDist_98 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(97).PadRight(1), 1)
                        Else
                            .FldrelHDist_98 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(98) IsNot Nothing Then
                            ' Index 98 goes into FldrelHDist_99. An array of 99 entries (upper
                            ' bound 98) passes here and fails only at the final flag, so every
                            ' flag but the last has already been rewritten when the exception is
                            ' caught.
                            .FldrelHDist_99 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(98).PadRight(1), 1)
                        Else
                            .FldrelHDist_99 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        ' Last flag read. Entries past index 99, if the array has any, never
                        ' reach the record.
                        If FldrelHDist(99) IsNot Nothing Then
                            ' An array declared x(99), with 100 entries, is the smallest that
                            ' reaches this assignment.
                            .FldrelHDist_100 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(99).PadRight(1), 1)
                        Else
                            ' A null last flag gives a blank FldrelHDist_100, and the audit fields
                            ' are converted next.
                            .FldrelHDist_100 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        ' Converted directly, with none of the blank substitution used for the
                        ' string fields. The sHPInt branch encodes the same value with
                        ' VBDateToCOMP instead, so the two layouts use different converters
                        ' for the date.
                        .FldrelHAuditDate = LorroZo.TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(FldrelHAuditDate)

                        ' The audit id is converted after the audit date. If VBDateToHPUnsignedNum
                        ' throws, sQDBIInt keeps its earlier audit id and audit time, while every
                        ' identifier, id and flag above already holds the new value.
                        If FldrelHAuditId IsNot Nothing Then
                            ' The audit id is 8 characters wide in this layout and 4 in the
                            ' sHPInt layout.
                            .FldrelHAuditId = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHAuditId.PadRight(8), 8)
                        Else
                            ' Eight blanks for a null audit id here; the sHPInt branch writes
                            ' four.
                            .FldrelHAuditId = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If

                        ' Passes 8 and 0 as the two size arguments. The sHPInt branch passes
                        ' the same 8 and 0 to VarToCOMP, so the layouts differ in the
                        ' converter, not in the arguments.
                        .FldrelHAuditTime = LorroZo.TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(FldrelHAuditTime, 8, 0)

                        ' Reached only after every field above has been assigned. The returned
                        ' text is whatever sQDBIInt.AsString produces from those fields.
                        teltanorNETSTR = sQDBIInt.AsString

                    End With
                Catch ex As Exception
                    ' MsgBox is modal, so the exception below is raised only after someone
                    ' presses OK, and the caller waits until then. The text shows the original
                    ' message and stack trace, and names the class and structure but not the
                    ' field that failed.
                    MsgBox("Error in public AsString.  Class>GLDSYS and structure>M_FLDREL_HEADER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString, MsgBoxStyle.OkOnly)
                    ' The original message and stack trace survive only as text inside the new
                    ' message. The original exception is not attached as InnerException, so
                    ' callers see ApplicationException whatever the underlying error type was.
                    Throw New System.ApplicationException("Error in public AsString.  Class>GLDSYS and structure>M_FLDREL_HEADER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try


            Else
                ' Every DataFormatString that is not "QDBI" after trimming and upper-casing
                ' ends up here, including null, empty and misspelt values. A wrong format name
                ' therefore produces the sHPInt layout rather than an error.
                Try
                    ' Writes into the member sHPInt, which keeps the converted values after
                    ' the call returns. A failure partway leaves it holding a mix of new and
                    ' earlier values, as with sQDBIInt above.
                    With sHPInt
                        ' Identifier and name use the same widths, 12 and 30, in both layouts.
                        If FldrelHId IsNot Nothing Then
                            ' Same source field and 12-character rule as the QDBI branch, but the
                            ' target is sHPInt.FldrelHId. If this structure's FldrelHId changes
                            ' between a QDBI call and a later non-QDBI call, the two records end
                            ' up holding different ids.
                            .FldrelHId = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHId.PadRight(12), 12)
                        Else
                            ' Twelve blanks for a null id, the same in both layouts.
                            .FldrelHId = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(12), 12)
                        End If

                        ' Name handling matches the QDBI branch exactly; only the record it lands
                        ' in differs.
                        If FldrelHName IsNot Nothing Then
                            .FldrelHName = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHName.PadRight(30), 30)
                        Else
                            ' Thirty blanks for a null name, as in the QDBI branch.
                            .FldrelHName = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(30), 30)
                        End If

                        ' A year such as "A1" fits this layout's width exactly and gets no
                        ' padding. The QDBI branch pads the same value to "A1" plus two blanks.
                        If FldrelHFy IsNot Nothing Then
                            ' Only 2 characters of fiscal year here, against 4 in the QDBI
                            ' branch. PadRight does not shorten, so a 4-character value
                            ' reaches VBStrToHPStr at length 4, and fitting it to 2 is left to
                            ' that call.
                            .FldrelHFy = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHFy.PadRight(2), 2)
                        Else
                            ' Two blanks for a null year, half the QDBI width.
                            .FldrelHFy = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If

                        ' Rule type, enabled flag, field ids and flags use the same widths in both
                        ' layouts. The differences lie only in the fiscal year, the audit fields
                        ' and their converters.
                        If FldrelHRuleType IsNot Nothing Then
                            .FldrelHRuleType = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHRuleType.PadRight(1), 1)
                        Else
                            ' One blank for a null rule type, as in the QDBI branch.
                            .FldrelHRuleType = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        ' Copied as given, with no check of its content, as in the QDBI branch.
                        If FldrelHEnabledFlag IsNot Nothing Then
                            .FldrelHEnabledFlag = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHEnabledFlag.PadRight(1), 1)
                        Else
                            .FldrelHEnabledFlag = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        ' The six field ids follow the same index-to-field mapping and
                        ' 4-character width as in the QDBI branch, with the same need for at
                        ' least six array entries.
                        If FldrelHFieldId(0) IsNot Nothing Then
                            ' Entry 0 feeds sHPInt.FldrelHFieldId_1. The {"10", Nothing, "3"} case
                            ' gives the same three padded values here as in the QDBI record.
                            .FldrelHFieldId_1 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHFieldId(0).PadRight(4), 4)
                        Else
                            ' Four blanks for a null first id.
                            .FldrelHFieldId_1 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If

                        ' As in the QDBI branch, a one-entry array throws at this test. By then
                        ' the identifier, name, year, rule type, enabled flag and first id of
                        ' sHPInt have already been rewritten.
                        If FldrelHFieldId(1) IsNot Nothing Then
                            .FldrelHFieldId_2 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHFieldId(1).PadRight(4), 4)
                        Else
                            .FldrelHFieldId_2 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If

                        If FldrelHFieldId(2) IsNot Nothing Then
                            .FldrelHFieldId_3 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHFieldId(2).PadRight(4), 4)
                        Else
                            .FldrelHFieldId_3 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If

                        If FldrelHFieldId(3) IsNot Nothing Then
                            .FldrelHFieldId_4 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHFieldId(3).PadRight(4), 4)
                        Else
                            .FldrelHFieldId_4 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If

                        If FldrelHFieldId(4) IsNot Nothing Then
                            .FldrelHFieldId_5 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHFieldId(4).PadRight(4), 4)
                        Else
                            .FldrelHFieldId_5 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If

                        If FldrelHFieldId(5) IsNot Nothing Then
                            ' Index 5 is the last id; an array with upper bound 5 is the smallest
                            ' that passes.
                            .FldrelHFieldId_6 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHFieldId(5).PadRight(4), 4)
                        Else
                            ' Four blanks for a null sixth id.
                            .FldrelHFieldId_6 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If

                        ' Same hundred one-character flags, indexes 0 to 99 onto FldrelHDist_1
                        ' to FldrelHDist_100, with the same need for at least 100 array
                        ' entries.
                        If FldrelHDist(0) IsNot Nothing Then
                            ' The first flag of the sHPInt record comes from the same
                            ' FldrelHDist(0) the QDBI branch reads, so both layouts carry
                            ' identical flag values for identical source data.
                            .FldrelHDist_1 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(0).PadRight(1), 1)
                        Else
                            ' A null first flag gives one blank, independent of the flags that
                            ' follow.
                            .FldrelHDist_1 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        ' Index k - 1 feeds FldrelHDist_k here too; this pair writes index 1 into
                        ' field 2.
                        If FldrelHDist(1) IsNot Nothing Then
                            .FldrelHDist_2 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(1).PadRight(1), 1)
                        Else
                            .FldrelHDist_2 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(2) IsNot Nothing Then
                            .FldrelHDist_3 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(2).PadRight(1), 1)
                        Else
                            .FldrelHDist_3 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(3) IsNot Nothing Then
                            .FldrelHDist_4 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(3).PadRight(1), 1)
                        Else
                            .FldrelHDist_4 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(4) IsNot Nothing Then
                            .FldrelHDist_5 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(4).PadRight(1), 1)
                        Else
                            .FldrelHDist_5 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(5) IsNot Nothing Then
                            .FldrelHDist_6 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(5).PadRight(1), 1)
                        Else
                            .FldrelHDist_6 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(6) IsNot Nothing Then
                            .FldrelHDist_7 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(6).PadRight(1), 1)
                        Else
                            .FldrelHDist_7 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(7) IsNot Nothing Then
                            .FldrelHDist_8 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(7).PadRight(1), 1)
                        Else
                            .FldrelHDist_8 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(8) IsNot Nothing Then
                            .FldrelHDist_9 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(8).PadRight(1), 1)
                        Else
                            .FldrelHDist_9 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        ' An array of ten entries passes this pair and throws at index 10, leaving
                        ' sHPInt flags 11 to 100 and its audit fields unchanged.
                        If FldrelHDist(9) IsNot Nothing Then
                            .FldrelHDist_10 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(9).PadRight(1), 1)
                        Else
                            .FldrelHDist_10 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(10) IsNot Nothing Then
                            .FldrelHDist_11 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(10).PadRight(1), 1)
                        Else
                            .FldrelHDist_11 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(11) IsNot Nothing Then
                            .FldrelHDist_12 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(11).PadRight(1), 1)
                        Else
                            .FldrelHDist_12 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(12) IsNot Nothing Then
                            .FldrelHDist_13 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(12).PadRight(1), 1)
                        Else
                            .FldrelHDist_13 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(13) IsNot Nothing Then
                            .FldrelHDist_14 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(13).PadRight(1), 1)
                        Else
                            .FldrelHDist_14 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(14) IsNot Nothing Then
                            .FldrelHDist_15 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(14).PadRight(1), 1)
                        Else
                            .FldrelHDist_15 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(15) IsNot Nothing Then
                            .FldrelHDist_16 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(15).PadRight(1), 1)
                        Else
                            .FldrelHDist_16 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(16) IsNot Nothing Then
                            .FldrelHDist_17 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(16).PadRight(1), 1)
                        Else
                            .FldrelHDist_17 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(17) IsNot Nothing Then
                            .FldrelHDist_18 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(17).PadRight(1), 1)
                        Else
                            .FldrelHDist_18 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(18) IsNot Nothing Then
                            .FldrelHDist_19 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(18).PadRight(1), 1)
                        Else
                            .FldrelHDist_19 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(19) IsNot Nothing Then
                            .FldrelHDist_20 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(19).PadRight(1), 1)
                        Else
                            .FldrelHDist_20 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(20) IsNot Nothing Then
                            .FldrelHDist_21 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(20).PadRight(1), 1)
                        Else
                            .FldrelHDist_21 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(21) IsNot Nothing Then
                            .FldrelHDist_22 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(21).PadRight(1), 1)
                        Else
                            .FldrelHDist_22 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(22) IsNot Nothing Then
                            .FldrelHDist_23 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(22).PadRight(1), 1)
                        Else
                            .FldrelHDist_23 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(23) IsNot Nothing Then
                            .FldrelHDist_24 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(23).PadRight(1), 1)
                        Else
                            .FldrelHDist_24 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(24) IsNot Nothing Then
                            .FldrelHDist_25 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(24).PadRight(1), 1)
                        Else
                            .FldrelHDist_25 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(25) IsNot Nothing Then
                            .FldrelHDist_26 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(25).PadRight(1), 1)
                        Else
                            .FldrelHDist_26 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(26) IsNot Nothing Then
                            .FldrelHDist_27 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(26).PadRight(1), 1)
                        Else
                            .FldrelHDist_27 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(27) IsNot Nothing Then
                            .FldrelHDist_28 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(27).PadRight(1), 1)
                        Else
                            .FldrelHDist_28 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(28) IsNot Nothing Then
                            .FldrelHDist_29 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(28).PadRight(1), 1)
                        Else
                            .FldrelHDist_29 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(29) IsNot Nothing Then
                            .FldrelHDist_30 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(29).PadRight(1), 1)
                        Else
                            .FldrelHDist_30 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(30) IsNot Nothing Then
                            .FldrelHDist_31 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(30).PadRight(1), 1)
                        Else
                            .FldrelHDist_31 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(31) IsNot Nothing Then
                            .FldrelHDist_32 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(31).PadRight(1), 1)
                        Else
                            .FldrelHDist_32 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(32) IsNot Nothing Then
                            .FldrelHDist_33 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(32).PadRight(1), 1)
                        Else
                            .FldrelHDist_33 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(33) IsNot Nothing Then
                            .FldrelHDist_34 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(33).PadRight(1), 1)
                        Else
                            .FldrelHDist_34 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(34) IsNot Nothing Then
                            .FldrelHDist_35 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(34).PadRight(1), 1)
                        Else
                            .FldrelHDist_35 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(35) IsNot Nothing Then
                            .FldrelHDist_36 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(35).PadRight(1), 1)
                        Else
                            .FldrelHDist_36 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(36) IsNot Nothing Then
                            .FldrelHDist_37 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(36).PadRight(1), 1)
                        Else
                            .FldrelHDist_37 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(37) IsNot Nothing Then
                            .FldrelHDist_38 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(37).PadRight(1), 1)
                        Else
                            .FldrelHDist_38 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(38) IsNot Nothing Then
                            .FldrelHDist_39 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(38).PadRight(1), 1)
                        Else
                            .FldrelHDist_39 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(39) IsNot Nothing Then
                            .FldrelHDist_40 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(39).PadRight(1), 1)
                        Else
                            .FldrelHDist_40 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(40) IsNot Nothing Then
                            .FldrelHDist_41 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(40).PadRight(1), 1)
                        Else
                            .FldrelHDist_41 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(41) IsNot Nothing Then
                            .FldrelHDist_42 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(41).PadRight(1), 1)
                        Else
                            .FldrelHDist_42 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(42) IsNot Nothing Then
                            .FldrelHDist_43 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(42).PadRight(1), 1)
                        Else
                            .FldrelHDist_43 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(43) IsNot Nothing Then
                            .FldrelHDist_44 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(43).PadRight(1), 1)
                        Else
                            .FldrelHDist_44 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(44) IsNot Nothing Then
                            .FldrelHDist_45 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(44).PadRight(1), 1)
                        Else
                            .FldrelHDist_45 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(45) IsNot Nothing Then
                            .FldrelHDist_46 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(45).PadRight(1), 1)
                        Else
                            .FldrelHDist_46 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(46) IsNot Nothing Then
                            .FldrelHDist_47 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(46).PadRight(1), 1)
                        Else
                            .FldrelHDist_47 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(47) IsNot Nothing Then
                            .FldrelHDist_48 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(47).PadRight(1), 1)
                        Else
                            .FldrelHDist_48 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(48) IsNot Nothing Then
                            .FldrelHDist_49 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(48).PadRight(1), 1)
                        Else
                            .FldrelHDist_49 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        ' Index 49 goes into FldrelHDist_50, halfway through the flags.
                        If FldrelHDist(49) IsNot Nothing Then
                            .FldrelHDist_50 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(49).PadRight(1), 1)
                        Else
                            .FldrelHDist_50 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(50) IsNot Nothing Then
                            .FldrelHDist_51 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(50).PadRight(1), 1)
                        Else
                            .FldrelHDist_51 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(51) IsNot Nothing Then
                            .FldrelHDist_52 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(51).PadRight(1), 1)
                        Else
                            .FldrelHDist_52 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(52) IsNot Nothing Then
                            .FldrelHDist_53 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(52).PadRight(1), 1)
                        Else
                            .FldrelHDist_53 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(53) IsNot Nothing Then
                            .FldrelHDist_54 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(53).PadRight(1), 1)
                        Else
                            .FldrelHDist_54 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(54) IsNot Nothing Then
                            .FldrelHDist_55 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(54).PadRight(1), 1)
                        Else
                            .FldrelHDist_55 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(55) IsNot Nothing Then
                            .FldrelHDist_56 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(55).PadRight(1), 1)
                        Else
                            .FldrelHDist_56 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(56) IsNot Nothing Then
                            .FldrelHDist_57 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(56).PadRight(1), 1)
                        Else
                            .FldrelHDist_57 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(57) IsNot Nothing Then
                            .FldrelHDist_58 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(57).PadRight(1), 1)
                        Else
                            .FldrelHDist_58 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(58) IsNot Nothing Then
                            .FldrelHDist_59 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(58).PadRight(1), 1)
                        Else
                            .FldrelHDist_59 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(59) IsNot Nothing Then
                            .FldrelHDist_60 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(59).PadRight(1), 1)
                        Else
                            .FldrelHDist_60 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(60) IsNot Nothing Then
                            .FldrelHDist_61 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(60).PadRight(1), 1)
                        Else
                            .FldrelHDist_61 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(61) IsNot Nothing Then
                            .FldrelHDist_62 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(61).PadRight(1), 1)
                        Else
                            .FldrelHDist_62 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(62) IsNot Nothing Then
                            .FldrelHDist_63 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(62).PadRight(1), 1)
                        Else
                            .FldrelHDist_63 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(63) IsNot Nothing Then
                            .FldrelHDist_64 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(63).PadRight(1), 1)
                        Else
                            .FldrelHDist_64 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(64) IsNot Nothing Then
                            .FldrelHDist_65 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(64).PadRight(1), 1)
                        Else
                            .FldrelHDist_65 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(65) IsNot Nothing Then
                            .FldrelHDist_66 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(65).PadRight(1), 1)
                        Else
                            .FldrelHDist_66 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(66) IsNot Nothing Then
                            .FldrelHDist_67 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(66).PadRight(1), 1)
                        Else
                            .FldrelHDist_67 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(67) IsNot Nothing Then
                            .FldrelHDist_68 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(67).PadRight(1), 1)
                        Else
                            .FldrelHDist_68 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(68) IsNot Nothing Then
                            .FldrelHDist_69 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(68).PadRight(1), 1)
                        Else
                            .FldrelHDist_69 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(69) IsNot Nothing Then
                            .FldrelHDist_70 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(69).PadRight(1), 1)
                        Else
                            .FldrelHDist_70 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(70) IsNot Nothing Then
                            .FldrelHDist_71 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(70).PadRight(1), 1)
                        Else
                            .FldrelHDist_71 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(71) IsNot Nothing Then
                            .FldrelHDist_72 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(71).PadRight(1), 1)
                        Else
                            .FldrelHDist_72 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(72) IsNot Nothing Then
                            .FldrelHDist_73 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(72).PadRight(1), 1)
                        Else
                            .FldrelHDist_73 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(73) IsNot Nothing Then
                            .FldrelHDist_74 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(73).PadRight(1), 1)
                        Else
                            .FldrelHDist_74 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(74) IsNot Nothing Then
                            .FldrelHDist_75 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(74).PadRight(1), 1)
                        Else
                            .FldrelHDist_75 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(75) IsNot Nothing Then
                            .FldrelHDist_76 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(75).PadRight(1), 1)
                        Else
                            .FldrelHDist_76 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(76) IsNot Nothing Then
                            .FldrelHDist_77 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(76).PadRight(1), 1)
                        Else
                            .FldrelHDist_77 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(77) IsNot Nothing Then
                            .FldrelHDist_78 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(77).PadRight(1), 1)
                        Else
                            .FldrelHDist_78 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(78) IsNot Nothing Then
                            .FldrelHDist_79 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(78).PadRight(1), 1)
                        Else
                            .FldrelHDist_79 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(79) IsNot Nothing Then
                            .FldrelHDist_80 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(79).PadRight(1), 1)
                        Else
                            .FldrelHDist_80 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(80) IsNot Nothing Then
                            .FldrelHDist_81 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(80).PadRight(1), 1)
                        Else
                            .FldrelHDist_81 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(81) IsNot Nothing Then
                            .FldrelHDist_82 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(81).PadRight(1), 1)
                        Else
                            .FldrelHDist_82 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(82) IsNot Nothing Then
                            .FldrelHDist_83 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(82).PadRight(1), 1)
                        Else
                            .FldrelHDist_83 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(83) IsNot Nothing Then
                            .FldrelHDist_84 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(83).PadRight(1), 1)
                        Else
                            .FldrelHDist_84 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(84) IsNot Nothing Then
                            .FldrelHDist_85 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(84).PadRight(1), 1)
                        Else
                            .FldrelHDist_85 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(85) IsNot Nothing Then
                            .FldrelHDist_86 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(85).PadRight(1), 1)
                        Else
                            .FldrelHDist_86 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(86) IsNot Nothing Then
                            .FldrelHDist_87 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(86).PadRight(1), 1)
                        Else
                            .FldrelHDist_87 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(87) IsNot Nothing Then
                            .FldrelHDist_88 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(87).PadRight(1), 1)
                        Else
                            .FldrelHDist_88 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(88) IsNot Nothing Then
                            .FldrelHDist_89 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(88).PadRight(1), 1)
                        Else
                            .FldrelHDist_89 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        ' Index 89 goes into FldrelHDist_90; ten flags remain after this pair.
                        If FldrelHDist(89) IsNot Nothing Then
                            .FldrelHDist_90 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(89).PadRight(1), 1)
                        Else
                            .FldrelHDist_90 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(90) IsNot Nothing Then
                            .FldrelHDist_91 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(90).PadRight(1), 1)
                        Else
                            .FldrelHDist_91 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(91) IsNot Nothing Then
                            .FldrelHDist_92 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(91).PadRight(1), 1)
                        Else
                            .FldrelHDist_92 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(92) IsNot Nothing Then
                            .FldrelHDist_93 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(92).PadRight(1), 1)
                        Else
                            .FldrelHDist_93 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(93) IsNot Nothing Then
                            .FldrelHDist_94 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(93).PadRight(1), 1)
                        Else
                            .FldrelHDist_94 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(94) IsNot Nothing Then
                            .FldrelHDist_95 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(94).PadRight(1), 1)
                        Else
                            .FldrelHDist_95 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(95) IsNot Nothing Then
                            .FldrelHDist_96 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(95).PadRight(1), 1)
                        Else
                            .FldrelHDist_96 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(96) IsNot Nothing Then
                            .FldrelHDist_97 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(96).PadRight(1), 1)
                        Else
                            .FldrelHDist_97 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If FldrelHDist(97) IsNot Nothing Then
                            .FldrelHDist_98 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(97).PadRight(1), 1)
                        Else
                            .FldrelHDist_98 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        ' Index 98 goes into FldrelHDist_99. An array of 99 entries fails at the
                        ' next test, with only the last flag and the audit fields still holding
                        ' old values.
                        If FldrelHDist(98) IsNot Nothing Then
                            .FldrelHDist_99 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(98).PadRight(1), 1)
                        Else
                            .FldrelHDist_99 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        ' Index 99 is the last flag read, so anything beyond it is ignored in this
                        ' layout as well.
                        If FldrelHDist(99) IsNot Nothing Then
                            .FldrelHDist_100 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHDist(99).PadRight(1), 1)
                        Else
                            ' A null last flag gives one blank, and the audit date is converted
                            ' next.
                            .FldrelHDist_100 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        ' The date goes through VBDateToCOMP here, where the QDBI branch uses
                        ' VBDateToHPUnsignedNum.
                        .FldrelHAuditDate = LorroZo.TELTANORNetBase.QSSHPNET.VBDateToCOMP(FldrelHAuditDate)

                        ' Read after VBDateToCOMP has run, so a date the converter rejects leaves
                        ' the earlier audit id and audit time of sHPInt in place.
                        If FldrelHAuditId IsNot Nothing Then
                            ' Only 4 characters of audit id in this layout, against 8 in the
                            ' QDBI branch. A 6-character id is passed at length 6, because
                            ' PadRight does not shorten it.
                            .FldrelHAuditId = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(FldrelHAuditId.PadRight(4), 4)
                        Else
                            ' Four blanks for a null audit id in this layout, against eight in the
                            ' QDBI record.
                            .FldrelHAuditId = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If

                        ' Same arguments 8 and 0 as the QDBI branch, with VarToCOMP in place
                        ' of VarToHPUnsignedNum.
                        .FldrelHAuditTime = LorroZo.TELTANORNetBase.QSSHPNET.VarToCOMP(FldrelHAuditTime, 8, 0)

                        ' The only line in this branch that sets the result, and it runs only
                        ' after every field above has been assigned without error.
                        teltanorNETSTR = sHPInt.AsString

                    End With
                Catch ex As Exception
                    ' Same modal message as the QDBI branch, with identical text, so it does
                    ' not show which layout was being built or which field failed.
                    MsgBox("Error in public AsString.  Class>GLDSYS and structure>M_FLDREL_HEADER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString, MsgBoxStyle.OkOnly)
                    ' As in the QDBI branch, the original exception survives only as text
                    ' inside the ApplicationException message.
                    Throw New System.ApplicationException("Error in public AsString.  Class>GLDSYS and structure>M_FLDREL_HEADER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End If
            ' Holds the text of whichever layout was built; both failure paths throw before
            ' reaching this line.
            Return teltanorNETSTR
        End Function



    End Structure

End Class
