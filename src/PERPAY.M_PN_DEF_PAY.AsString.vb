Imports LorroZo.TELTANORNetBase
Partial Public Class PERPAY
    Partial Public Structure M_PN_DEF_PAY
        Implements IMasterfileRetriever
        ''' <summary>
        ''' AsString builds the fixed-width text record for this default pay definition in one of
        ''' two layouts. "QDBI", in any letter case and with surrounding spaces, selects the QDBI
        ''' layout held in sQDBIInt. Every other value, including an empty string, selects the HP
        ''' layout held in sHPInt. Each string member is padded to its field width before
        ''' conversion, and a member that is Nothing is written as that many spaces, so an empty
        ''' string and Nothing give the same blank field. The arrays are read by fixed index: Ps
        ''' needs at least ten elements, PcNo at least one hundred and YrNo at least ten, or the
        ''' read throws and the failure path runs. Any exception in either branch is shown in a
        ''' message box and then raised again as an ApplicationException, so the method either
        ''' returns a finished record string or does not return at all.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            ' MTString is set only as the last step of a branch's Try block. Both Catch blocks
            ' throw, so the Return at the end never sees it unset.
            Dim MTString As String
            ' Trim and UCase normalise the selector before comparison, so " qdbi " and "Qdbi" both
            ' reach the QDBI branch. Only leading and trailing spaces are removed, so a value with
            ' inner spaces or any other spelling falls through to Case Else without an error.
            Select Case Trim(UCase(DataFormatString))
                ' Case Is = "QDBI" is a plain equality test against the normalised selector.
                Case Is = "QDBI"
                    ' In this layout the padded text fields add up to 306 characters: SeqNo 2,
                    ' Paynam 6, Ps 10 × 6 = 60, PcNo 100 × 2 = 200, Rfu 30 and AuditId 8. Yr and
                    ' YrNo go through the year converter and the audit date and time through
                    ' numeric converters, so their widths come from those calls and are not part
                    ' of that count.
                    With sQDBIInt
                        ' One Try covers every field of this layout. The first failing conversion
                        ' stops all later ones, and the error text carries only the exception
                        ' message and stack trace, not the name of the field being converted.
                        Try
                            ' The same null check is repeated for every string member. Calling
                            ' PadRight on Nothing would throw a NullReferenceException, so the
                            ' Else branch substitutes blanks of the field width instead.
                            If Me.SeqNo IsNot Nothing Then
                                ' PadRight only ever widens a string. A SeqNo of "7" becomes "7 ",
                                ' while a value longer than two characters is passed on at its
                                ' full length, and what happens to the extra characters is up to
                                ' VBStrToHPStr.
                                .SeqNo = QSSHPNET.VBStrToHPStr(Me.SeqNo.PadRight(2), 2)
                            Else
                                ' Space(2) gives exactly two blanks, the same string PadRight(2)
                                ' yields for an empty SeqNo, so "" and Nothing are written
                                ' identically.
                                .SeqNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' In this layout Yr is padded to four characters and passed through
                            ' VBStrToQDBIYear, whereas the HP branch pads it to two and treats it
                            ' as plain text. A two-character Yr such as "24" therefore reaches
                            ' this converter as "24" followed by two blanks.
                            If Me.Yr IsNot Nothing Then
                                ' The pattern argument here is "XXXX", while the YrNo fields below
                                ' pass "XX" to the same converter with the same four-character
                                ' padding. The two calls are not interchangeable, and copying one
                                ' into the other changes the pattern the converter receives.
                                .Yr = QSSHPNET.VBStrToQDBIYear(Me.Yr.PadRight(4), "XXXX")
                            Else
                                ' A blank Yr still goes through VBStrToQDBIYear rather than being
                                ' written directly, so the converter decides how four spaces are
                                ' encoded.
                                .Yr = QSSHPNET.VBStrToQDBIYear(Space(4), "XXXX")
                            End If
                            ' Paynam is six characters wide in both layouts. For example, "AB" is
                            ' sent as "AB" followed by four spaces.
                            If Me.Paynam IsNot Nothing Then
                                ' Paynam follows SeqNo in the padded text count, so once it is
                                ' written 2 + 6 = 8 of the 306 characters have been handed over. A
                                ' Paynam longer than six characters, such as "ABCDEFG", is not cut
                                ' by PadRight(6) and reaches VBStrToHPStr at seven characters, so
                                ' the width argument of 6 alone decides the result.
                                .Paynam = QSSHPNET.VBStrToHPStr(Me.Paynam.PadRight(6), 6)
                            Else
                                ' An empty Paynam takes the branch above, and PadRight(6) turns it
                                ' into the same six spaces that Space(6) builds here, so an empty
                                ' Paynam and a Nothing Paynam produce the same field.
                                .Paynam = QSSHPNET.VBStrToHPStr(Space(6), 6)
                            End If
                            ' The ten pay schedules are read from index 0 to 9 into fields
                            ' numbered 1 to 10, so Ps(k) lands in Ps_(k+1). Ps must be a non-null
                            ' array of at least ten elements. A shorter array throws
                            ' IndexOutOfRangeException at the first missing index, after the
                            ' earlier fields have already been written, and the Catch below
                            ' reports and rethrows it. Elements past index 9 are ignored.
                            If Me.Ps(0) IsNot Nothing Then
                                ' Each schedule is six characters wide, so the ten of them take 60
                                ' characters of padded input, the same in both branches.
                                .Ps_1 = QSSHPNET.VBStrToHPStr(Me.Ps(0).PadRight(6), 6)
                            Else
                                ' Ps_1 gets six blanks when Ps(0) is Nothing. The Ps array itself
                                ' must not be Nothing, because the test above indexes it. A
                                ' Nothing array raises NullReferenceException there, after SeqNo,
                                ' Yr and Paynam are assigned and before any schedule is.
                                .Ps_1 = QSSHPNET.VBStrToHPStr(Space(6), 6)
                            End If
                            ' A Ps array of exactly one element passes the Ps(0) test and throws
                            ' IndexOutOfRangeException on this line. Ps_1 is then written and Ps_2
                            ' to Ps_10 are not when control reaches the Catch.
                            If Me.Ps(1) IsNot Nothing Then
                                ' Ps(1) fills Ps_2. With SeqNo, Paynam and two schedules done, the
                                ' padded text count stands at 8 + 2 × 6 = 20 characters.
                                .Ps_2 = QSSHPNET.VBStrToHPStr(Me.Ps(1).PadRight(6), 6)
                            Else
                                .Ps_2 = QSSHPNET.VBStrToHPStr(Space(6), 6)
                            End If
                            ' A schedule of only spaces, such as "   ", is not Nothing and takes
                            ' the PadRight path. It still comes out as the same six spaces the
                            ' Else branch builds, so a blank schedule and a missing one look alike
                            ' in the record.
                            If Me.Ps(2) IsNot Nothing Then
                                .Ps_3 = QSSHPNET.VBStrToHPStr(Me.Ps(2).PadRight(6), 6)
                            Else
                                ' Each Else in this group uses Space(6), which matches the width 6
                                ' on the PadRight path. Changing a schedule width therefore means
                                ' changing the PadRight, the width argument and the Space call of
                                ' the pair together.
                                .Ps_3 = QSSHPNET.VBStrToHPStr(Space(6), 6)
                            End If
                            ' Ps(3) is the fourth schedule. An array of three elements, indices 0
                            ' to 2, stops here with IndexOutOfRangeException after Ps_1 to Ps_3
                            ' are set.
                            If Me.Ps(3) IsNot Nothing Then
                                .Ps_4 = QSSHPNET.VBStrToHPStr(Me.Ps(3).PadRight(6), 6)
                            Else
                                .Ps_4 = QSSHPNET.VBStrToHPStr(Space(6), 6)
                            End If
                            ' Ps(4) fills Ps_5, the middle schedule. Once it is written the padded
                            ' text count is 8 + 5 × 6 = 38 characters.
                            If Me.Ps(4) IsNot Nothing Then
                                ' A five-character schedule such as "ABCDE" becomes "ABCDE " with
                                ' one trailing space before conversion.
                                .Ps_5 = QSSHPNET.VBStrToHPStr(Me.Ps(4).PadRight(6), 6)
                            Else
                                .Ps_5 = QSSHPNET.VBStrToHPStr(Space(6), 6)
                            End If
                            ' Ps(5) fills Ps_6. In every pair the target field number is the index
                            ' plus one, so inserting or removing a schedule means renumbering each
                            ' later pair in both branches.
                            If Me.Ps(5) IsNot Nothing Then
                                .Ps_6 = QSSHPNET.VBStrToHPStr(Me.Ps(5).PadRight(6), 6)
                            Else
                                .Ps_6 = QSSHPNET.VBStrToHPStr(Space(6), 6)
                            End If
                            ' Ps(6) fills Ps_7. A seven-element array gets past this test and then
                            ' throws at the Ps(7) test that follows.
                            If Me.Ps(6) IsNot Nothing Then
                                .Ps_7 = QSSHPNET.VBStrToHPStr(Me.Ps(6).PadRight(6), 6)
                            Else
                                .Ps_7 = QSSHPNET.VBStrToHPStr(Space(6), 6)
                            End If
                            ' Ps(7) fills Ps_8, bringing the padded text count to 8 + 8 × 6 = 56
                            ' characters.
                            If Me.Ps(7) IsNot Nothing Then
                                .Ps_8 = QSSHPNET.VBStrToHPStr(Me.Ps(7).PadRight(6), 6)
                            Else
                                .Ps_8 = QSSHPNET.VBStrToHPStr(Space(6), 6)
                            End If
                            ' Ps(8) fills Ps_9. A nine-element array writes Ps_1 to Ps_9 and then
                            ' throws at the Ps(9) test below, so a schedule list one short of ten
                            ' still fails the whole record.
                            If Me.Ps(8) IsNot Nothing Then
                                ' Nine schedules done puts the padded text count at 8 + 9 × 6 = 62
                                ' characters.
                                .Ps_9 = QSSHPNET.VBStrToHPStr(Me.Ps(8).PadRight(6), 6)
                            Else
                                .Ps_9 = QSSHPNET.VBStrToHPStr(Space(6), 6)
                            End If
                            ' Ps(9) is the last schedule read, and it fills Ps_10.
                            If Me.Ps(9) IsNot Nothing Then
                                ' With Ps_10 written, the schedule group has used 60 characters
                                ' and the running count is 68. The position codes that follow add
                                ' to that figure.
                                .Ps_10 = QSSHPNET.VBStrToHPStr(Me.Ps(9).PadRight(6), 6)
                            Else
                                ' A Nothing last schedule gives six blanks in Ps_10 and does not
                                ' shorten the group, so missing entries never bring the group
                                ' below 60 characters of padded input.
                                .Ps_10 = QSSHPNET.VBStrToHPStr(Space(6), 6)
                            End If
                            ' Position codes are read from PcNo(0) to PcNo(99) into PcNo_1 to
                            ' PcNo_100, each two characters wide, giving 100 × 2 = 200 characters
                            ' of padded input. PcNo must hold at least one hundred elements, since
                            ' a missing index throws inside the Try and ends the conversion
                            ' through the Catch. Entries beyond index 99 are not written.
                            If Me.PcNo(0) IsNot Nothing Then
                                ' A one-character code such as "5" is sent as "5 ". A Nothing
                                ' entry becomes two blanks, so each index keeps its own slot and
                                ' gaps in the array are written as blank codes rather than closing
                                ' up the sequence.
                                .PcNo_1 = QSSHPNET.VBStrToHPStr(Me.PcNo(0).PadRight(2), 2)
                            Else
                                ' PcNo_1 gets two blanks when PcNo(0) is Nothing. As with Ps, a
                                ' Nothing PcNo array throws NullReferenceException at the test
                                ' above, and by then all ten schedules are already assigned.
                                .PcNo_1 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' A one-element PcNo array throws here, with PcNo_1 written and PcNo_2
                            ' to PcNo_100 not yet set when the Catch runs.
                            If Me.PcNo(1) IsNot Nothing Then
                                ' PcNo(1) fills PcNo_2, and the running padded text count reaches
                                ' 68 + 2 × 2 = 72 characters.
                                .PcNo_2 = QSSHPNET.VBStrToHPStr(Me.PcNo(1).PadRight(2), 2)
                            Else
                                .PcNo_2 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(2) IsNot Nothing Then
                                .PcNo_3 = QSSHPNET.VBStrToHPStr(Me.PcNo(2).PadRight(2), 2)
                            Else
                                .PcNo_3 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(3) IsNot Nothing Then
                                .PcNo_4 = QSSHPNET.VBStrToHPStr(Me.PcNo(3).PadRight(2), 2)
                            Else
                                .PcNo_4 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(4) IsNot Nothing Then
                                .PcNo_5 = QSSHPNET.VBStrToHPStr(Me.PcNo(4).PadRight(2), 2)
                            Else
                                .PcNo_5 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(5) IsNot Nothing Then
                                .PcNo_6 = QSSHPNET.VBStrToHPStr(Me.PcNo(5).PadRight(2), 2)
                            Else
                                .PcNo_6 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(6) IsNot Nothing Then
                                .PcNo_7 = QSSHPNET.VBStrToHPStr(Me.PcNo(6).PadRight(2), 2)
                            Else
                                .PcNo_7 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(7) IsNot Nothing Then
                                .PcNo_8 = QSSHPNET.VBStrToHPStr(Me.PcNo(7).PadRight(2), 2)
                            Else
                                .PcNo_8 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(8) IsNot Nothing Then
                                .PcNo_9 = QSSHPNET.VBStrToHPStr(Me.PcNo(8).PadRight(2), 2)
                            Else
                                .PcNo_9 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(9) IsNot Nothing Then
                                .PcNo_10 = QSSHPNET.VBStrToHPStr(Me.PcNo(9).PadRight(2), 2)
                            Else
                                .PcNo_10 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' PcNo(10) fills PcNo_11. A ten-element array is enough for Ps and
                            ' YrNo but not here: it throws at this test after PcNo_1 to PcNo_10
                            ' are set.
                            If Me.PcNo(10) IsNot Nothing Then
                                ' After eleven codes the running padded text count is 68 + 11 × 2
                                ' = 90 characters.
                                .PcNo_11 = QSSHPNET.VBStrToHPStr(Me.PcNo(10).PadRight(2), 2)
                            Else
                                .PcNo_11 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(11) IsNot Nothing Then
                                .PcNo_12 = QSSHPNET.VBStrToHPStr(Me.PcNo(11).PadRight(2), 2)
                            Else
                                .PcNo_12 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(12) IsNot Nothing Then
                                .PcNo_13 = QSSHPNET.VBStrToHPStr(Me.PcNo(12).PadRight(2), 2)
                            Else
                                .PcNo_13 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(13) IsNot Nothing Then
                                .PcNo_14 = QSSHPNET.VBStrToHPStr(Me.PcNo(13).PadRight(2), 2)
                            Else
                                .PcNo_14 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(14) IsNot Nothing Then
                                .PcNo_15 = QSSHPNET.VBStrToHPStr(Me.PcNo(14).PadRight(2), 2)
                            Else
                                .PcNo_15 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(15) IsNot Nothing Then
                                .PcNo_16 = QSSHPNET.VBStrToHPStr(Me.PcNo(15).PadRight(2), 2)
                            Else
                                .PcNo_16 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(16) IsNot Nothing Then
                                .PcNo_17 = QSSHPNET.VBStrToHPStr(Me.PcNo(16).PadRight(2), 2)
                            Else
                                .PcNo_17 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(17) IsNot Nothing Then
                                .PcNo_18 = QSSHPNET.VBStrToHPStr(Me.PcNo(17).PadRight(2), 2)
                            Else
                                .PcNo_18 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(18) IsNot Nothing Then
                                .PcNo_19 = QSSHPNET.VBStrToHPStr(Me.PcNo(18).PadRight(2), 2)
                            Else
                                .PcNo_19 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(19) IsNot Nothing Then
                                .PcNo_20 = QSSHPNET.VBStrToHPStr(Me.PcNo(19).PadRight(2), 2)
                            Else
                                .PcNo_20 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' PcNo(20) fills PcNo_21. Twenty codes, 40 characters of padded input,
                            ' are already done at this point, for a running count of 108.
                            If Me.PcNo(20) IsNot Nothing Then
                                ' A code longer than two characters, such as "123", keeps its full
                                ' length through PadRight(2) and reaches VBStrToHPStr at three
                                ' characters, leaving the width argument 2 to decide the outcome.
                                .PcNo_21 = QSSHPNET.VBStrToHPStr(Me.PcNo(20).PadRight(2), 2)
                            Else
                                .PcNo_21 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(21) IsNot Nothing Then
                                .PcNo_22 = QSSHPNET.VBStrToHPStr(Me.PcNo(21).PadRight(2), 2)
                            Else
                                .PcNo_22 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(22) IsNot Nothing Then
                                .PcNo_23 = QSSHPNET.VBStrToHPStr(Me.PcNo(22).PadRight(2), 2)
                            Else
                                .PcNo_23 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(23) IsNot Nothing Then
                                .PcNo_24 = QSSHPNET.VBStrToHPStr(Me.PcNo(23).PadRight(2), 2)
                            Else
                                .PcNo_24 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(24) IsNot Nothing Then
                                .PcNo_25 = QSSHPNET.VBStrToHPStr(Me.PcNo(24).PadRight(2), 2)
                            Else
                                .PcNo_25 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(25) IsNot Nothing Then
                                .PcNo_26 = QSSHPNET.VBStrToHPStr(Me.PcNo(25).PadRight(2), 2)
                            Else
                                .PcNo_26 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(26) IsNot Nothing Then
                                .PcNo_27 = QSSHPNET.VBStrToHPStr(Me.PcNo(26).PadRight(2), 2)
                            Else
                                .PcNo_27 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(27) IsNot Nothing Then
                                .PcNo_28 = QSSHPNET.VBStrToHPStr(Me.PcNo(27).PadRight(2), 2)
                            Else
                                .PcNo_28 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(28) IsNot Nothing Then
                                .PcNo_29 = QSSHPNET.VBStrToHPStr(Me.PcNo(28).PadRight(2), 2)
                            Else
                                .PcNo_29 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(29) IsNot Nothing Then
                                .PcNo_30 = QSSHPNET.VBStrToHPStr(Me.PcNo(29).PadRight(2), 2)
                            Else
                                .PcNo_30 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' PcNo(30) fills PcNo_31. The codes before it account for 30 × 2 = 60
                            ' characters, taking the running count to 128.
                            If Me.PcNo(30) IsNot Nothing Then
                                .PcNo_31 = QSSHPNET.VBStrToHPStr(Me.PcNo(30).PadRight(2), 2)
                            Else
                                .PcNo_31 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' PcNo(31) fills PcNo_32. An array of 32 elements, indices 0 to 31,
                            ' gets through this test and fails at PcNo(32) on the next one.
                            If Me.PcNo(31) IsNot Nothing Then
                                .PcNo_32 = QSSHPNET.VBStrToHPStr(Me.PcNo(31).PadRight(2), 2)
                            Else
                                .PcNo_32 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(32) IsNot Nothing Then
                                .PcNo_33 = QSSHPNET.VBStrToHPStr(Me.PcNo(32).PadRight(2), 2)
                            Else
                                .PcNo_33 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(33) IsNot Nothing Then
                                .PcNo_34 = QSSHPNET.VBStrToHPStr(Me.PcNo(33).PadRight(2), 2)
                            Else
                                .PcNo_34 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(34) IsNot Nothing Then
                                .PcNo_35 = QSSHPNET.VBStrToHPStr(Me.PcNo(34).PadRight(2), 2)
                            Else
                                .PcNo_35 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(35) IsNot Nothing Then
                                .PcNo_36 = QSSHPNET.VBStrToHPStr(Me.PcNo(35).PadRight(2), 2)
                            Else
                                .PcNo_36 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(36) IsNot Nothing Then
                                .PcNo_37 = QSSHPNET.VBStrToHPStr(Me.PcNo(36).PadRight(2), 2)
                            Else
                                .PcNo_37 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(37) IsNot Nothing Then
                                .PcNo_38 = QSSHPNET.VBStrToHPStr(Me.PcNo(37).PadRight(2), 2)
                            Else
                                .PcNo_38 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(38) IsNot Nothing Then
                                .PcNo_39 = QSSHPNET.VBStrToHPStr(Me.PcNo(38).PadRight(2), 2)
                            Else
                                .PcNo_39 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(39) IsNot Nothing Then
                                .PcNo_40 = QSSHPNET.VBStrToHPStr(Me.PcNo(39).PadRight(2), 2)
                            Else
                                .PcNo_40 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' PcNo(40) fills PcNo_41. Forty codes already written make 80
                            ' characters of code input and a running count of 148.
                            If Me.PcNo(40) IsNot Nothing Then
                                .PcNo_41 = QSSHPNET.VBStrToHPStr(Me.PcNo(40).PadRight(2), 2)
                            Else
                                .PcNo_41 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(41) IsNot Nothing Then
                                .PcNo_42 = QSSHPNET.VBStrToHPStr(Me.PcNo(41).PadRight(2), 2)
                            Else
                                .PcNo_42 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(42) IsNot Nothing Then
                                .PcNo_43 = QSSHPNET.VBStrToHPStr(Me.PcNo(42).PadRight(2), 2)
                            Else
                                .PcNo_43 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(43) IsNot Nothing Then
                                .PcNo_44 = QSSHPNET.VBStrToHPStr(Me.PcNo(43).PadRight(2), 2)
                            Else
                                .PcNo_44 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(44) IsNot Nothing Then
                                .PcNo_45 = QSSHPNET.VBStrToHPStr(Me.PcNo(44).PadRight(2), 2)
                            Else
                                .PcNo_45 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(45) IsNot Nothing Then
                                .PcNo_46 = QSSHPNET.VBStrToHPStr(Me.PcNo(45).PadRight(2), 2)
                            Else
                                .PcNo_46 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(46) IsNot Nothing Then
                                .PcNo_47 = QSSHPNET.VBStrToHPStr(Me.PcNo(46).PadRight(2), 2)
                            Else
                                .PcNo_47 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(47) IsNot Nothing Then
                                .PcNo_48 = QSSHPNET.VBStrToHPStr(Me.PcNo(47).PadRight(2), 2)
                            Else
                                .PcNo_48 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(48) IsNot Nothing Then
                                .PcNo_49 = QSSHPNET.VBStrToHPStr(Me.PcNo(48).PadRight(2), 2)
                            Else
                                .PcNo_49 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(49) IsNot Nothing Then
                                .PcNo_50 = QSSHPNET.VBStrToHPStr(Me.PcNo(49).PadRight(2), 2)
                            Else
                                .PcNo_50 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' PcNo(50) fills PcNo_51, the first code of the second half. The first
                            ' fifty codes account for 100 characters, so the running count is 168.
                            If Me.PcNo(50) IsNot Nothing Then
                                ' Each position code follows the same pattern: test the element,
                                ' pad to 2 and convert with width 2, or else send two blanks. A
                                ' width change has to go into the PadRight, the width argument and
                                ' the Space call of every pair, in both branches.
                                .PcNo_51 = QSSHPNET.VBStrToHPStr(Me.PcNo(50).PadRight(2), 2)
                            Else
                                ' A Nothing code and an empty code both end up as two spaces, so
                                ' the record cannot show whether a position was left blank on
                                ' purpose or never set.
                                .PcNo_51 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(51) IsNot Nothing Then
                                .PcNo_52 = QSSHPNET.VBStrToHPStr(Me.PcNo(51).PadRight(2), 2)
                            Else
                                .PcNo_52 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(52) IsNot Nothing Then
                                .PcNo_53 = QSSHPNET.VBStrToHPStr(Me.PcNo(52).PadRight(2), 2)
                            Else
                                .PcNo_53 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(53) IsNot Nothing Then
                                .PcNo_54 = QSSHPNET.VBStrToHPStr(Me.PcNo(53).PadRight(2), 2)
                            Else
                                .PcNo_54 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(54) IsNot Nothing Then
                                .PcNo_55 = QSSHPNET.VBStrToHPStr(Me.PcNo(54).PadRight(2), 2)
                            Else
                                .PcNo_55 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(55) IsNot Nothing Then
                                .PcNo_56 = QSSHPNET.VBStrToHPStr(Me.PcNo(55).PadRight(2), 2)
                            Else
                                .PcNo_56 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(56) IsNot Nothing Then
                                .PcNo_57 = QSSHPNET.VBStrToHPStr(Me.PcNo(56).PadRight(2), 2)
                            Else
                                .PcNo_57 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(57) IsNot Nothing Then
                                .PcNo_58 = QSSHPNET.VBStrToHPStr(Me.PcNo(57).PadRight(2), 2)
                            Else
                                .PcNo_58 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(58) IsNot Nothing Then
                                .PcNo_59 = QSSHPNET.VBStrToHPStr(Me.PcNo(58).PadRight(2), 2)
                            Else
                                .PcNo_59 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(59) IsNot Nothing Then
                                .PcNo_60 = QSSHPNET.VBStrToHPStr(Me.PcNo(59).PadRight(2), 2)
                            Else
                                .PcNo_60 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' PcNo(60) fills PcNo_61. Sixty codes, 120 characters of code input,
                            ' come before it, for a running count of 188.
                            If Me.PcNo(60) IsNot Nothing Then
                                .PcNo_61 = QSSHPNET.VBStrToHPStr(Me.PcNo(60).PadRight(2), 2)
                            Else
                                .PcNo_61 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(61) IsNot Nothing Then
                                .PcNo_62 = QSSHPNET.VBStrToHPStr(Me.PcNo(61).PadRight(2), 2)
                            Else
                                .PcNo_62 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(62) IsNot Nothing Then
                                .PcNo_63 = QSSHPNET.VBStrToHPStr(Me.PcNo(62).PadRight(2), 2)
                            Else
                                .PcNo_63 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(63) IsNot Nothing Then
                                .PcNo_64 = QSSHPNET.VBStrToHPStr(Me.PcNo(63).PadRight(2), 2)
                            Else
                                .PcNo_64 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(64) IsNot Nothing Then
                                .PcNo_65 = QSSHPNET.VBStrToHPStr(Me.PcNo(64).PadRight(2), 2)
                            Else
                                .PcNo_65 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(65) IsNot Nothing Then
                                .PcNo_66 = QSSHPNET.VBStrToHPStr(Me.PcNo(65).PadRight(2), 2)
                            Else
                                .PcNo_66 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(66) IsNot Nothing Then
                                .PcNo_67 = QSSHPNET.VBStrToHPStr(Me.PcNo(66).PadRight(2), 2)
                            Else
                                .PcNo_67 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(67) IsNot Nothing Then
                                .PcNo_68 = QSSHPNET.VBStrToHPStr(Me.PcNo(67).PadRight(2), 2)
                            Else
                                .PcNo_68 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(68) IsNot Nothing Then
                                .PcNo_69 = QSSHPNET.VBStrToHPStr(Me.PcNo(68).PadRight(2), 2)
                            Else
                                .PcNo_69 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(69) IsNot Nothing Then
                                .PcNo_70 = QSSHPNET.VBStrToHPStr(Me.PcNo(69).PadRight(2), 2)
                            Else
                                .PcNo_70 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' PcNo(70) fills PcNo_71. Seventy codes give 140 characters and a
                            ' running count of 208.
                            If Me.PcNo(70) IsNot Nothing Then
                                .PcNo_71 = QSSHPNET.VBStrToHPStr(Me.PcNo(70).PadRight(2), 2)
                            Else
                                .PcNo_71 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(71) IsNot Nothing Then
                                .PcNo_72 = QSSHPNET.VBStrToHPStr(Me.PcNo(71).PadRight(2), 2)
                            Else
                                .PcNo_72 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(72) IsNot Nothing Then
                                .PcNo_73 = QSSHPNET.VBStrToHPStr(Me.PcNo(72).PadRight(2), 2)
                            Else
                                .PcNo_73 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(73) IsNot Nothing Then
                                .PcNo_74 = QSSHPNET.VBStrToHPStr(Me.PcNo(73).PadRight(2), 2)
                            Else
                                .PcNo_74 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(74) IsNot Nothing Then
                                .PcNo_75 = QSSHPNET.VBStrToHPStr(Me.PcNo(74).PadRight(2), 2)
                            Else
                                .PcNo_75 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(75) IsNot Nothing Then
                                .PcNo_76 = QSSHPNET.VBStrToHPStr(Me.PcNo(75).PadRight(2), 2)
                            Else
                                .PcNo_76 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(76) IsNot Nothing Then
                                .PcNo_77 = QSSHPNET.VBStrToHPStr(Me.PcNo(76).PadRight(2), 2)
                            Else
                                .PcNo_77 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(77) IsNot Nothing Then
                                .PcNo_78 = QSSHPNET.VBStrToHPStr(Me.PcNo(77).PadRight(2), 2)
                            Else
                                .PcNo_78 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(78) IsNot Nothing Then
                                .PcNo_79 = QSSHPNET.VBStrToHPStr(Me.PcNo(78).PadRight(2), 2)
                            Else
                                .PcNo_79 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(79) IsNot Nothing Then
                                .PcNo_80 = QSSHPNET.VBStrToHPStr(Me.PcNo(79).PadRight(2), 2)
                            Else
                                .PcNo_80 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' PcNo(80) fills PcNo_81. By now 160 characters of code input have
                            ' been handed over, for a running count of 228.
                            If Me.PcNo(80) IsNot Nothing Then
                                .PcNo_81 = QSSHPNET.VBStrToHPStr(Me.PcNo(80).PadRight(2), 2)
                            Else
                                .PcNo_81 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(81) IsNot Nothing Then
                                .PcNo_82 = QSSHPNET.VBStrToHPStr(Me.PcNo(81).PadRight(2), 2)
                            Else
                                .PcNo_82 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(82) IsNot Nothing Then
                                .PcNo_83 = QSSHPNET.VBStrToHPStr(Me.PcNo(82).PadRight(2), 2)
                            Else
                                .PcNo_83 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(83) IsNot Nothing Then
                                .PcNo_84 = QSSHPNET.VBStrToHPStr(Me.PcNo(83).PadRight(2), 2)
                            Else
                                .PcNo_84 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(84) IsNot Nothing Then
                                .PcNo_85 = QSSHPNET.VBStrToHPStr(Me.PcNo(84).PadRight(2), 2)
                            Else
                                .PcNo_85 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(85) IsNot Nothing Then
                                .PcNo_86 = QSSHPNET.VBStrToHPStr(Me.PcNo(85).PadRight(2), 2)
                            Else
                                .PcNo_86 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(86) IsNot Nothing Then
                                .PcNo_87 = QSSHPNET.VBStrToHPStr(Me.PcNo(86).PadRight(2), 2)
                            Else
                                .PcNo_87 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(87) IsNot Nothing Then
                                .PcNo_88 = QSSHPNET.VBStrToHPStr(Me.PcNo(87).PadRight(2), 2)
                            Else
                                .PcNo_88 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(88) IsNot Nothing Then
                                .PcNo_89 = QSSHPNET.VBStrToHPStr(Me.PcNo(88).PadRight(2), 2)
                            Else
                                .PcNo_89 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(89) IsNot Nothing Then
                                .PcNo_90 = QSSHPNET.VBStrToHPStr(Me.PcNo(89).PadRight(2), 2)
                            Else
                                .PcNo_90 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' PcNo(90) fills PcNo_91. An array of 90 elements, indices 0 to 89,
                            ' writes up to PcNo_90 and throws here, so the year numbers, Rfu and
                            ' the audit fields are never reached.
                            If Me.PcNo(90) IsNot Nothing Then
                                .PcNo_91 = QSSHPNET.VBStrToHPStr(Me.PcNo(90).PadRight(2), 2)
                            Else
                                .PcNo_91 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(91) IsNot Nothing Then
                                .PcNo_92 = QSSHPNET.VBStrToHPStr(Me.PcNo(91).PadRight(2), 2)
                            Else
                                .PcNo_92 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(92) IsNot Nothing Then
                                .PcNo_93 = QSSHPNET.VBStrToHPStr(Me.PcNo(92).PadRight(2), 2)
                            Else
                                .PcNo_93 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(93) IsNot Nothing Then
                                .PcNo_94 = QSSHPNET.VBStrToHPStr(Me.PcNo(93).PadRight(2), 2)
                            Else
                                .PcNo_94 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(94) IsNot Nothing Then
                                .PcNo_95 = QSSHPNET.VBStrToHPStr(Me.PcNo(94).PadRight(2), 2)
                            Else
                                .PcNo_95 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(95) IsNot Nothing Then
                                .PcNo_96 = QSSHPNET.VBStrToHPStr(Me.PcNo(95).PadRight(2), 2)
                            Else
                                .PcNo_96 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(96) IsNot Nothing Then
                                .PcNo_97 = QSSHPNET.VBStrToHPStr(Me.PcNo(96).PadRight(2), 2)
                            Else
                                .PcNo_97 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(97) IsNot Nothing Then
                                .PcNo_98 = QSSHPNET.VBStrToHPStr(Me.PcNo(97).PadRight(2), 2)
                            Else
                                .PcNo_98 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' PcNo(98) fills PcNo_99. A 99-element array passes this test and
                            ' throws one step later at PcNo(99), the last index this group reads.
                            If Me.PcNo(98) IsNot Nothing Then
                                .PcNo_99 = QSSHPNET.VBStrToHPStr(Me.PcNo(98).PadRight(2), 2)
                            Else
                                .PcNo_99 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' PcNo(99) is the highest index read, and it fills PcNo_100.
                            If Me.PcNo(99) IsNot Nothing Then
                                ' PcNo_100 completes the 200 characters of code input and brings
                                ' the running padded text count to 268. The year numbers that
                                ' follow go through the year converter and are not added to it.
                                .PcNo_100 = QSSHPNET.VBStrToHPStr(Me.PcNo(99).PadRight(2), 2)
                            Else
                                ' No element past index 99 is read, so an array of 120 codes
                                ' produces the same record as its first 100.
                                .PcNo_100 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' YrNo entries use the same year converter as Yr but with the pattern
                            ' "XX", although each is still padded to four characters. YrNo(k)
                            ' fills YrNo_(k+1), and YrNo must hold at least ten elements or the
                            ' read throws inside the Try.
                            If Me.YrNo(0) IsNot Nothing Then
                                ' YrNo(0) fills YrNo_1. This group runs after all 100 position
                                ' codes, so a YrNo array that is too short or Nothing throws only
                                ' once PcNo_1 to PcNo_100 are in place.
                                .YrNo_1 = QSSHPNET.VBStrToQDBIYear(Me.YrNo(0).PadRight(4), "XX")
                            Else
                                ' A Nothing year number reaches the converter as four spaces with
                                ' the pattern "XX". How that is encoded is left entirely to
                                ' VBStrToQDBIYear, as with a blank Yr.
                                .YrNo_1 = QSSHPNET.VBStrToQDBIYear(Space(4), "XX")
                            End If
                            ' A year number of "24" is padded to "24" plus two spaces before
                            ' conversion, while a four-character value such as "2024" passes
                            ' through PadRight(4) unchanged.
                            If Me.YrNo(1) IsNot Nothing Then
                                .YrNo_2 = QSSHPNET.VBStrToQDBIYear(Me.YrNo(1).PadRight(4), "XX")
                            Else
                                .YrNo_2 = QSSHPNET.VBStrToQDBIYear(Space(4), "XX")
                            End If
                            If Me.YrNo(2) IsNot Nothing Then
                                .YrNo_3 = QSSHPNET.VBStrToQDBIYear(Me.YrNo(2).PadRight(4), "XX")
                            Else
                                .YrNo_3 = QSSHPNET.VBStrToQDBIYear(Space(4), "XX")
                            End If
                            If Me.YrNo(3) IsNot Nothing Then
                                .YrNo_4 = QSSHPNET.VBStrToQDBIYear(Me.YrNo(3).PadRight(4), "XX")
                            Else
                                .YrNo_4 = QSSHPNET.VBStrToQDBIYear(Space(4), "XX")
                            End If
                            If Me.YrNo(4) IsNot Nothing Then
                                .YrNo_5 = QSSHPNET.VBStrToQDBIYear(Me.YrNo(4).PadRight(4), "XX")
                            Else
                                .YrNo_5 = QSSHPNET.VBStrToQDBIYear(Space(4), "XX")
                            End If
                            ' YrNo(5) fills YrNo_6. Every pair in this group uses padding of 4 and
                            ' the pattern "XX", so the pairs differ only in their index and target
                            ' field.
                            If Me.YrNo(5) IsNot Nothing Then
                                .YrNo_6 = QSSHPNET.VBStrToQDBIYear(Me.YrNo(5).PadRight(4), "XX")
                            Else
                                .YrNo_6 = QSSHPNET.VBStrToQDBIYear(Space(4), "XX")
                            End If
                            If Me.YrNo(6) IsNot Nothing Then
                                .YrNo_7 = QSSHPNET.VBStrToQDBIYear(Me.YrNo(6).PadRight(4), "XX")
                            Else
                                .YrNo_7 = QSSHPNET.VBStrToQDBIYear(Space(4), "XX")
                            End If
                            If Me.YrNo(7) IsNot Nothing Then
                                .YrNo_8 = QSSHPNET.VBStrToQDBIYear(Me.YrNo(7).PadRight(4), "XX")
                            Else
                                .YrNo_8 = QSSHPNET.VBStrToQDBIYear(Space(4), "XX")
                            End If
                            ' YrNo(8) fills YrNo_9. An array of nine year numbers writes YrNo_1 to
                            ' YrNo_9 and throws at the YrNo(9) test, so Rfu, AuditId, AuditDate
                            ' and AuditTime are not reached.
                            If Me.YrNo(8) IsNot Nothing Then
                                .YrNo_9 = QSSHPNET.VBStrToQDBIYear(Me.YrNo(8).PadRight(4), "XX")
                            Else
                                .YrNo_9 = QSSHPNET.VBStrToQDBIYear(Space(4), "XX")
                            End If
                            ' YrNo(9) is the last year number read, and it fills YrNo_10.
                            If Me.YrNo(9) IsNot Nothing Then
                                ' Elements of YrNo beyond index 9 are never read, as with Ps.
                                .YrNo_10 = QSSHPNET.VBStrToQDBIYear(Me.YrNo(9).PadRight(4), "XX")
                            Else
                                ' A Nothing tenth year number still produces a converted
                                ' four-space entry, so the group always yields ten assignments
                                ' once the array has at least ten elements.
                                .YrNo_10 = QSSHPNET.VBStrToQDBIYear(Space(4), "XX")
                            End If
                            ' Rfu is thirty characters wide in both layouts. When it is Nothing,
                            ' the field is thirty blanks.
                            If Me.Rfu IsNot Nothing Then
                                ' Rfu adds 30 characters, taking the running padded text count
                                ' from 268 to 298. A Rfu of 31 characters or more is not shortened
                                ' by PadRight(30).
                                .Rfu = QSSHPNET.VBStrToHPStr(Me.Rfu.PadRight(30), 30)
                            Else
                                ' Thirty blanks here match what PadRight(30) gives an empty Rfu,
                                ' so an empty Rfu and a Nothing Rfu are written alike.
                                .Rfu = QSSHPNET.VBStrToHPStr(Space(30), 30)
                            End If
                            ' AuditId is eight characters wide in this layout but four in the HP
                            ' branch. An eight-character identifier is padded to fit here whole,
                            ' while the HP branch hands the same value to a four-character field
                            ' at its full length.
                            If Me.AuditId IsNot Nothing Then
                                ' AuditId closes the padded text count at 298 + 8 = 306. An
                                ' identifier "AB12" becomes "AB12" followed by four spaces in this
                                ' layout.
                                .AuditId = QSSHPNET.VBStrToHPStr(Me.AuditId.PadRight(8), 8)
                            Else
                                ' Eight blanks match the PadRight(8) width above, so a Nothing
                                ' AuditId and an empty one give the same field.
                                .AuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                            End If
                            ' AuditDate and AuditTime are passed to their converters without a
                            ' null check, unlike the string members above. This layout uses the
                            ' unsigned-number converters, and the HP branch uses the COMP
                            ' converters for the same two members.
                            .AuditDate = QSSHPNET.VBDateToHPUnsignedNum(Me.AuditDate)
                            ' The arguments 8 and 0 are the same ones the HP branch passes to
                            ' VarToCOMP, and only the target converter differs.
                            .AuditTime = QSSHPNET.VarToHPUnsignedNum(Me.AuditTime, 8, 0)
                            ' The record string is taken only after every field has been assigned.
                            ' A failure at any earlier step leaves MTString unset and is raised
                            ' instead.
                            MTString = sQDBIInt.AsString
                        Catch ex As System.Exception
                            ' MsgBox is modal, so the ApplicationException below is raised only
                            ' after the user closes the box. The box shows the full stack trace as
                            ' well as the message.
                            MsgBox("Error in public AsString.  Class>PERPAY and structure>M_PN_DEF_PAY" + _
                            ".  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                            ' The new exception carries the original message and stack trace only
                            ' as text, joined by the "<stacktrace>" marker. The original exception
                            ' is not attached as the inner exception, so a caller cannot catch by
                            ' the original exception type and sees only ApplicationException.
                            Throw New ApplicationException("Error in public AsString.  Class>PERPAY" + _
                            " and structure>M_PN_DEF_PAY" + ".  message>" + ex.Message.ToString + "<stacktrace>" + _
                            ex.StackTrace.ToString)
                        End Try
                    End With
                ' Case Else makes the HP layout the default. An empty selector, a misspelled
                ' format name or any value other than "QDBI" lands here without any warning.
                Case Else
                    ' This branch differs from the QDBI branch only in Yr, YrNo, AuditId,
                    ' AuditDate and AuditTime. SeqNo, Paynam, Ps, PcNo and Rfu use the same widths
                    ' and conversions in both branches. The padded text fields here add up to 324
                    ' characters: SeqNo 2, Yr 2, Paynam 6, Ps 10 × 6 = 60, PcNo 100 × 2 = 200,
                    ' YrNo 10 × 2 = 20, Rfu 30 and AuditId 4. AuditDate and AuditTime are set
                    ' separately through numeric converters and are not part of that count.
                    With sHPInt
                        ' The HP branch has its own Try with the same Catch text, so its errors
                        ' are reported exactly like those of the QDBI branch. Assignments go only
                        ' to sHPInt, and sQDBIInt is neither read nor written in this branch.
                        Try
                            ' SeqNo is handled exactly as in the QDBI branch: two characters wide,
                            ' and blanks when Nothing.
                            If Me.SeqNo IsNot Nothing Then
                                ' SeqNo starts the HP padded text count at 2 characters. A SeqNo
                                ' of "7" is sent as "7 ", as in the other branch.
                                .SeqNo = QSSHPNET.VBStrToHPStr(Me.SeqNo.PadRight(2), 2)
                            Else
                                ' Two blanks for a Nothing SeqNo give the same result an empty
                                ' SeqNo gets through PadRight(2).
                                .SeqNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' Here Yr is a plain two-character text field with no year conversion.
                            ' A four-character value such as "2024" is not shortened by
                            ' PadRight(2) and reaches VBStrToHPStr at full length, where the width
                            ' argument of 2 is all that governs the result.
                            If Me.Yr IsNot Nothing Then
                                ' Yr adds 2 to the count, making 4. "24" passes through unchanged
                                ' and "5" becomes "5 ".
                                .Yr = QSSHPNET.VBStrToHPStr(Me.Yr.PadRight(2), 2)
                            Else
                                ' A Nothing Yr becomes two plain blanks with no year converter
                                ' involved, where the QDBI branch sends four blanks to
                                ' VBStrToQDBIYear.
                                .Yr = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' Paynam is six characters wide, as in the QDBI branch.
                            If Me.Paynam IsNot Nothing Then
                                ' Paynam brings the HP count to 4 + 6 = 10 characters. That is two
                                ' more than at the same point in the QDBI branch, because Yr is
                                ' counted here.
                                .Paynam = QSSHPNET.VBStrToHPStr(Me.Paynam.PadRight(6), 6)
                            Else
                                ' Space(6) here and PadRight(6) above must agree with the width
                                ' argument 6. Otherwise a Nothing Paynam and a short one would
                                ' hand VBStrToHPStr strings of different lengths.
                                .Paynam = QSSHPNET.VBStrToHPStr(Space(6), 6)
                            End If
                            ' Ps(0) to Ps(9) fill Ps_1 to Ps_10 with the same six-character width
                            ' and the same ten-element requirement as in the QDBI branch.
                            If Me.Ps(0) IsNot Nothing Then
                                ' Ps(0) fills Ps_1, and the count after it is 10 + 6 = 16. A
                                ' Nothing Ps array throws NullReferenceException at the test
                                ' above, after SeqNo, Yr and Paynam are assigned in sHPInt.
                                .Ps_1 = QSSHPNET.VBStrToHPStr(Me.Ps(0).PadRight(6), 6)
                            Else
                                ' Six blanks keep Ps_1 at full width when Ps(0) is Nothing, so the
                                ' later schedules keep their positions.
                                .Ps_1 = QSSHPNET.VBStrToHPStr(Space(6), 6)
                            End If
                            ' A one-element Ps array fails at this test, after Ps_1 is written.
                            If Me.Ps(1) IsNot Nothing Then
                                .Ps_2 = QSSHPNET.VBStrToHPStr(Me.Ps(1).PadRight(6), 6)
                            Else
                                .Ps_2 = QSSHPNET.VBStrToHPStr(Space(6), 6)
                            End If
                            If Me.Ps(2) IsNot Nothing Then
                                .Ps_3 = QSSHPNET.VBStrToHPStr(Me.Ps(2).PadRight(6), 6)
                            Else
                                .Ps_3 = QSSHPNET.VBStrToHPStr(Space(6), 6)
                            End If
                            If Me.Ps(3) IsNot Nothing Then
                                .Ps_4 = QSSHPNET.VBStrToHPStr(Me.Ps(3).PadRight(6), 6)
                            Else
                                .Ps_4 = QSSHPNET.VBStrToHPStr(Space(6), 6)
                            End If
                            ' Ps(4) fills Ps_5, and the count after it is 10 + 5 × 6 = 40.
                            If Me.Ps(4) IsNot Nothing Then
                                .Ps_5 = QSSHPNET.VBStrToHPStr(Me.Ps(4).PadRight(6), 6)
                            Else
                                .Ps_5 = QSSHPNET.VBStrToHPStr(Space(6), 6)
                            End If
                            If Me.Ps(5) IsNot Nothing Then
                                .Ps_6 = QSSHPNET.VBStrToHPStr(Me.Ps(5).PadRight(6), 6)
                            Else
                                .Ps_6 = QSSHPNET.VBStrToHPStr(Space(6), 6)
                            End If
                            If Me.Ps(6) IsNot Nothing Then
                                .Ps_7 = QSSHPNET.VBStrToHPStr(Me.Ps(6).PadRight(6), 6)
                            Else
                                .Ps_7 = QSSHPNET.VBStrToHPStr(Space(6), 6)
                            End If
                            If Me.Ps(7) IsNot Nothing Then
                                .Ps_8 = QSSHPNET.VBStrToHPStr(Me.Ps(7).PadRight(6), 6)
                            Else
                                .Ps_8 = QSSHPNET.VBStrToHPStr(Space(6), 6)
                            End If
                            ' Ps(8) fills Ps_9. A nine-element array throws at the test after this
                            ' one.
                            If Me.Ps(8) IsNot Nothing Then
                                .Ps_9 = QSSHPNET.VBStrToHPStr(Me.Ps(8).PadRight(6), 6)
                            Else
                                .Ps_9 = QSSHPNET.VBStrToHPStr(Space(6), 6)
                            End If
                            If Me.Ps(9) IsNot Nothing Then
                                ' With Ps_10 the schedules have added 60 characters and the HP
                                ' count reaches 70.
                                .Ps_10 = QSSHPNET.VBStrToHPStr(Me.Ps(9).PadRight(6), 6)
                            Else
                                ' A Nothing last schedule still yields six blanks, so missing
                                ' entries never bring the group below 60 characters.
                                .Ps_10 = QSSHPNET.VBStrToHPStr(Space(6), 6)
                            End If
                            ' PcNo(0) to PcNo(99) fill PcNo_1 to PcNo_100, two characters each,
                            ' with the same one-hundred-element requirement as in the QDBI branch.
                            If Me.PcNo(0) IsNot Nothing Then
                                ' PcNo(0) fills PcNo_1 and brings the count to 72. The Ps and PcNo
                                ' groups are the same in both branches, so a width edit made to
                                ' one branch belongs in the other as well.
                                .PcNo_1 = QSSHPNET.VBStrToHPStr(Me.PcNo(0).PadRight(2), 2)
                            Else
                                ' A Nothing first code gets two blanks. A Nothing PcNo array
                                ' throws at the test above, after all ten schedules are set.
                                .PcNo_1 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' A one-element PcNo array fails here, after PcNo_1 is written.
                            If Me.PcNo(1) IsNot Nothing Then
                                .PcNo_2 = QSSHPNET.VBStrToHPStr(Me.PcNo(1).PadRight(2), 2)
                            Else
                                .PcNo_2 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(2) IsNot Nothing Then
                                .PcNo_3 = QSSHPNET.VBStrToHPStr(Me.PcNo(2).PadRight(2), 2)
                            Else
                                .PcNo_3 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(3) IsNot Nothing Then
                                .PcNo_4 = QSSHPNET.VBStrToHPStr(Me.PcNo(3).PadRight(2), 2)
                            Else
                                .PcNo_4 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(4) IsNot Nothing Then
                                .PcNo_5 = QSSHPNET.VBStrToHPStr(Me.PcNo(4).PadRight(2), 2)
                            Else
                                .PcNo_5 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(5) IsNot Nothing Then
                                .PcNo_6 = QSSHPNET.VBStrToHPStr(Me.PcNo(5).PadRight(2), 2)
                            Else
                                .PcNo_6 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(6) IsNot Nothing Then
                                .PcNo_7 = QSSHPNET.VBStrToHPStr(Me.PcNo(6).PadRight(2), 2)
                            Else
                                .PcNo_7 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(7) IsNot Nothing Then
                                .PcNo_8 = QSSHPNET.VBStrToHPStr(Me.PcNo(7).PadRight(2), 2)
                            Else
                                .PcNo_8 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(8) IsNot Nothing Then
                                .PcNo_9 = QSSHPNET.VBStrToHPStr(Me.PcNo(8).PadRight(2), 2)
                            Else
                                .PcNo_9 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(9) IsNot Nothing Then
                                .PcNo_10 = QSSHPNET.VBStrToHPStr(Me.PcNo(9).PadRight(2), 2)
                            Else
                                .PcNo_10 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' PcNo(10) fills PcNo_11. A ten-element array, enough for Ps and YrNo,
                            ' throws here after PcNo_10, when the count stands at 70 + 20 = 90.
                            If Me.PcNo(10) IsNot Nothing Then
                                .PcNo_11 = QSSHPNET.VBStrToHPStr(Me.PcNo(10).PadRight(2), 2)
                            Else
                                .PcNo_11 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(11) IsNot Nothing Then
                                .PcNo_12 = QSSHPNET.VBStrToHPStr(Me.PcNo(11).PadRight(2), 2)
                            Else
                                .PcNo_12 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(12) IsNot Nothing Then
                                .PcNo_13 = QSSHPNET.VBStrToHPStr(Me.PcNo(12).PadRight(2), 2)
                            Else
                                .PcNo_13 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(13) IsNot Nothing Then
                                .PcNo_14 = QSSHPNET.VBStrToHPStr(Me.PcNo(13).PadRight(2), 2)
                            Else
                                .PcNo_14 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(14) IsNot Nothing Then
                                .PcNo_15 = QSSHPNET.VBStrToHPStr(Me.PcNo(14).PadRight(2), 2)
                            Else
                                .PcNo_15 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(15) IsNot Nothing Then
                                .PcNo_16 = QSSHPNET.VBStrToHPStr(Me.PcNo(15).PadRight(2), 2)
                            Else
                                .PcNo_16 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(16) IsNot Nothing Then
                                .PcNo_17 = QSSHPNET.VBStrToHPStr(Me.PcNo(16).PadRight(2), 2)
                            Else
                                .PcNo_17 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(17) IsNot Nothing Then
                                .PcNo_18 = QSSHPNET.VBStrToHPStr(Me.PcNo(17).PadRight(2), 2)
                            Else
                                .PcNo_18 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(18) IsNot Nothing Then
                                .PcNo_19 = QSSHPNET.VBStrToHPStr(Me.PcNo(18).PadRight(2), 2)
                            Else
                                .PcNo_19 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(19) IsNot Nothing Then
                                .PcNo_20 = QSSHPNET.VBStrToHPStr(Me.PcNo(19).PadRight(2), 2)
                            Else
                                .PcNo_20 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' PcNo(20) fills PcNo_21. With twenty codes done the count is 70 + 40
                            ' = 110.
                            If Me.PcNo(20) IsNot Nothing Then
                                .PcNo_21 = QSSHPNET.VBStrToHPStr(Me.PcNo(20).PadRight(2), 2)
                            Else
                                .PcNo_21 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(21) IsNot Nothing Then
                                .PcNo_22 = QSSHPNET.VBStrToHPStr(Me.PcNo(21).PadRight(2), 2)
                            Else
                                .PcNo_22 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(22) IsNot Nothing Then
                                .PcNo_23 = QSSHPNET.VBStrToHPStr(Me.PcNo(22).PadRight(2), 2)
                            Else
                                .PcNo_23 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(23) IsNot Nothing Then
                                .PcNo_24 = QSSHPNET.VBStrToHPStr(Me.PcNo(23).PadRight(2), 2)
                            Else
                                .PcNo_24 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(24) IsNot Nothing Then
                                .PcNo_25 = QSSHPNET.VBStrToHPStr(Me.PcNo(24).PadRight(2), 2)
                            Else
                                .PcNo_25 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(25) IsNot Nothing Then
                                .PcNo_26 = QSSHPNET.VBStrToHPStr(Me.PcNo(25).PadRight(2), 2)
                            Else
                                .PcNo_26 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(26) IsNot Nothing Then
                                .PcNo_27 = QSSHPNET.VBStrToHPStr(Me.PcNo(26).PadRight(2), 2)
                            Else
                                .PcNo_27 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(27) IsNot Nothing Then
                                .PcNo_28 = QSSHPNET.VBStrToHPStr(Me.PcNo(27).PadRight(2), 2)
                            Else
                                .PcNo_28 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(28) IsNot Nothing Then
                                .PcNo_29 = QSSHPNET.VBStrToHPStr(Me.PcNo(28).PadRight(2), 2)
                            Else
                                .PcNo_29 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(29) IsNot Nothing Then
                                .PcNo_30 = QSSHPNET.VBStrToHPStr(Me.PcNo(29).PadRight(2), 2)
                            Else
                                .PcNo_30 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' PcNo(30) fills PcNo_31. It follows 60 characters of code input, for
                            ' a count of 130.
                            If Me.PcNo(30) IsNot Nothing Then
                                .PcNo_31 = QSSHPNET.VBStrToHPStr(Me.PcNo(30).PadRight(2), 2)
                            Else
                                .PcNo_31 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(31) IsNot Nothing Then
                                .PcNo_32 = QSSHPNET.VBStrToHPStr(Me.PcNo(31).PadRight(2), 2)
                            Else
                                .PcNo_32 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(32) IsNot Nothing Then
                                .PcNo_33 = QSSHPNET.VBStrToHPStr(Me.PcNo(32).PadRight(2), 2)
                            Else
                                .PcNo_33 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(33) IsNot Nothing Then
                                .PcNo_34 = QSSHPNET.VBStrToHPStr(Me.PcNo(33).PadRight(2), 2)
                            Else
                                .PcNo_34 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(34) IsNot Nothing Then
                                .PcNo_35 = QSSHPNET.VBStrToHPStr(Me.PcNo(34).PadRight(2), 2)
                            Else
                                .PcNo_35 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(35) IsNot Nothing Then
                                .PcNo_36 = QSSHPNET.VBStrToHPStr(Me.PcNo(35).PadRight(2), 2)
                            Else
                                .PcNo_36 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(36) IsNot Nothing Then
                                .PcNo_37 = QSSHPNET.VBStrToHPStr(Me.PcNo(36).PadRight(2), 2)
                            Else
                                .PcNo_37 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(37) IsNot Nothing Then
                                .PcNo_38 = QSSHPNET.VBStrToHPStr(Me.PcNo(37).PadRight(2), 2)
                            Else
                                .PcNo_38 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(38) IsNot Nothing Then
                                .PcNo_39 = QSSHPNET.VBStrToHPStr(Me.PcNo(38).PadRight(2), 2)
                            Else
                                .PcNo_39 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(39) IsNot Nothing Then
                                .PcNo_40 = QSSHPNET.VBStrToHPStr(Me.PcNo(39).PadRight(2), 2)
                            Else
                                .PcNo_40 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' PcNo(40) fills PcNo_41. Forty codes put the count at 150.
                            If Me.PcNo(40) IsNot Nothing Then
                                .PcNo_41 = QSSHPNET.VBStrToHPStr(Me.PcNo(40).PadRight(2), 2)
                            Else
                                .PcNo_41 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(41) IsNot Nothing Then
                                .PcNo_42 = QSSHPNET.VBStrToHPStr(Me.PcNo(41).PadRight(2), 2)
                            Else
                                .PcNo_42 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(42) IsNot Nothing Then
                                .PcNo_43 = QSSHPNET.VBStrToHPStr(Me.PcNo(42).PadRight(2), 2)
                            Else
                                .PcNo_43 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(43) IsNot Nothing Then
                                .PcNo_44 = QSSHPNET.VBStrToHPStr(Me.PcNo(43).PadRight(2), 2)
                            Else
                                .PcNo_44 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(44) IsNot Nothing Then
                                .PcNo_45 = QSSHPNET.VBStrToHPStr(Me.PcNo(44).PadRight(2), 2)
                            Else
                                .PcNo_45 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(45) IsNot Nothing Then
                                .PcNo_46 = QSSHPNET.VBStrToHPStr(Me.PcNo(45).PadRight(2), 2)
                            Else
                                .PcNo_46 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(46) IsNot Nothing Then
                                .PcNo_47 = QSSHPNET.VBStrToHPStr(Me.PcNo(46).PadRight(2), 2)
                            Else
                                .PcNo_47 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(47) IsNot Nothing Then
                                .PcNo_48 = QSSHPNET.VBStrToHPStr(Me.PcNo(47).PadRight(2), 2)
                            Else
                                .PcNo_48 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(48) IsNot Nothing Then
                                .PcNo_49 = QSSHPNET.VBStrToHPStr(Me.PcNo(48).PadRight(2), 2)
                            Else
                                .PcNo_49 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(49) IsNot Nothing Then
                                .PcNo_50 = QSSHPNET.VBStrToHPStr(Me.PcNo(49).PadRight(2), 2)
                            Else
                                .PcNo_50 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' PcNo(50) fills PcNo_51. The first fifty codes make 100 characters
                            ' and a count of 170.
                            If Me.PcNo(50) IsNot Nothing Then
                                .PcNo_51 = QSSHPNET.VBStrToHPStr(Me.PcNo(50).PadRight(2), 2)
                            Else
                                .PcNo_51 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(51) IsNot Nothing Then
                                .PcNo_52 = QSSHPNET.VBStrToHPStr(Me.PcNo(51).PadRight(2), 2)
                            Else
                                .PcNo_52 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(52) IsNot Nothing Then
                                .PcNo_53 = QSSHPNET.VBStrToHPStr(Me.PcNo(52).PadRight(2), 2)
                            Else
                                .PcNo_53 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(53) IsNot Nothing Then
                                .PcNo_54 = QSSHPNET.VBStrToHPStr(Me.PcNo(53).PadRight(2), 2)
                            Else
                                .PcNo_54 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(54) IsNot Nothing Then
                                .PcNo_55 = QSSHPNET.VBStrToHPStr(Me.PcNo(54).PadRight(2), 2)
                            Else
                                .PcNo_55 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(55) IsNot Nothing Then
                                .PcNo_56 = QSSHPNET.VBStrToHPStr(Me.PcNo(55).PadRight(2), 2)
                            Else
                                .PcNo_56 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(56) IsNot Nothing Then
                                .PcNo_57 = QSSHPNET.VBStrToHPStr(Me.PcNo(56).PadRight(2), 2)
                            Else
                                .PcNo_57 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(57) IsNot Nothing Then
                                .PcNo_58 = QSSHPNET.VBStrToHPStr(Me.PcNo(57).PadRight(2), 2)
                            Else
                                .PcNo_58 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(58) IsNot Nothing Then
                                .PcNo_59 = QSSHPNET.VBStrToHPStr(Me.PcNo(58).PadRight(2), 2)
                            Else
                                .PcNo_59 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(59) IsNot Nothing Then
                                .PcNo_60 = QSSHPNET.VBStrToHPStr(Me.PcNo(59).PadRight(2), 2)
                            Else
                                .PcNo_60 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' PcNo(60) fills PcNo_61, at a count of 190 after sixty codes.
                            If Me.PcNo(60) IsNot Nothing Then
                                .PcNo_61 = QSSHPNET.VBStrToHPStr(Me.PcNo(60).PadRight(2), 2)
                            Else
                                .PcNo_61 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(61) IsNot Nothing Then
                                .PcNo_62 = QSSHPNET.VBStrToHPStr(Me.PcNo(61).PadRight(2), 2)
                            Else
                                .PcNo_62 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(62) IsNot Nothing Then
                                .PcNo_63 = QSSHPNET.VBStrToHPStr(Me.PcNo(62).PadRight(2), 2)
                            Else
                                .PcNo_63 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(63) IsNot Nothing Then
                                .PcNo_64 = QSSHPNET.VBStrToHPStr(Me.PcNo(63).PadRight(2), 2)
                            Else
                                .PcNo_64 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(64) IsNot Nothing Then
                                .PcNo_65 = QSSHPNET.VBStrToHPStr(Me.PcNo(64).PadRight(2), 2)
                            Else
                                .PcNo_65 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(65) IsNot Nothing Then
                                .PcNo_66 = QSSHPNET.VBStrToHPStr(Me.PcNo(65).PadRight(2), 2)
                            Else
                                .PcNo_66 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(66) IsNot Nothing Then
                                .PcNo_67 = QSSHPNET.VBStrToHPStr(Me.PcNo(66).PadRight(2), 2)
                            Else
                                .PcNo_67 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(67) IsNot Nothing Then
                                .PcNo_68 = QSSHPNET.VBStrToHPStr(Me.PcNo(67).PadRight(2), 2)
                            Else
                                .PcNo_68 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(68) IsNot Nothing Then
                                .PcNo_69 = QSSHPNET.VBStrToHPStr(Me.PcNo(68).PadRight(2), 2)
                            Else
                                .PcNo_69 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(69) IsNot Nothing Then
                                .PcNo_70 = QSSHPNET.VBStrToHPStr(Me.PcNo(69).PadRight(2), 2)
                            Else
                                .PcNo_70 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' PcNo(70) fills PcNo_71, at a count of 210 after seventy codes.
                            If Me.PcNo(70) IsNot Nothing Then
                                .PcNo_71 = QSSHPNET.VBStrToHPStr(Me.PcNo(70).PadRight(2), 2)
                            Else
                                .PcNo_71 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(71) IsNot Nothing Then
                                .PcNo_72 = QSSHPNET.VBStrToHPStr(Me.PcNo(71).PadRight(2), 2)
                            Else
                                .PcNo_72 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(72) IsNot Nothing Then
                                .PcNo_73 = QSSHPNET.VBStrToHPStr(Me.PcNo(72).PadRight(2), 2)
                            Else
                                .PcNo_73 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(73) IsNot Nothing Then
                                .PcNo_74 = QSSHPNET.VBStrToHPStr(Me.PcNo(73).PadRight(2), 2)
                            Else
                                .PcNo_74 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(74) IsNot Nothing Then
                                .PcNo_75 = QSSHPNET.VBStrToHPStr(Me.PcNo(74).PadRight(2), 2)
                            Else
                                .PcNo_75 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(75) IsNot Nothing Then
                                .PcNo_76 = QSSHPNET.VBStrToHPStr(Me.PcNo(75).PadRight(2), 2)
                            Else
                                .PcNo_76 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(76) IsNot Nothing Then
                                .PcNo_77 = QSSHPNET.VBStrToHPStr(Me.PcNo(76).PadRight(2), 2)
                            Else
                                .PcNo_77 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(77) IsNot Nothing Then
                                .PcNo_78 = QSSHPNET.VBStrToHPStr(Me.PcNo(77).PadRight(2), 2)
                            Else
                                .PcNo_78 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(78) IsNot Nothing Then
                                .PcNo_79 = QSSHPNET.VBStrToHPStr(Me.PcNo(78).PadRight(2), 2)
                            Else
                                .PcNo_79 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(79) IsNot Nothing Then
                                .PcNo_80 = QSSHPNET.VBStrToHPStr(Me.PcNo(79).PadRight(2), 2)
                            Else
                                .PcNo_80 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' PcNo(80) fills PcNo_81, at a count of 230 after eighty codes.
                            If Me.PcNo(80) IsNot Nothing Then
                                .PcNo_81 = QSSHPNET.VBStrToHPStr(Me.PcNo(80).PadRight(2), 2)
                            Else
                                .PcNo_81 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(81) IsNot Nothing Then
                                .PcNo_82 = QSSHPNET.VBStrToHPStr(Me.PcNo(81).PadRight(2), 2)
                            Else
                                .PcNo_82 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(82) IsNot Nothing Then
                                .PcNo_83 = QSSHPNET.VBStrToHPStr(Me.PcNo(82).PadRight(2), 2)
                            Else
                                .PcNo_83 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(83) IsNot Nothing Then
                                .PcNo_84 = QSSHPNET.VBStrToHPStr(Me.PcNo(83).PadRight(2), 2)
                            Else
                                .PcNo_84 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(84) IsNot Nothing Then
                                .PcNo_85 = QSSHPNET.VBStrToHPStr(Me.PcNo(84).PadRight(2), 2)
                            Else
                                .PcNo_85 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(85) IsNot Nothing Then
                                .PcNo_86 = QSSHPNET.VBStrToHPStr(Me.PcNo(85).PadRight(2), 2)
                            Else
                                .PcNo_86 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(86) IsNot Nothing Then
                                .PcNo_87 = QSSHPNET.VBStrToHPStr(Me.PcNo(86).PadRight(2), 2)
                            Else
                                .PcNo_87 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(87) IsNot Nothing Then
                                .PcNo_88 = QSSHPNET.VBStrToHPStr(Me.PcNo(87).PadRight(2), 2)
                            Else
                                .PcNo_88 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(88) IsNot Nothing Then
                                .PcNo_89 = QSSHPNET.VBStrToHPStr(Me.PcNo(88).PadRight(2), 2)
                            Else
                                .PcNo_89 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(89) IsNot Nothing Then
                                .PcNo_90 = QSSHPNET.VBStrToHPStr(Me.PcNo(89).PadRight(2), 2)
                            Else
                                .PcNo_90 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' PcNo(90) fills PcNo_91. An array of exactly 90 codes throws here, so
                            ' the year numbers and later fields of sHPInt are not assigned.
                            If Me.PcNo(90) IsNot Nothing Then
                                .PcNo_91 = QSSHPNET.VBStrToHPStr(Me.PcNo(90).PadRight(2), 2)
                            Else
                                .PcNo_91 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(91) IsNot Nothing Then
                                .PcNo_92 = QSSHPNET.VBStrToHPStr(Me.PcNo(91).PadRight(2), 2)
                            Else
                                .PcNo_92 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(92) IsNot Nothing Then
                                .PcNo_93 = QSSHPNET.VBStrToHPStr(Me.PcNo(92).PadRight(2), 2)
                            Else
                                .PcNo_93 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(93) IsNot Nothing Then
                                .PcNo_94 = QSSHPNET.VBStrToHPStr(Me.PcNo(93).PadRight(2), 2)
                            Else
                                .PcNo_94 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(94) IsNot Nothing Then
                                .PcNo_95 = QSSHPNET.VBStrToHPStr(Me.PcNo(94).PadRight(2), 2)
                            Else
                                .PcNo_95 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(95) IsNot Nothing Then
                                .PcNo_96 = QSSHPNET.VBStrToHPStr(Me.PcNo(95).PadRight(2), 2)
                            Else
                                .PcNo_96 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(96) IsNot Nothing Then
                                .PcNo_97 = QSSHPNET.VBStrToHPStr(Me.PcNo(96).PadRight(2), 2)
                            Else
                                .PcNo_97 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PcNo(97) IsNot Nothing Then
                                .PcNo_98 = QSSHPNET.VBStrToHPStr(Me.PcNo(97).PadRight(2), 2)
                            Else
                                .PcNo_98 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' PcNo(98) fills PcNo_99. A 99-element array throws at the next test.
                            If Me.PcNo(98) IsNot Nothing Then
                                .PcNo_99 = QSSHPNET.VBStrToHPStr(Me.PcNo(98).PadRight(2), 2)
                            Else
                                .PcNo_99 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' PcNo(99) is the last position code read, and it fills PcNo_100.
                            If Me.PcNo(99) IsNot Nothing Then
                                ' PcNo_100 completes the codes, and the count is 70 + 200 = 270.
                                .PcNo_100 = QSSHPNET.VBStrToHPStr(Me.PcNo(99).PadRight(2), 2)
                            Else
                                ' Indices above 99 are not read, so any extra codes are left out
                                ' of this record too.
                                .PcNo_100 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' YrNo is written as two-character text in this layout, with no year
                            ' converter and no pattern argument, while the QDBI branch pads the
                            ' same values to four and converts them. YrNo must still hold at least
                            ' ten elements.
                            If Me.YrNo(0) IsNot Nothing Then
                                ' YrNo(0) fills YrNo_1 and adds 2, for a count of 272. A year
                                ' number "24" is sent as "24", while a four-character one such as
                                ' "2024" keeps its length through PadRight(2).
                                .YrNo_1 = QSSHPNET.VBStrToHPStr(Me.YrNo(0).PadRight(2), 2)
                            Else
                                ' A Nothing year number becomes two plain blanks, with no pattern
                                ' and no year conversion.
                                .YrNo_1 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' A one-element YrNo array throws here, after all 100 position codes
                            ' and YrNo_1 are set.
                            If Me.YrNo(1) IsNot Nothing Then
                                .YrNo_2 = QSSHPNET.VBStrToHPStr(Me.YrNo(1).PadRight(2), 2)
                            Else
                                .YrNo_2 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.YrNo(2) IsNot Nothing Then
                                .YrNo_3 = QSSHPNET.VBStrToHPStr(Me.YrNo(2).PadRight(2), 2)
                            Else
                                .YrNo_3 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.YrNo(3) IsNot Nothing Then
                                .YrNo_4 = QSSHPNET.VBStrToHPStr(Me.YrNo(3).PadRight(2), 2)
                            Else
                                .YrNo_4 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.YrNo(4) IsNot Nothing Then
                                .YrNo_5 = QSSHPNET.VBStrToHPStr(Me.YrNo(4).PadRight(2), 2)
                            Else
                                .YrNo_5 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' YrNo(5) fills YrNo_6. Six year numbers give 12 characters and a
                            ' count of 282.
                            If Me.YrNo(5) IsNot Nothing Then
                                .YrNo_6 = QSSHPNET.VBStrToHPStr(Me.YrNo(5).PadRight(2), 2)
                            Else
                                .YrNo_6 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.YrNo(6) IsNot Nothing Then
                                .YrNo_7 = QSSHPNET.VBStrToHPStr(Me.YrNo(6).PadRight(2), 2)
                            Else
                                .YrNo_7 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.YrNo(7) IsNot Nothing Then
                                .YrNo_8 = QSSHPNET.VBStrToHPStr(Me.YrNo(7).PadRight(2), 2)
                            Else
                                .YrNo_8 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' YrNo(8) fills YrNo_9. A nine-element array throws at the next test,
                            ' leaving Rfu, AuditId and the audit values unassigned in sHPInt.
                            If Me.YrNo(8) IsNot Nothing Then
                                .YrNo_9 = QSSHPNET.VBStrToHPStr(Me.YrNo(8).PadRight(2), 2)
                            Else
                                .YrNo_9 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' YrNo(9) fills YrNo_10, the last year number in this layout.
                            If Me.YrNo(9) IsNot Nothing Then
                                ' The tenth year number brings the group to 20 characters and the
                                ' count to 290.
                                .YrNo_10 = QSSHPNET.VBStrToHPStr(Me.YrNo(9).PadRight(2), 2)
                            Else
                                ' No element past index 9 is read, matching the QDBI branch.
                                .YrNo_10 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' Rfu is thirty characters wide in both layouts, and blanks when
                            ' Nothing.
                            If Me.Rfu IsNot Nothing Then
                                ' Rfu adds 30, for a count of 320. A value longer than 30
                                ' characters is not cut by PadRight(30).
                                .Rfu = QSSHPNET.VBStrToHPStr(Me.Rfu.PadRight(30), 30)
                            Else
                                ' Space(30) and PadRight(30) on an empty string give the same
                                ' thirty spaces, so an empty Rfu and a Nothing Rfu cannot be told
                                ' apart in the HP record.
                                .Rfu = QSSHPNET.VBStrToHPStr(Space(30), 30)
                            End If
                            ' AuditId is four characters wide here, against eight in the QDBI
                            ' branch. An identifier of five to eight characters, which the QDBI
                            ' layout holds whole, reaches VBStrToHPStr here longer than the width
                            ' it is given.
                            If Me.AuditId IsNot Nothing Then
                                ' AuditId closes the text count at 320 + 4 = 324. "AB" becomes
                                ' "AB" plus two spaces, and "AB12" fits exactly with no padding.
                                .AuditId = QSSHPNET.VBStrToHPStr(Me.AuditId.PadRight(4), 4)
                            Else
                                ' Space(4) matches the width argument 4. If this width changes,
                                ' the PadRight above and this Space call have to change with it.
                                .AuditId = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If
                            ' The COMP converters are used here for AuditDate and AuditTime
                            ' instead of the unsigned-number converters of the QDBI branch.
                            ' Neither member is checked for Nothing first.
                            .AuditDate = QSSHPNET.VBDateToCOMP(Me.AuditDate)
                            ' The arguments 8 and 0 match the QDBI branch's call to
                            ' VarToHPUnsignedNum.
                            .AuditTime = QSSHPNET.VarToCOMP(Me.AuditTime, 8, 0)
                            ' As in the QDBI branch, the record string is read only after every
                            ' field is assigned.
                            MTString = sHPInt.AsString
                        Catch ex As System.Exception
                            ' This text is identical to the one in the QDBI branch and does not
                            ' include the selector value, so a report does not show which layout
                            ' was being built.
                            MsgBox("Error in public AsString.  Class>PERPAY and structure>M_PN_DEF_PAY" + _
                            ".  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                            ' As in the QDBI branch, the original exception survives only as
                            ' message and stack-trace text. It is not attached as the inner
                            ' exception, and callers see an ApplicationException.
                            Throw New ApplicationException("Error in public AsString.  Class>PERPAY" + _
                            " and structure>M_PN_DEF_PAY" + ".  message>" + ex.Message.ToString + "<stacktrace>" + _
                            ex.StackTrace.ToString)
                        End Try
                    End With
            End Select
            ' This is reached only when the selected branch finished without an exception, so
            ' MTString always holds the result of sQDBIInt.AsString or sHPInt.AsString.
            Return MTString
        End Function
    End Structure
End Class
