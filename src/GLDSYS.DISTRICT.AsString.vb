Option Strict Off
Option Explicit On

Imports LorroZo.QSSNETBase

Partial Public Class GLDSYS

    Partial Public Structure DISTRICT
        Implements QSSNETBase.IMasterfileRetriever
        '
        Public Function AsString(ByVal DataFormatString As String) As String Implements QSSNETBase.IMasterfileRetriever.AsString
            '
            Select Case Trim(UCase(DataFormatString))
                '
                Case "QDBI"

                    ' Reached when DataFormatString is QDBI in any letter case and with any
                    ' surrounding spaces, for example " qdbi ". Every field conversion in this
                    ' branch runs inside this Try, so a failure in any one field ends the call
                    ' with an exception and no string is returned.
                    Try

                        ' Each field of sQDBIInt is overwritten in turn, and the result is
                        ' read from sQDBIInt.AsString only after the last assignment. Nothing
                        ' here clears sQDBIInt first, so every field of the layout has to be
                        ' assigned below for the output to depend only on this record.
                        With sQDBIInt
                            '
                            ' no is string natural right
                            If Me.No IsNot Nothing Then
                                ' No is padded only to one character, which turns an empty
                                ' string into a single space. InflateString is then asked for
                                ' a three-character field with "0" as the fill argument. For
                                ' No = "7" the call receives "7", a width of 3 and the fill
                                ' "0". The HP branch writes No as plain two-character text
                                ' instead, so the same value takes 3 characters here and 2
                                ' there.
                                .No = QSSHPNET.InflateString(Me.No.PadRight(1), 3, "0", False)
                            Else
                                ' A Nothing No still goes through the same InflateString call,
                                ' as a single space. The QDBI field is built by the same
                                ' three-character path with "0" as the fill argument, rather
                                ' than being written as blanks directly.
                                .No = QSSHPNET.InflateString(Space(1), 3, "0", False)
                            End If
                            ' yr_no is string natural right
                            If Me.YrNo IsNot Nothing Then
                                ' YrNo goes through VBStrToQDBIYear with the "XXXX" argument,
                                ' where the HP branch stores it as two characters of plain
                                ' text. Keep the argument the same on this line and on the
                                ' Else line, so a present year and an absent one are converted
                                ' by the same rule.
                                .YrNo = QSSHPNET.VBStrToQDBIYear(Me.YrNo.PadRight(1), "XXXX")
                            Else
                                ' A Nothing YrNo is passed as one space to the same year
                                ' conversion, so this field is always produced by
                                ' VBStrToQDBIYear.
                                .YrNo = QSSHPNET.VBStrToQDBIYear(Space(1), "XXXX")
                            End If
                            ' 30 name is string natural right
                            If Me.Name IsNot Nothing Then
                                ' PadRight only ever lengthens a string. "LINCOLN USD", 11
                                ' characters, becomes those 11 plus 19 spaces, 30 in all. A
                                ' 35-character name is passed on at full length, and any cut
                                ' to 30 is left to VBStrToHPStr.
                                .Name = QSSHPNET.VBStrToHPStr(Me.Name.PadRight(30), 30)
                            Else
                                ' A Nothing Name becomes 30 spaces, the same text an empty
                                ' string gives through PadRight(30). The record therefore
                                ' cannot tell an unset name from a blank one.
                                .Name = QSSHPNET.VBStrToHPStr(Space(30), 30)
                            End If
                            ' 2 status1 is string natural right
                            If Me.Status1 IsNot Nothing Then
                                ' Status1 through Status3 are 2 characters in both layouts. A
                                ' one-letter status such as "A" is sent as "A" plus a space,
                                ' letter first.
                                .Status1 = QSSHPNET.VBStrToHPStr(Me.Status1.PadRight(2), 2)
                            Else
                                ' Runs only when Status1 is Nothing. Space(2) gives VBStrToHPStr
                                ' the same two blanks that an empty Status1 gets from PadRight(2),
                                ' so the finished record cannot show which of the two cases it
                                ' came from.
                                .Status1 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' 2 status2 is string natural right
                            If Me.Status2 IsNot Nothing Then
                                ' A Status2 of "AB" fills both characters and passes through
                                ' PadRight(2) unchanged. "ABC" also stays at three characters,
                                ' because PadRight never shortens, so the width argument 2 is the
                                ' only width limit VBStrToHPStr is given.
                                .Status2 = QSSHPNET.VBStrToHPStr(Me.Status2.PadRight(2), 2)
                            Else
                                ' The width in Space(2) matches the width argument 2. A Nothing
                                ' Status2 therefore reaches VBStrToHPStr at the same length as any
                                ' padded value of one or two characters.
                                .Status2 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' 2 status3 is string natural right
                            If Me.Status3 IsNot Nothing Then
                                ' Status3 follows the same two-character rule as Status1 and
                                ' Status2. "X" is sent as "X" plus one space, never as a space
                                ' followed by "X".
                                .Status3 = QSSHPNET.VBStrToHPStr(Me.Status3.PadRight(2), 2)
                            Else
                                ' If the Status3 width ever changes, the Space here, the PadRight
                                ' above and both width arguments must change together. Otherwise a
                                ' Nothing Status3 and a present one reach the converter at
                                ' different lengths.
                                .Status3 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' 1 COLLAPSE_LEVEL is string natural right
                            If Me.CollapseLevel IsNot Nothing Then
                                ' An empty CollapseLevel and a Nothing one both reach
                                ' VBStrToHPStr as a single space. A value of two or more
                                ' characters passes PadRight(1) unchanged.
                                .CollapseLevel = QSSHPNET.VBStrToHPStr(Me.CollapseLevel.PadRight(1), 1)
                            Else
                                ' A Nothing CollapseLevel is sent as one blank. An empty value and
                                ' a single space give the same input, so all three cases look
                                ' alike in the record.
                                .CollapseLevel = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' 1 NO_COLLAPSE_OPTION is string natural right
                            If Me.NoCollapseOption IsNot Nothing Then
                                ' NoCollapseOption is one character, like CollapseLevel. "N"
                                ' passes PadRight(1) unchanged, and "" becomes " " before
                                ' VBStrToHPStr sees it.
                                .NoCollapseOption = QSSHPNET.VBStrToHPStr(Me.NoCollapseOption.PadRight(1), 1)
                            Else
                                ' Runs only for a Nothing NoCollapseOption. The single space
                                ' matches the width argument 1 used on the Then line.
                                .NoCollapseOption = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' gl_di_no is string natural right
                            If Me.GlDiNo IsNot Nothing Then
                                ' Unlike No, which is padded only to one character, GlDiNo is
                                ' space-padded to the full three before InflateString sees it.
                                ' So "5" arrives as "5" followed by two spaces, not as "5"
                                ' alone. Changing either padding width changes what
                                ' InflateString receives. The HP branch keeps GlDiNo as
                                ' two-character text with no InflateString call.
                                .GlDiNo = QSSHPNET.InflateString(Me.GlDiNo.PadRight(3), 3, "0", False)
                            Else
                                ' A Nothing GlDiNo sends three spaces to the same
                                ' InflateString call, with the same width 3 and "0" fill
                                ' argument as a present value.
                                .GlDiNo = QSSHPNET.InflateString(Space(3), 3, "0", False)
                            End If

                            ' 2 ACTBAL_FLAG is string natural right
                            If Me.ActbalFlag IsNot Nothing Then
                                ' ActbalFlag is two characters in both layouts; "Y" goes out
                                ' as "Y" plus a space.
                                .ActbalFlag = QSSHPNET.VBStrToHPStr(Me.ActbalFlag.PadRight(2), 2)
                            Else
                                ' A Nothing ActbalFlag is written as two spaces, which is also the
                                ' input a blank two-character flag would give.
                                .ActbalFlag = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' 8 OVERIDE_PWD is string natural right
                            If Me.OveridePwd IsNot Nothing Then
                                ' OveridePwd is eight characters in both layouts. A
                                ' six-character value gains two trailing spaces, and a Nothing
                                ' value becomes eight spaces.
                                .OveridePwd = QSSHPNET.VBStrToHPStr(Me.OveridePwd.PadRight(8), 8)
                            Else
                                ' Space(8) here and PadRight(8) above must keep the same width as
                                ' the argument 8. That way an absent override and a short one both
                                ' reach VBStrToHPStr eight characters long.
                                .OveridePwd = QSSHPNET.VBStrToHPStr(Space(8), 8)
                            End If
                            ' 2 MAPPING_BEG is string array_x natural right
                            If Me.MappingBeg(0) IsNot Nothing Then
                                ' MappingBeg is written as text, not as a number, so a value
                                ' of "5" goes out as "5" plus a space, with the digit first.
                                ' All 16 entries are written on every call regardless of
                                ' AcNoFields, which these blocks never read.
                                .MappingBeg_1 = QSSHPNET.VBStrToHPStr(Me.MappingBeg(0).PadRight(2), 2)
                            Else
                                ' Only the entry itself is tested for Nothing, not the array
                                ' reference. A Nothing MappingBeg array therefore throws on
                                ' the If line above before this Else can run.
                                .MappingBeg_1 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' Index 1 fills slot _2. The arrays are zero-based and the layout
                            ' slots are numbered from 1, so each index here is one less than
                            ' its slot suffix. Keep that offset in every one of these
                            ' sixteen-entry blocks.
                            If Me.MappingBeg(1) IsNot Nothing Then
                                ' Slots are filled in index order from 0 to 15. When an array
                                ' is too short, the exception comes at the first index past
                                ' its end, and the slots before that index have already been
                                ' written into sQDBIInt.
                                .MappingBeg_2 = QSSHPNET.VBStrToHPStr(Me.MappingBeg(1).PadRight(2), 2)
                            Else
                                ' This tests only entry 1 for Nothing. Each entry is tested on its
                                ' own, so a Nothing in the middle of MappingBeg blanks only its
                                ' own slot and leaves its neighbours as given.
                                .MappingBeg_2 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' Entry 2 goes to slot _3. With a three-element MappingBeg this is the
                            ' last test that succeeds, and the next test, on index 3, throws after
                            ' slots _1 to _3 have been written.
                            If Me.MappingBeg(2) IsNot Nothing Then
                                ' A two-digit value such as "12" fills the slot exactly. "9"
                                ' becomes "9" plus a space rather than " 9", because PadRight adds
                                ' its spaces on the right.
                                .MappingBeg_3 = QSSHPNET.VBStrToHPStr(Me.MappingBeg(2).PadRight(2), 2)
                            Else
                                ' Taken when MappingBeg(2) is Nothing. Slot _3 gets two blanks,
                                ' the same as for an empty string.
                                .MappingBeg_3 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' Index 3 fills slot _4. A MappingBeg of exactly three elements throws
                            ' IndexOutOfRangeException on this test, which sends control to the
                            ' Catch at the end of this branch.
                            If Me.MappingBeg(3) IsNot Nothing Then
                                ' The value read on the If line is read again here. Both reads use
                                ' index 3, so the element tested for Nothing is the same one that
                                ' gets padded.
                                .MappingBeg_4 = QSSHPNET.VBStrToHPStr(Me.MappingBeg(3).PadRight(2), 2)
                            Else
                                ' Two spaces for a Nothing entry 3. The pad width and the argument
                                ' stay at 2, as for every MappingBeg slot.
                                .MappingBeg_4 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' Index 4 goes to slot _5. An array built with only four elements,
                            ' indexes 0 to 3, stops on this line.
                            If Me.MappingBeg(4) IsNot Nothing Then
                                ' "07" keeps its leading zero, because the value is padded as text
                                ' and is never parsed as a number.
                                .MappingBeg_5 = QSSHPNET.VBStrToHPStr(Me.MappingBeg(4).PadRight(2), 2)
                            Else
                                ' A Nothing entry 4 becomes two blanks in slot _5.
                                .MappingBeg_5 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' Index 5 is tested before slot _6 is written. If this element cannot
                            ' be read, slots _1 to _5 already hold this call's values while _6 to
                            ' _16 still hold whatever sQDBIInt had before.
                            If Me.MappingBeg(5) IsNot Nothing Then
                                ' A three-character entry such as "123" reaches VBStrToHPStr at
                                ' full length, since PadRight(2) leaves it unchanged.
                                .MappingBeg_6 = QSSHPNET.VBStrToHPStr(Me.MappingBeg(5).PadRight(2), 2)
                            Else
                                ' A Nothing entry 5 gives two spaces, the same as "" or "  " would
                                ' give.
                                .MappingBeg_6 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' Index 6 fills slot _7, keeping the one-step offset between the
                            ' zero-based array and the slots numbered from 1.
                            If Me.MappingBeg(6) IsNot Nothing Then
                                ' The same PadRight(2) and width 2 are used for every entry, so no
                                ' MappingBeg slot can be wider than another on the way in.
                                .MappingBeg_7 = QSSHPNET.VBStrToHPStr(Me.MappingBeg(6).PadRight(2), 2)
                            Else
                                ' A Nothing entry 6 is written as two blanks in slot _7.
                                .MappingBeg_7 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' Index 7 is the eighth element. An array of eight elements, 0 to 7,
                            ' still passes this test and fails on the next one.
                            If Me.MappingBeg(7) IsNot Nothing Then
                                ' "1" becomes "1 " in slot _8. The number-like text is stored
                                ' exactly as typed, not right-aligned.
                                .MappingBeg_8 = QSSHPNET.VBStrToHPStr(Me.MappingBeg(7).PadRight(2), 2)
                            Else
                                ' Two spaces stand in for a Nothing entry 7.
                                .MappingBeg_8 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' Index 8 goes to slot _9, the first slot in the second half of the
                            ' sixteen.
                            If Me.MappingBeg(8) IsNot Nothing Then
                                ' Entry 8 follows the same rule as the others: padded on the right
                                ' to 2, with width 2 passed along.
                                .MappingBeg_9 = QSSHPNET.VBStrToHPStr(Me.MappingBeg(8).PadRight(2), 2)
                            Else
                                ' A Nothing entry 8 yields two blanks.
                                .MappingBeg_9 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' Index 9 maps to slot _10. Here the slot suffix has two digits while
                            ' the index still has one, so the difference of one is easy to miss
                            ' when editing.
                            If Me.MappingBeg(9) IsNot Nothing Then
                                ' The value written into _10 comes from index 9, not index 10.
                                ' Copying this block and changing only one of the two numbers
                                ' would shift an entry into the wrong slot.
                                .MappingBeg_10 = QSSHPNET.VBStrToHPStr(Me.MappingBeg(9).PadRight(2), 2)
                            Else
                                ' Two spaces for a Nothing entry 9.
                                .MappingBeg_10 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' Index 10 fills slot _11. An eleven-element MappingBeg, indexes 0 to
                            ' 10, passes here and throws at index 11.
                            If Me.MappingBeg(10) IsNot Nothing Then
                                ' Entry 10 is padded to two characters on the right, so "3"
                                ' becomes "3 ".
                                .MappingBeg_11 = QSSHPNET.VBStrToHPStr(Me.MappingBeg(10).PadRight(2), 2)
                            Else
                                ' A Nothing entry 10 becomes two blanks in slot _11.
                                .MappingBeg_11 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' Index 11 goes to slot _12.
                            If Me.MappingBeg(11) IsNot Nothing Then
                                ' The read of index 11 here repeats the one in the If test. Both
                                ' must use the same index, or a Nothing test would guard a
                                ' different element from the one padded.
                                .MappingBeg_12 = QSSHPNET.VBStrToHPStr(Me.MappingBeg(11).PadRight(2), 2)
                            Else
                                ' Slot _12 gets two spaces when entry 11 is Nothing.
                                .MappingBeg_12 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' Index 12 maps to slot _13. A twelve-element array throws here.
                            If Me.MappingBeg(12) IsNot Nothing Then
                                ' "45" fills slot _13 exactly, and "4" gets one trailing space.
                                .MappingBeg_13 = QSSHPNET.VBStrToHPStr(Me.MappingBeg(12).PadRight(2), 2)
                            Else
                                ' Two blanks stand in for a Nothing entry 12.
                                .MappingBeg_13 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' Index 13 fills slot _14.
                            If Me.MappingBeg(13) IsNot Nothing Then
                                ' Entry 13 is padded and sized the same way as entries 0 to 12.
                                .MappingBeg_14 = QSSHPNET.VBStrToHPStr(Me.MappingBeg(13).PadRight(2), 2)
                            Else
                                ' A Nothing entry 13 gives two spaces.
                                .MappingBeg_14 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' Index 14 goes to slot _15, the second to last of the sixteen.
                            If Me.MappingBeg(14) IsNot Nothing Then
                                ' Entry 14 is padded on the right to two characters, with width 2
                                ' passed to the converter.
                                .MappingBeg_15 = QSSHPNET.VBStrToHPStr(Me.MappingBeg(14).PadRight(2), 2)
                            Else
                                ' Slot _15 gets two blanks when entry 14 is Nothing.
                                .MappingBeg_15 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' This is the last MappingBeg test. Elements past index 15 are never
                            ' read, so a longer array is accepted and its extra entries are
                            ' ignored.
                            If Me.MappingBeg(15) IsNot Nothing Then
                                ' Index 15 is the highest one read. A MappingBeg array with 16
                                ' elements passes. One with 15 fails on this index with
                                ' IndexOutOfRangeException, and a Nothing array fails on index
                                ' 0 with NullReferenceException. The Catch below shows and
                                ' rethrows both.
                                .MappingBeg_16 = QSSHPNET.VBStrToHPStr(Me.MappingBeg(15).PadRight(2), 2)
                            Else
                                ' A Nothing entry 15 fills slot _16 with two spaces, which closes
                                ' the 32 characters of MappingBeg input.
                                .MappingBeg_16 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' 2 MAPPING_LEN is string array_x natural right
                            If Me.MappingLen(0) IsNot Nothing Then
                                ' MappingLen is also 2-character text, not a number. Sixteen
                                ' entries of 2 characters make 32 characters, and a
                                ' three-character value such as "100" reaches VBStrToHPStr
                                ' without being shortened by PadRight.
                                .MappingLen_1 = QSSHPNET.VBStrToHPStr(Me.MappingLen(0).PadRight(2), 2)
                            Else
                                ' A Nothing MappingLen entry becomes two spaces, the same text
                                ' an empty string produces.
                                .MappingLen_1 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' MappingLen starts its own run of sixteen tests. A MappingLen that is
                            ' too short fails here even when MappingBeg had all sixteen elements,
                            ' because the two arrays are checked separately.
                            If Me.MappingLen(1) IsNot Nothing Then
                                ' Entry 1 of MappingLen goes to slot _2, the same index-plus-one
                                ' rule as MappingBeg.
                                .MappingLen_2 = QSSHPNET.VBStrToHPStr(Me.MappingLen(1).PadRight(2), 2)
                            Else
                                ' Two spaces for a Nothing MappingLen entry 1.
                                .MappingLen_2 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' Index 2 fills slot _3. A two-element MappingLen throws
                            ' IndexOutOfRangeException on this test, after _1 and _2 are written.
                            If Me.MappingLen(2) IsNot Nothing Then
                                ' "10" fills the two characters exactly, while "8" becomes "8"
                                ' plus a space.
                                .MappingLen_3 = QSSHPNET.VBStrToHPStr(Me.MappingLen(2).PadRight(2), 2)
                            Else
                                ' A Nothing entry 2 is written as two blanks.
                                .MappingLen_3 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' Index 3 maps to slot _4.
                            If Me.MappingLen(3) IsNot Nothing Then
                                ' Entry 3 is padded on the right to two characters.
                                .MappingLen_4 = QSSHPNET.VBStrToHPStr(Me.MappingLen(3).PadRight(2), 2)
                            Else
                                ' Slot _4 gets two spaces for a Nothing entry 3.
                                .MappingLen_4 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' Index 4 goes to slot _5.
                            If Me.MappingLen(4) IsNot Nothing Then
                                ' MappingLen entries are read as text here. A value such as "05"
                                ' keeps its leading zero.
                                .MappingLen_5 = QSSHPNET.VBStrToHPStr(Me.MappingLen(4).PadRight(2), 2)
                            Else
                                ' A Nothing entry 4 becomes two blanks.
                                .MappingLen_5 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' Index 5 fills slot _6.
                            If Me.MappingLen(5) IsNot Nothing Then
                                ' Entry 5 passes through PadRight(2) and VBStrToHPStr at width 2.
                                .MappingLen_6 = QSSHPNET.VBStrToHPStr(Me.MappingLen(5).PadRight(2), 2)
                            Else
                                ' Two spaces stand in for a Nothing entry 5.
                                .MappingLen_6 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' Index 6 maps to slot _7.
                            If Me.MappingLen(6) IsNot Nothing Then
                                ' Entry 6 is padded the same way as the entries before it.
                                .MappingLen_7 = QSSHPNET.VBStrToHPStr(Me.MappingLen(6).PadRight(2), 2)
                            Else
                                ' A Nothing entry 6 gives two blanks in slot _7.
                                .MappingLen_7 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' Index 7 goes to slot _8.
                            If Me.MappingLen(7) IsNot Nothing Then
                                ' "2" becomes "2 " in slot _8, padded on the right and not on the
                                ' left.
                                .MappingLen_8 = QSSHPNET.VBStrToHPStr(Me.MappingLen(7).PadRight(2), 2)
                            Else
                                ' Slot _8 gets two spaces when entry 7 is Nothing.
                                .MappingLen_8 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' Index 8 fills slot _9. A MappingLen of eight elements stops on this
                            ' test.
                            If Me.MappingLen(8) IsNot Nothing Then
                                ' Entry 8 is padded on the right to two characters.
                                .MappingLen_9 = QSSHPNET.VBStrToHPStr(Me.MappingLen(8).PadRight(2), 2)
                            Else
                                ' A Nothing entry 8 becomes two blanks.
                                .MappingLen_9 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' Index 9 maps to slot _10, where the suffix first has two digits.
                            If Me.MappingLen(9) IsNot Nothing Then
                                ' The slot suffix is 10 and the index is 9. The two numbers differ
                                ' by one on every line of this block.
                                .MappingLen_10 = QSSHPNET.VBStrToHPStr(Me.MappingLen(9).PadRight(2), 2)
                            Else
                                ' Two spaces for a Nothing entry 9.
                                .MappingLen_10 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' Index 10 goes to slot _11.
                            If Me.MappingLen(10) IsNot Nothing Then
                                ' Entry 10 is sent padded to two characters with width 2.
                                .MappingLen_11 = QSSHPNET.VBStrToHPStr(Me.MappingLen(10).PadRight(2), 2)
                            Else
                                ' A Nothing entry 10 yields two blanks.
                                .MappingLen_11 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' Index 11 fills slot _12.
                            If Me.MappingLen(11) IsNot Nothing Then
                                ' Entry 11 follows the same padding rule as entry 0.
                                .MappingLen_12 = QSSHPNET.VBStrToHPStr(Me.MappingLen(11).PadRight(2), 2)
                            Else
                                ' Slot _12 gets two spaces when entry 11 is Nothing.
                                .MappingLen_12 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' Index 12 maps to slot _13.
                            If Me.MappingLen(12) IsNot Nothing Then
                                ' "99" fills slot _13 exactly. "100" would stay at three
                                ' characters after PadRight(2).
                                .MappingLen_13 = QSSHPNET.VBStrToHPStr(Me.MappingLen(12).PadRight(2), 2)
                            Else
                                ' A Nothing entry 12 becomes two blanks.
                                .MappingLen_13 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' Index 13 goes to slot _14.
                            If Me.MappingLen(13) IsNot Nothing Then
                                ' Entry 13 is padded on the right to two characters.
                                .MappingLen_14 = QSSHPNET.VBStrToHPStr(Me.MappingLen(13).PadRight(2), 2)
                            Else
                                ' Two spaces stand in for a Nothing entry 13.
                                .MappingLen_14 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' Index 14 fills slot _15.
                            If Me.MappingLen(14) IsNot Nothing Then
                                ' Entry 14 is padded and passed the same way as the other entries.
                                .MappingLen_15 = QSSHPNET.VBStrToHPStr(Me.MappingLen(14).PadRight(2), 2)
                            Else
                                ' A Nothing entry 14 gives two blanks.
                                .MappingLen_15 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' The last MappingLen test, at index 15. A fifteen-element MappingLen
                            ' throws here after slots _1 to _15 are written.
                            If Me.MappingLen(15) IsNot Nothing Then
                                ' Entry 15 fills slot _16, which ends the MappingLen input for
                                ' this record.
                                .MappingLen_16 = QSSHPNET.VBStrToHPStr(Me.MappingLen(15).PadRight(2), 2)
                            Else
                                ' Slot _16 gets two spaces for a Nothing entry 15.
                                .MappingLen_16 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' 64 acct_title is string natural right
                            If Me.AcctTitle IsNot Nothing Then
                                ' The QDBI layout gives each of the three account texts 64
                                ' characters, 18 more than the 46 in the HP branch. A
                                ' 50-character title fits here with 14 spaces added. In the HP
                                ' branch PadRight(46) leaves it at 50, and VBStrToHPStr
                                ' decides what becomes of the 4 extra characters.
                                .AcctTitle = QSSHPNET.VBStrToHPStr(Me.AcctTitle.PadRight(64), 64)
                            Else
                                ' A Nothing AcctTitle becomes 64 spaces. That is the same text an
                                ' empty title gives through PadRight(64), and 18 more blanks than
                                ' the HP branch writes for it.
                                .AcctTitle = QSSHPNET.VBStrToHPStr(Space(64), 64)
                            End If
                            ' 64 acct_preset is string natural right
                            If Me.AcctPreset IsNot Nothing Then
                                ' AcctPreset follows the same 64-character rule as AcctTitle.
                                ' Across the three account texts the QDBI record carries 3 x
                                ' 64 = 192 characters, against 3 x 46 = 138 in the HP record.
                                .AcctPreset = QSSHPNET.VBStrToHPStr(Me.AcctPreset.PadRight(64), 64)
                            Else
                                ' A Nothing AcctPreset is written as 64 blanks, matching the width
                                ' argument 64.
                                .AcctPreset = QSSHPNET.VBStrToHPStr(Space(64), 64)
                            End If
                            ' 64 acct_preset_req is string natural right
                            If Me.AcctPresetReq IsNot Nothing Then
                                ' A Nothing AcctPresetReq and an empty one both give 64
                                ' spaces.
                                .AcctPresetReq = QSSHPNET.VBStrToHPStr(Me.AcctPresetReq.PadRight(64), 64)
                            Else
                                ' The 64 here must match the PadRight(64) and width 64 on the Then
                                ' line, so that a present AcctPresetReq and an absent one reach
                                ' VBStrToHPStr at the same length.
                                .AcctPresetReq = QSSHPNET.VBStrToHPStr(Space(64), 64)
                            End If
                            ' 4 FUND_LOC is unsigned_number
                            .FundLoc = QSSHPNET.VarToHPUnsignedNum(Me.FundLoc, 4, 0)
                            ' 4 SUBFUND_LOC is unsigned_number
                            .SubfundLoc = QSSHPNET.VarToHPUnsignedNum(Me.SubfundLoc, 4, 0)
                            ' 4 RESOURCE is unsigned_number
                            .Resource = QSSHPNET.VarToHPUnsignedNum(Me.Resource, 4, 0)
                            ' 4 PROJECT_YEAR is unsigned_number
                            .ProjectYear = QSSHPNET.VarToHPUnsignedNum(Me.ProjectYear, 4, 0)
                            ' 4 Program is unsigned_number
                            .Program = QSSHPNET.VarToHPUnsignedNum(Me.Program, 4, 0)
                            ' 4 SUBPROGRAM is unsigned_number
                            .Subprogram = QSSHPNET.VarToHPUnsignedNum(Me.Subprogram, 4, 0)
                            ' 4 FUNCTION1 is unsigned_number
                            .Function1 = QSSHPNET.VarToHPUnsignedNum(Me.Function1, 4, 0)
                            ' 4 OBJECT_LOC is unsigned_number
                            .ObjectLoc = QSSHPNET.VarToHPUnsignedNum(Me.ObjectLoc, 4, 0)
                            ' 4 SUBOBJECT_LOC is unsigned_number
                            .SubobjectLoc = QSSHPNET.VarToHPUnsignedNum(Me.SubobjectLoc, 4, 0)
                            ' 4 SCHOOL is unsigned_number
                            .School = QSSHPNET.VarToHPUnsignedNum(Me.School, 4, 0)
                            ' 4 LOCAL_LOC is unsigned_number
                            .LocalLoc = QSSHPNET.VarToHPUnsignedNum(Me.LocalLoc, 4, 0)
                            ' 4 USER_LOC is unsigned_number
                            .UserLoc = QSSHPNET.VarToHPUnsignedNum(Me.UserLoc, 4, 0)
                            ' 4 FY_NO is unsigned_number
                            .FyNo = QSSHPNET.VarToHPUnsignedNum(Me.FyNo, 4, 0)
                            ' 4 ACCTCLASS_LEN is unsigned_number
                            .AcctclassLen = QSSHPNET.VarToHPUnsignedNum(Me.AcctclassLen, 4, 0)
                            ' 4 PSEUDOCODE_LEN is unsigned_number
                            .PseudocodeLen = QSSHPNET.VarToHPUnsignedNum(Me.PseudocodeLen, 4, 0)
                            ' 4 AC_NO_FIELDS is unsigned_number
                            .AcNoFields = QSSHPNET.VarToHPUnsignedNum(Me.AcNoFields, 4, 0)
                            ' 4 AC_FIELD_ID is string array_x natural right
                            If Me.AcFieldId(0) IsNot Nothing Then
                                ' FundLoc through AcNoFields above go through
                                ' VarToHPUnsignedNum with width 4 and 0 decimals, and none of
                                ' them is tested for Nothing: each value goes to the converter
                                ' as it is. AcFieldId is text at four characters per entry.
                                ' "FUND" fills the slot exactly, "FD" becomes "FD" plus two
                                ' spaces, and the 16 entries make 64 characters.
                                .AcFieldId_1 = QSSHPNET.VBStrToHPStr(Me.AcFieldId(0).PadRight(4), 4)
                            Else
                                ' A Nothing AcFieldId entry 0 fills slot _1 with four spaces. That
                                ' is also what "" or "    " would give.
                                .AcFieldId_1 = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If
                            ' Index 1 of AcFieldId goes to slot _2. This array is tested on its
                            ' own, so it needs sixteen elements whatever lengths MappingBeg and
                            ' MappingLen had.
                            If Me.AcFieldId(1) IsNot Nothing Then
                                ' "FD" becomes "FD" plus two spaces, and "FUNDX" stays at five
                                ' characters, since PadRight(4) never shortens.
                                .AcFieldId_2 = QSSHPNET.VBStrToHPStr(Me.AcFieldId(1).PadRight(4), 4)
                            Else
                                ' Four blanks for a Nothing entry 1.
                                .AcFieldId_2 = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If
                            ' Index 2 fills slot _3. A two-element AcFieldId throws here.
                            If Me.AcFieldId(2) IsNot Nothing Then
                                ' Entry 2 is padded on the right to four characters with width 4.
                                .AcFieldId_3 = QSSHPNET.VBStrToHPStr(Me.AcFieldId(2).PadRight(4), 4)
                            Else
                                ' A Nothing entry 2 gives four spaces.
                                .AcFieldId_3 = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If
                            ' Index 3 maps to slot _4.
                            If Me.AcFieldId(3) IsNot Nothing Then
                                ' "OBJ" is sent as "OBJ" plus one space.
                                .AcFieldId_4 = QSSHPNET.VBStrToHPStr(Me.AcFieldId(3).PadRight(4), 4)
                            Else
                                ' Slot _4 gets four blanks when entry 3 is Nothing.
                                .AcFieldId_4 = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If
                            ' Index 4 goes to slot _5.
                            If Me.AcFieldId(4) IsNot Nothing Then
                                ' Entry 4 follows the same four-character padding as entry 0.
                                .AcFieldId_5 = QSSHPNET.VBStrToHPStr(Me.AcFieldId(4).PadRight(4), 4)
                            Else
                                ' Four spaces for a Nothing entry 4.
                                .AcFieldId_5 = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If
                            ' Index 5 fills slot _6.
                            If Me.AcFieldId(5) IsNot Nothing Then
                                ' Entry 5 is padded on the right, so "R" becomes "R" plus three
                                ' spaces.
                                .AcFieldId_6 = QSSHPNET.VBStrToHPStr(Me.AcFieldId(5).PadRight(4), 4)
                            Else
                                ' A Nothing entry 5 becomes four blanks.
                                .AcFieldId_6 = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If
                            ' Index 6 maps to slot _7.
                            If Me.AcFieldId(6) IsNot Nothing Then
                                ' Entry 6 is padded to four characters with width 4.
                                .AcFieldId_7 = QSSHPNET.VBStrToHPStr(Me.AcFieldId(6).PadRight(4), 4)
                            Else
                                ' Four blanks for a Nothing entry 6.
                                .AcFieldId_7 = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If
                            ' Index 7 goes to slot _8, the end of the first half of the sixteen
                            ' entries.
                            If Me.AcFieldId(7) IsNot Nothing Then
                                ' Entry 7 follows the four-character rule.
                                .AcFieldId_8 = QSSHPNET.VBStrToHPStr(Me.AcFieldId(7).PadRight(4), 4)
                            Else
                                ' Slot _8 gets four spaces for a Nothing entry 7.
                                .AcFieldId_8 = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If
                            ' Index 8 fills slot _9. An eight-element AcFieldId fails on this
                            ' test.
                            If Me.AcFieldId(8) IsNot Nothing Then
                                ' Entry 8 is padded on the right to four characters.
                                .AcFieldId_9 = QSSHPNET.VBStrToHPStr(Me.AcFieldId(8).PadRight(4), 4)
                            Else
                                ' A Nothing entry 8 gives four blanks.
                                .AcFieldId_9 = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If
                            ' Index 9 maps to slot _10.
                            If Me.AcFieldId(9) IsNot Nothing Then
                                ' Slot _10 takes index 9. The suffix and the index differ by one
                                ' here as everywhere in this block.
                                .AcFieldId_10 = QSSHPNET.VBStrToHPStr(Me.AcFieldId(9).PadRight(4), 4)
                            Else
                                ' Four spaces for a Nothing entry 9.
                                .AcFieldId_10 = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If
                            ' Index 10 goes to slot _11.
                            If Me.AcFieldId(10) IsNot Nothing Then
                                ' Entry 10 is padded on the right to four characters.
                                .AcFieldId_11 = QSSHPNET.VBStrToHPStr(Me.AcFieldId(10).PadRight(4), 4)
                            Else
                                ' A Nothing entry 10 becomes four blanks.
                                .AcFieldId_11 = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If
                            ' Index 11 fills slot _12.
                            If Me.AcFieldId(11) IsNot Nothing Then
                                ' Entry 11 is padded and passed the same way as the other
                                ' AcFieldId entries.
                                .AcFieldId_12 = QSSHPNET.VBStrToHPStr(Me.AcFieldId(11).PadRight(4), 4)
                            Else
                                ' Slot _12 gets four spaces for a Nothing entry 11.
                                .AcFieldId_12 = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If
                            ' Index 12 maps to slot _13.
                            If Me.AcFieldId(12) IsNot Nothing Then
                                ' Entry 12 is padded to four characters with width 4.
                                .AcFieldId_13 = QSSHPNET.VBStrToHPStr(Me.AcFieldId(12).PadRight(4), 4)
                            Else
                                ' Four blanks for a Nothing entry 12.
                                .AcFieldId_13 = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If
                            ' Index 13 goes to slot _14.
                            If Me.AcFieldId(13) IsNot Nothing Then
                                ' Entry 13 is padded on the right to four characters.
                                .AcFieldId_14 = QSSHPNET.VBStrToHPStr(Me.AcFieldId(13).PadRight(4), 4)
                            Else
                                ' A Nothing entry 13 gives four spaces.
                                .AcFieldId_14 = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If
                            ' Index 14 fills slot _15.
                            If Me.AcFieldId(14) IsNot Nothing Then
                                ' Entry 14 follows the same padding rule.
                                .AcFieldId_15 = QSSHPNET.VBStrToHPStr(Me.AcFieldId(14).PadRight(4), 4)
                            Else
                                ' Four blanks for a Nothing entry 14.
                                .AcFieldId_15 = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If
                            ' The last AcFieldId test. Entries past index 15 are never read, and a
                            ' fifteen-element array throws here.
                            If Me.AcFieldId(15) IsNot Nothing Then
                                ' Entry 15 fills slot _16, the last of the 64 characters of
                                ' AcFieldId input.
                                .AcFieldId_16 = QSSHPNET.VBStrToHPStr(Me.AcFieldId(15).PadRight(4), 4)
                            Else
                                ' Slot _16 gets four spaces for a Nothing entry 15.
                                .AcFieldId_16 = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If
                            ' 1 AC_FIELD_DELIM is string array_x natural right
                            If Me.AcFieldDelim(0) IsNot Nothing Then
                                ' AcFieldDelim holds one character per entry. An empty entry
                                ' and a Nothing entry both become a single space, so an entry
                                ' with no delimiter and one whose delimiter is a space come
                                ' out the same.
                                .AcFieldDelim_1 = QSSHPNET.VBStrToHPStr(Me.AcFieldDelim(0).PadRight(1), 1)
                            Else
                                ' A Nothing delimiter in entry 0 becomes one space, the same as an
                                ' explicit space delimiter.
                                .AcFieldDelim_1 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 1 of AcFieldDelim goes to slot _2. This array is also checked
                            ' separately for length and for Nothing.
                            If Me.AcFieldDelim(1) IsNot Nothing Then
                                ' A delimiter such as "-" is one character and passes PadRight(1)
                                ' unchanged. "--" would stay at two characters.
                                .AcFieldDelim_2 = QSSHPNET.VBStrToHPStr(Me.AcFieldDelim(1).PadRight(1), 1)
                            Else
                                ' One blank for a Nothing entry 1.
                                .AcFieldDelim_2 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 2 fills slot _3. A two-element AcFieldDelim throws here.
                            If Me.AcFieldDelim(2) IsNot Nothing Then
                                ' Entry 2 is padded on the right to one character.
                                .AcFieldDelim_3 = QSSHPNET.VBStrToHPStr(Me.AcFieldDelim(2).PadRight(1), 1)
                            Else
                                ' A Nothing entry 2 becomes one space.
                                .AcFieldDelim_3 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 3 maps to slot _4.
                            If Me.AcFieldDelim(3) IsNot Nothing Then
                                ' Entry 3 is sent with width 1, like every delimiter slot.
                                .AcFieldDelim_4 = QSSHPNET.VBStrToHPStr(Me.AcFieldDelim(3).PadRight(1), 1)
                            Else
                                ' Slot _4 gets one blank for a Nothing entry 3.
                                .AcFieldDelim_4 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 4 goes to slot _5.
                            If Me.AcFieldDelim(4) IsNot Nothing Then
                                ' An empty entry 4 becomes " " through PadRight(1).
                                .AcFieldDelim_5 = QSSHPNET.VBStrToHPStr(Me.AcFieldDelim(4).PadRight(1), 1)
                            Else
                                ' One space for a Nothing entry 4.
                                .AcFieldDelim_5 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 5 fills slot _6.
                            If Me.AcFieldDelim(5) IsNot Nothing Then
                                ' Entry 5 follows the one-character rule.
                                .AcFieldDelim_6 = QSSHPNET.VBStrToHPStr(Me.AcFieldDelim(5).PadRight(1), 1)
                            Else
                                ' A Nothing entry 5 gives one blank.
                                .AcFieldDelim_6 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 6 maps to slot _7.
                            If Me.AcFieldDelim(6) IsNot Nothing Then
                                ' Entry 6 is padded to one character.
                                .AcFieldDelim_7 = QSSHPNET.VBStrToHPStr(Me.AcFieldDelim(6).PadRight(1), 1)
                            Else
                                ' One space for a Nothing entry 6.
                                .AcFieldDelim_7 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 7 goes to slot _8.
                            If Me.AcFieldDelim(7) IsNot Nothing Then
                                ' Entry 7 is sent with width 1.
                                .AcFieldDelim_8 = QSSHPNET.VBStrToHPStr(Me.AcFieldDelim(7).PadRight(1), 1)
                            Else
                                ' Slot _8 gets one blank for a Nothing entry 7.
                                .AcFieldDelim_8 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 8 fills slot _9. An eight-element array fails on this test.
                            If Me.AcFieldDelim(8) IsNot Nothing Then
                                ' Entry 8 is padded on the right to one character.
                                .AcFieldDelim_9 = QSSHPNET.VBStrToHPStr(Me.AcFieldDelim(8).PadRight(1), 1)
                            Else
                                ' A Nothing entry 8 becomes one space.
                                .AcFieldDelim_9 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 9 maps to slot _10.
                            If Me.AcFieldDelim(9) IsNot Nothing Then
                                ' Slot _10 takes index 9, one less than its suffix.
                                .AcFieldDelim_10 = QSSHPNET.VBStrToHPStr(Me.AcFieldDelim(9).PadRight(1), 1)
                            Else
                                ' One blank for a Nothing entry 9.
                                .AcFieldDelim_10 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 10 goes to slot _11.
                            If Me.AcFieldDelim(10) IsNot Nothing Then
                                ' Entry 10 follows the one-character rule.
                                .AcFieldDelim_11 = QSSHPNET.VBStrToHPStr(Me.AcFieldDelim(10).PadRight(1), 1)
                            Else
                                ' A Nothing entry 10 gives one space.
                                .AcFieldDelim_11 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 11 fills slot _12.
                            If Me.AcFieldDelim(11) IsNot Nothing Then
                                ' Entry 11 is padded to one character.
                                .AcFieldDelim_12 = QSSHPNET.VBStrToHPStr(Me.AcFieldDelim(11).PadRight(1), 1)
                            Else
                                ' One blank for a Nothing entry 11.
                                .AcFieldDelim_12 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 12 maps to slot _13.
                            If Me.AcFieldDelim(12) IsNot Nothing Then
                                ' Entry 12 is sent with width 1.
                                .AcFieldDelim_13 = QSSHPNET.VBStrToHPStr(Me.AcFieldDelim(12).PadRight(1), 1)
                            Else
                                ' Slot _13 gets one space for a Nothing entry 12.
                                .AcFieldDelim_13 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 13 goes to slot _14.
                            If Me.AcFieldDelim(13) IsNot Nothing Then
                                ' Entry 13 is padded on the right to one character.
                                .AcFieldDelim_14 = QSSHPNET.VBStrToHPStr(Me.AcFieldDelim(13).PadRight(1), 1)
                            Else
                                ' A Nothing entry 13 becomes one blank.
                                .AcFieldDelim_14 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 14 fills slot _15.
                            If Me.AcFieldDelim(14) IsNot Nothing Then
                                ' Entry 14 follows the same one-character rule.
                                .AcFieldDelim_15 = QSSHPNET.VBStrToHPStr(Me.AcFieldDelim(14).PadRight(1), 1)
                            Else
                                ' One space for a Nothing entry 14.
                                .AcFieldDelim_15 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' The last AcFieldDelim test, at index 15. A fifteen-element array
                            ' throws here.
                            If Me.AcFieldDelim(15) IsNot Nothing Then
                                ' Entry 15 fills slot _16, completing the 16 characters of
                                ' delimiter input.
                                .AcFieldDelim_16 = QSSHPNET.VBStrToHPStr(Me.AcFieldDelim(15).PadRight(1), 1)
                            Else
                                ' Slot _16 gets one blank for a Nothing entry 15.
                                .AcFieldDelim_16 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' 4 AC_FIELD_LINK is unsigned_number natural
                            .AcFieldLink_1 = QSSHPNET.VarToHPUnsignedNum(Me.AcFieldLink(0), 4, 0)
                            ' AcFieldLink entries are numbers and use the same
                            ' VarToHPUnsignedNum call, width 4 and 0 decimals, as the single
                            ' numeric fields. Unlike the text arrays, no element is tested for
                            ' Nothing. Entry 0 is written on the line before this one.
                            .AcFieldLink_2 = QSSHPNET.VarToHPUnsignedNum(Me.AcFieldLink(1), 4, 0)
                            ' Index 2 goes to slot _3. A two-element AcFieldLink throws
                            ' IndexOutOfRangeException here, after _1 and _2 have been written.
                            .AcFieldLink_3 = QSSHPNET.VarToHPUnsignedNum(Me.AcFieldLink(2), 4, 0)
                            ' Index 3 fills slot _4 through the same VarToHPUnsignedNum call with
                            ' width 4 and 0 decimals.
                            .AcFieldLink_4 = QSSHPNET.VarToHPUnsignedNum(Me.AcFieldLink(3), 4, 0)
                            ' Index 4 maps to slot _5. The value is handed over without a Nothing
                            ' test, unlike the text arrays.
                            .AcFieldLink_5 = QSSHPNET.VarToHPUnsignedNum(Me.AcFieldLink(4), 4, 0)
                            ' Index 5 goes to slot _6.
                            .AcFieldLink_6 = QSSHPNET.VarToHPUnsignedNum(Me.AcFieldLink(5), 4, 0)
                            ' Index 6 fills slot _7.
                            .AcFieldLink_7 = QSSHPNET.VarToHPUnsignedNum(Me.AcFieldLink(6), 4, 0)
                            ' Index 7 maps to slot _8. An array of exactly eight elements gets
                            ' this far and throws on the next line.
                            .AcFieldLink_8 = QSSHPNET.VarToHPUnsignedNum(Me.AcFieldLink(7), 4, 0)
                            ' Index 8 goes to slot _9. This is where an eight-element AcFieldLink
                            ' stops.
                            .AcFieldLink_9 = QSSHPNET.VarToHPUnsignedNum(Me.AcFieldLink(8), 4, 0)
                            ' Index 9 fills slot _10. Here too the slot suffix is one more than
                            ' the index.
                            .AcFieldLink_10 = QSSHPNET.VarToHPUnsignedNum(Me.AcFieldLink(9), 4, 0)
                            ' Index 10 maps to slot _11.
                            .AcFieldLink_11 = QSSHPNET.VarToHPUnsignedNum(Me.AcFieldLink(10), 4, 0)
                            ' Index 11 goes to slot _12.
                            .AcFieldLink_12 = QSSHPNET.VarToHPUnsignedNum(Me.AcFieldLink(11), 4, 0)
                            ' Index 12 fills slot _13.
                            .AcFieldLink_13 = QSSHPNET.VarToHPUnsignedNum(Me.AcFieldLink(12), 4, 0)
                            ' Index 13 maps to slot _14.
                            .AcFieldLink_14 = QSSHPNET.VarToHPUnsignedNum(Me.AcFieldLink(13), 4, 0)
                            ' Index 14 goes to slot _15. One more entry, index 15, follows.
                            .AcFieldLink_15 = QSSHPNET.VarToHPUnsignedNum(Me.AcFieldLink(14), 4, 0)
                            ' Index 15 is the last AcFieldLink entry read, so this array also
                            ' needs at least 16 elements or the Catch below is reached.
                            .AcFieldLink_16 = QSSHPNET.VarToHPUnsignedNum(Me.AcFieldLink(15), 4, 0)
                            ' 1 AC_FIELD_SIG is string array_x natural right
                            If Me.AcFieldSig(0) IsNot Nothing Then
                                ' AcFieldSig, AcFieldType, AcCountyControl, AcFyControl and
                                ' AcFieldBalsheet are all one-character text arrays handled
                                ' the same way: 16 entries of 1 character each, written as a
                                ' space for Nothing or empty.
                                .AcFieldSig_1 = QSSHPNET.VBStrToHPStr(Me.AcFieldSig(0).PadRight(1), 1)
                            Else
                                ' A Nothing AcFieldSig entry 0 fills slot _1 with one space.
                                .AcFieldSig_1 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 1 of AcFieldSig goes to slot _2. Each one-character array
                            ' keeps its own sixteen tests, so its length is checked independently
                            ' of the others.
                            If Me.AcFieldSig(1) IsNot Nothing Then
                                ' A one-letter value passes PadRight(1) unchanged. A longer value
                                ' reaches VBStrToHPStr at full length with width 1.
                                .AcFieldSig_2 = QSSHPNET.VBStrToHPStr(Me.AcFieldSig(1).PadRight(1), 1)
                            Else
                                ' One blank for a Nothing entry 1.
                                .AcFieldSig_2 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 2 fills slot _3. A two-element AcFieldSig throws here.
                            If Me.AcFieldSig(2) IsNot Nothing Then
                                ' Entry 2 is padded on the right to one character.
                                .AcFieldSig_3 = QSSHPNET.VBStrToHPStr(Me.AcFieldSig(2).PadRight(1), 1)
                            Else
                                ' A Nothing entry 2 becomes one space.
                                .AcFieldSig_3 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 3 maps to slot _4.
                            If Me.AcFieldSig(3) IsNot Nothing Then
                                ' Entry 3 is sent with width 1.
                                .AcFieldSig_4 = QSSHPNET.VBStrToHPStr(Me.AcFieldSig(3).PadRight(1), 1)
                            Else
                                ' Slot _4 gets one blank for a Nothing entry 3.
                                .AcFieldSig_4 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 4 goes to slot _5.
                            If Me.AcFieldSig(4) IsNot Nothing Then
                                ' Entry 4 follows the one-character rule.
                                .AcFieldSig_5 = QSSHPNET.VBStrToHPStr(Me.AcFieldSig(4).PadRight(1), 1)
                            Else
                                ' One space for a Nothing entry 4.
                                .AcFieldSig_5 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 5 fills slot _6.
                            If Me.AcFieldSig(5) IsNot Nothing Then
                                ' An empty entry 5 becomes " " before conversion.
                                .AcFieldSig_6 = QSSHPNET.VBStrToHPStr(Me.AcFieldSig(5).PadRight(1), 1)
                            Else
                                ' A Nothing entry 5 gives one blank.
                                .AcFieldSig_6 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 6 maps to slot _7.
                            If Me.AcFieldSig(6) IsNot Nothing Then
                                ' Entry 6 is padded to one character.
                                .AcFieldSig_7 = QSSHPNET.VBStrToHPStr(Me.AcFieldSig(6).PadRight(1), 1)
                            Else
                                ' One space for a Nothing entry 6.
                                .AcFieldSig_7 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 7 goes to slot _8.
                            If Me.AcFieldSig(7) IsNot Nothing Then
                                ' Entry 7 is sent with width 1.
                                .AcFieldSig_8 = QSSHPNET.VBStrToHPStr(Me.AcFieldSig(7).PadRight(1), 1)
                            Else
                                ' Slot _8 gets one blank for a Nothing entry 7.
                                .AcFieldSig_8 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 8 fills slot _9. An eight-element AcFieldSig stops on this
                            ' test.
                            If Me.AcFieldSig(8) IsNot Nothing Then
                                ' Entry 8 is padded on the right to one character.
                                .AcFieldSig_9 = QSSHPNET.VBStrToHPStr(Me.AcFieldSig(8).PadRight(1), 1)
                            Else
                                ' A Nothing entry 8 becomes one space.
                                .AcFieldSig_9 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 9 maps to slot _10.
                            If Me.AcFieldSig(9) IsNot Nothing Then
                                ' Slot _10 takes index 9.
                                .AcFieldSig_10 = QSSHPNET.VBStrToHPStr(Me.AcFieldSig(9).PadRight(1), 1)
                            Else
                                ' One blank for a Nothing entry 9.
                                .AcFieldSig_10 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 10 goes to slot _11.
                            If Me.AcFieldSig(10) IsNot Nothing Then
                                ' Entry 10 follows the one-character rule.
                                .AcFieldSig_11 = QSSHPNET.VBStrToHPStr(Me.AcFieldSig(10).PadRight(1), 1)
                            Else
                                ' A Nothing entry 10 gives one space.
                                .AcFieldSig_11 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 11 fills slot _12.
                            If Me.AcFieldSig(11) IsNot Nothing Then
                                ' Entry 11 is padded to one character.
                                .AcFieldSig_12 = QSSHPNET.VBStrToHPStr(Me.AcFieldSig(11).PadRight(1), 1)
                            Else
                                ' One blank for a Nothing entry 11.
                                .AcFieldSig_12 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 12 maps to slot _13.
                            If Me.AcFieldSig(12) IsNot Nothing Then
                                ' Entry 12 is sent with width 1.
                                .AcFieldSig_13 = QSSHPNET.VBStrToHPStr(Me.AcFieldSig(12).PadRight(1), 1)
                            Else
                                ' Slot _13 gets one space for a Nothing entry 12.
                                .AcFieldSig_13 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 13 goes to slot _14.
                            If Me.AcFieldSig(13) IsNot Nothing Then
                                ' Entry 13 is padded on the right.
                                .AcFieldSig_14 = QSSHPNET.VBStrToHPStr(Me.AcFieldSig(13).PadRight(1), 1)
                            Else
                                ' A Nothing entry 13 becomes one blank.
                                .AcFieldSig_14 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 14 fills slot _15.
                            If Me.AcFieldSig(14) IsNot Nothing Then
                                ' Entry 14 follows the same rule as the others.
                                .AcFieldSig_15 = QSSHPNET.VBStrToHPStr(Me.AcFieldSig(14).PadRight(1), 1)
                            Else
                                ' One space for a Nothing entry 14.
                                .AcFieldSig_15 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' The last AcFieldSig test, at index 15.
                            If Me.AcFieldSig(15) IsNot Nothing Then
                                ' Entry 15 fills slot _16, the sixteenth character of AcFieldSig
                                ' input.
                                .AcFieldSig_16 = QSSHPNET.VBStrToHPStr(Me.AcFieldSig(15).PadRight(1), 1)
                            Else
                                ' Slot _16 gets one blank for a Nothing entry 15.
                                .AcFieldSig_16 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' 1 AC_FIELD_TYPE is string array_x natural right
                            If Me.AcFieldType(0) IsNot Nothing Then
                                ' A two-character AcFieldType such as "AB" is not shortened by
                                ' PadRight(1). The length 1 passed alongside is the only width
                                ' limit given to VBStrToHPStr.
                                .AcFieldType_1 = QSSHPNET.VBStrToHPStr(Me.AcFieldType(0).PadRight(1), 1)
                            Else
                                ' A Nothing AcFieldType entry 0 becomes one space in slot _1.
                                .AcFieldType_1 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 1 of AcFieldType goes to slot _2. A one-element AcFieldType
                            ' throws on this test.
                            If Me.AcFieldType(1) IsNot Nothing Then
                                ' Entry 1 is padded on the right to one character.
                                .AcFieldType_2 = QSSHPNET.VBStrToHPStr(Me.AcFieldType(1).PadRight(1), 1)
                            Else
                                ' One blank for a Nothing entry 1.
                                .AcFieldType_2 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 2 fills slot _3.
                            If Me.AcFieldType(2) IsNot Nothing Then
                                ' Entry 2 is sent with width 1.
                                .AcFieldType_3 = QSSHPNET.VBStrToHPStr(Me.AcFieldType(2).PadRight(1), 1)
                            Else
                                ' A Nothing entry 2 gives one space.
                                .AcFieldType_3 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 3 maps to slot _4.
                            If Me.AcFieldType(3) IsNot Nothing Then
                                ' Entry 3 follows the one-character rule.
                                .AcFieldType_4 = QSSHPNET.VBStrToHPStr(Me.AcFieldType(3).PadRight(1), 1)
                            Else
                                ' Slot _4 gets one blank for a Nothing entry 3.
                                .AcFieldType_4 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 4 goes to slot _5.
                            If Me.AcFieldType(4) IsNot Nothing Then
                                ' Entry 4 is padded to one character.
                                .AcFieldType_5 = QSSHPNET.VBStrToHPStr(Me.AcFieldType(4).PadRight(1), 1)
                            Else
                                ' One space for a Nothing entry 4.
                                .AcFieldType_5 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 5 fills slot _6.
                            If Me.AcFieldType(5) IsNot Nothing Then
                                ' Entry 5 is sent with width 1.
                                .AcFieldType_6 = QSSHPNET.VBStrToHPStr(Me.AcFieldType(5).PadRight(1), 1)
                            Else
                                ' A Nothing entry 5 becomes one blank.
                                .AcFieldType_6 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 6 maps to slot _7.
                            If Me.AcFieldType(6) IsNot Nothing Then
                                ' Entry 6 follows the one-character rule.
                                .AcFieldType_7 = QSSHPNET.VBStrToHPStr(Me.AcFieldType(6).PadRight(1), 1)
                            Else
                                ' One space for a Nothing entry 6.
                                .AcFieldType_7 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 7 goes to slot _8.
                            If Me.AcFieldType(7) IsNot Nothing Then
                                ' Entry 7 is padded on the right.
                                .AcFieldType_8 = QSSHPNET.VBStrToHPStr(Me.AcFieldType(7).PadRight(1), 1)
                            Else
                                ' Slot _8 gets one blank for a Nothing entry 7.
                                .AcFieldType_8 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 8 fills slot _9. An eight-element AcFieldType throws here.
                            If Me.AcFieldType(8) IsNot Nothing Then
                                ' Entry 8 is sent with width 1.
                                .AcFieldType_9 = QSSHPNET.VBStrToHPStr(Me.AcFieldType(8).PadRight(1), 1)
                            Else
                                ' A Nothing entry 8 gives one space.
                                .AcFieldType_9 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 9 maps to slot _10.
                            If Me.AcFieldType(9) IsNot Nothing Then
                                ' Slot _10 takes index 9.
                                .AcFieldType_10 = QSSHPNET.VBStrToHPStr(Me.AcFieldType(9).PadRight(1), 1)
                            Else
                                ' One blank for a Nothing entry 9.
                                .AcFieldType_10 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 10 goes to slot _11.
                            If Me.AcFieldType(10) IsNot Nothing Then
                                ' Entry 10 is padded to one character.
                                .AcFieldType_11 = QSSHPNET.VBStrToHPStr(Me.AcFieldType(10).PadRight(1), 1)
                            Else
                                ' A Nothing entry 10 becomes one space.
                                .AcFieldType_11 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 11 fills slot _12.
                            If Me.AcFieldType(11) IsNot Nothing Then
                                ' Entry 11 follows the one-character rule.
                                .AcFieldType_12 = QSSHPNET.VBStrToHPStr(Me.AcFieldType(11).PadRight(1), 1)
                            Else
                                ' One blank for a Nothing entry 11.
                                .AcFieldType_12 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 12 maps to slot _13.
                            If Me.AcFieldType(12) IsNot Nothing Then
                                ' Entry 12 is sent with width 1.
                                .AcFieldType_13 = QSSHPNET.VBStrToHPStr(Me.AcFieldType(12).PadRight(1), 1)
                            Else
                                ' Slot _13 gets one space for a Nothing entry 12.
                                .AcFieldType_13 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 13 goes to slot _14.
                            If Me.AcFieldType(13) IsNot Nothing Then
                                ' Entry 13 is padded on the right.
                                .AcFieldType_14 = QSSHPNET.VBStrToHPStr(Me.AcFieldType(13).PadRight(1), 1)
                            Else
                                ' A Nothing entry 13 gives one blank.
                                .AcFieldType_14 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 14 fills slot _15.
                            If Me.AcFieldType(14) IsNot Nothing Then
                                ' Entry 14 follows the same rule.
                                .AcFieldType_15 = QSSHPNET.VBStrToHPStr(Me.AcFieldType(14).PadRight(1), 1)
                            Else
                                ' One space for a Nothing entry 14.
                                .AcFieldType_15 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' The last AcFieldType test, at index 15.
                            If Me.AcFieldType(15) IsNot Nothing Then
                                ' Entry 15 fills slot _16.
                                .AcFieldType_16 = QSSHPNET.VBStrToHPStr(Me.AcFieldType(15).PadRight(1), 1)
                            Else
                                ' Slot _16 gets one blank for a Nothing entry 15.
                                .AcFieldType_16 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' 1 AC_COUNTY_CONTROL is string array_x natural right
                            If Me.AcCountyControl(0) IsNot Nothing Then
                                ' Entry 0 of AcCountyControl fills slot _1 padded to one
                                ' character. "Y" passes unchanged and "" becomes " ".
                                .AcCountyControl_1 = QSSHPNET.VBStrToHPStr(Me.AcCountyControl(0).PadRight(1), 1)
                            Else
                                ' A Nothing entry 0 gives one space.
                                .AcCountyControl_1 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 1 goes to slot _2. AcCountyControl needs its own sixteen
                            ' elements, apart from every other array.
                            If Me.AcCountyControl(1) IsNot Nothing Then
                                ' Entry 1 is sent with width 1.
                                .AcCountyControl_2 = QSSHPNET.VBStrToHPStr(Me.AcCountyControl(1).PadRight(1), 1)
                            Else
                                ' One blank for a Nothing entry 1.
                                .AcCountyControl_2 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 2 fills slot _3.
                            If Me.AcCountyControl(2) IsNot Nothing Then
                                ' Entry 2 follows the one-character rule.
                                .AcCountyControl_3 = QSSHPNET.VBStrToHPStr(Me.AcCountyControl(2).PadRight(1), 1)
                            Else
                                ' A Nothing entry 2 becomes one space.
                                .AcCountyControl_3 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 3 maps to slot _4.
                            If Me.AcCountyControl(3) IsNot Nothing Then
                                ' Entry 3 is padded on the right.
                                .AcCountyControl_4 = QSSHPNET.VBStrToHPStr(Me.AcCountyControl(3).PadRight(1), 1)
                            Else
                                ' Slot _4 gets one blank for a Nothing entry 3.
                                .AcCountyControl_4 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 4 goes to slot _5.
                            If Me.AcCountyControl(4) IsNot Nothing Then
                                ' Entry 4 is sent with width 1.
                                .AcCountyControl_5 = QSSHPNET.VBStrToHPStr(Me.AcCountyControl(4).PadRight(1), 1)
                            Else
                                ' One space for a Nothing entry 4.
                                .AcCountyControl_5 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 5 fills slot _6.
                            If Me.AcCountyControl(5) IsNot Nothing Then
                                ' Entry 5 follows the one-character rule.
                                .AcCountyControl_6 = QSSHPNET.VBStrToHPStr(Me.AcCountyControl(5).PadRight(1), 1)
                            Else
                                ' A Nothing entry 5 gives one blank.
                                .AcCountyControl_6 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 6 maps to slot _7.
                            If Me.AcCountyControl(6) IsNot Nothing Then
                                ' Entry 6 is padded to one character.
                                .AcCountyControl_7 = QSSHPNET.VBStrToHPStr(Me.AcCountyControl(6).PadRight(1), 1)
                            Else
                                ' One space for a Nothing entry 6.
                                .AcCountyControl_7 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 7 goes to slot _8.
                            If Me.AcCountyControl(7) IsNot Nothing Then
                                ' Entry 7 is sent with width 1.
                                .AcCountyControl_8 = QSSHPNET.VBStrToHPStr(Me.AcCountyControl(7).PadRight(1), 1)
                            Else
                                ' Slot _8 gets one blank for a Nothing entry 7.
                                .AcCountyControl_8 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 8 fills slot _9.
                            If Me.AcCountyControl(8) IsNot Nothing Then
                                ' Entry 8 follows the one-character rule.
                                .AcCountyControl_9 = QSSHPNET.VBStrToHPStr(Me.AcCountyControl(8).PadRight(1), 1)
                            Else
                                ' A Nothing entry 8 becomes one space.
                                .AcCountyControl_9 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 9 maps to slot _10.
                            If Me.AcCountyControl(9) IsNot Nothing Then
                                ' Slot _10 takes index 9.
                                .AcCountyControl_10 = QSSHPNET.VBStrToHPStr(Me.AcCountyControl(9).PadRight(1), 1)
                            Else
                                ' One blank for a Nothing entry 9.
                                .AcCountyControl_10 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 10 goes to slot _11.
                            If Me.AcCountyControl(10) IsNot Nothing Then
                                ' Entry 10 is padded on the right.
                                .AcCountyControl_11 = QSSHPNET.VBStrToHPStr(Me.AcCountyControl(10).PadRight(1), 1)
                            Else
                                ' A Nothing entry 10 gives one space.
                                .AcCountyControl_11 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 11 fills slot _12.
                            If Me.AcCountyControl(11) IsNot Nothing Then
                                ' Entry 11 is sent with width 1.
                                .AcCountyControl_12 = QSSHPNET.VBStrToHPStr(Me.AcCountyControl(11).PadRight(1), 1)
                            Else
                                ' One blank for a Nothing entry 11.
                                .AcCountyControl_12 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 12 maps to slot _13.
                            If Me.AcCountyControl(12) IsNot Nothing Then
                                ' Entry 12 follows the one-character rule.
                                .AcCountyControl_13 = QSSHPNET.VBStrToHPStr(Me.AcCountyControl(12).PadRight(1), 1)
                            Else
                                ' Slot _13 gets one space for a Nothing entry 12.
                                .AcCountyControl_13 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 13 goes to slot _14.
                            If Me.AcCountyControl(13) IsNot Nothing Then
                                ' Entry 13 is padded to one character.
                                .AcCountyControl_14 = QSSHPNET.VBStrToHPStr(Me.AcCountyControl(13).PadRight(1), 1)
                            Else
                                ' A Nothing entry 13 becomes one blank.
                                .AcCountyControl_14 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 14 fills slot _15.
                            If Me.AcCountyControl(14) IsNot Nothing Then
                                ' Entry 14 is sent with width 1.
                                .AcCountyControl_15 = QSSHPNET.VBStrToHPStr(Me.AcCountyControl(14).PadRight(1), 1)
                            Else
                                ' One space for a Nothing entry 14.
                                .AcCountyControl_15 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' The last AcCountyControl test, at index 15.
                            If Me.AcCountyControl(15) IsNot Nothing Then
                                ' Entry 15 fills slot _16.
                                .AcCountyControl_16 = QSSHPNET.VBStrToHPStr(Me.AcCountyControl(15).PadRight(1), 1)
                            Else
                                ' Slot _16 gets one blank for a Nothing entry 15.
                                .AcCountyControl_16 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' 1 AC_FY_CONTROL is string array_x natural right
                            If Me.AcFyControl(0) IsNot Nothing Then
                                ' Entry 0 of AcFyControl fills slot _1 padded to one character.
                                .AcFyControl_1 = QSSHPNET.VBStrToHPStr(Me.AcFyControl(0).PadRight(1), 1)
                            Else
                                ' A Nothing entry 0 becomes one space.
                                .AcFyControl_1 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 1 goes to slot _2. A one-element AcFyControl throws here,
                            ' after AcCountyControl has already been written in full.
                            If Me.AcFyControl(1) IsNot Nothing Then
                                ' Entry 1 is sent with width 1.
                                .AcFyControl_2 = QSSHPNET.VBStrToHPStr(Me.AcFyControl(1).PadRight(1), 1)
                            Else
                                ' One blank for a Nothing entry 1.
                                .AcFyControl_2 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 2 fills slot _3.
                            If Me.AcFyControl(2) IsNot Nothing Then
                                ' Entry 2 follows the one-character rule.
                                .AcFyControl_3 = QSSHPNET.VBStrToHPStr(Me.AcFyControl(2).PadRight(1), 1)
                            Else
                                ' A Nothing entry 2 gives one space.
                                .AcFyControl_3 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 3 maps to slot _4.
                            If Me.AcFyControl(3) IsNot Nothing Then
                                ' Entry 3 is padded on the right.
                                .AcFyControl_4 = QSSHPNET.VBStrToHPStr(Me.AcFyControl(3).PadRight(1), 1)
                            Else
                                ' Slot _4 gets one blank for a Nothing entry 3.
                                .AcFyControl_4 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 4 goes to slot _5.
                            If Me.AcFyControl(4) IsNot Nothing Then
                                ' Entry 4 is sent with width 1.
                                .AcFyControl_5 = QSSHPNET.VBStrToHPStr(Me.AcFyControl(4).PadRight(1), 1)
                            Else
                                ' One space for a Nothing entry 4.
                                .AcFyControl_5 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 5 fills slot _6.
                            If Me.AcFyControl(5) IsNot Nothing Then
                                ' Entry 5 follows the one-character rule.
                                .AcFyControl_6 = QSSHPNET.VBStrToHPStr(Me.AcFyControl(5).PadRight(1), 1)
                            Else
                                ' A Nothing entry 5 becomes one blank.
                                .AcFyControl_6 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 6 maps to slot _7.
                            If Me.AcFyControl(6) IsNot Nothing Then
                                ' Entry 6 is padded to one character.
                                .AcFyControl_7 = QSSHPNET.VBStrToHPStr(Me.AcFyControl(6).PadRight(1), 1)
                            Else
                                ' One space for a Nothing entry 6.
                                .AcFyControl_7 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 7 goes to slot _8.
                            If Me.AcFyControl(7) IsNot Nothing Then
                                ' Entry 7 is sent with width 1.
                                .AcFyControl_8 = QSSHPNET.VBStrToHPStr(Me.AcFyControl(7).PadRight(1), 1)
                            Else
                                ' Slot _8 gets one blank for a Nothing entry 7.
                                .AcFyControl_8 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 8 fills slot _9.
                            If Me.AcFyControl(8) IsNot Nothing Then
                                ' Entry 8 follows the one-character rule.
                                .AcFyControl_9 = QSSHPNET.VBStrToHPStr(Me.AcFyControl(8).PadRight(1), 1)
                            Else
                                ' A Nothing entry 8 gives one space.
                                .AcFyControl_9 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 9 maps to slot _10.
                            If Me.AcFyControl(9) IsNot Nothing Then
                                ' Slot _10 takes index 9.
                                .AcFyControl_10 = QSSHPNET.VBStrToHPStr(Me.AcFyControl(9).PadRight(1), 1)
                            Else
                                ' One blank for a Nothing entry 9.
                                .AcFyControl_10 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 10 goes to slot _11.
                            If Me.AcFyControl(10) IsNot Nothing Then
                                ' Entry 10 is padded on the right.
                                .AcFyControl_11 = QSSHPNET.VBStrToHPStr(Me.AcFyControl(10).PadRight(1), 1)
                            Else
                                ' A Nothing entry 10 becomes one space.
                                .AcFyControl_11 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 11 fills slot _12.
                            If Me.AcFyControl(11) IsNot Nothing Then
                                ' Entry 11 is sent with width 1.
                                .AcFyControl_12 = QSSHPNET.VBStrToHPStr(Me.AcFyControl(11).PadRight(1), 1)
                            Else
                                ' One blank for a Nothing entry 11.
                                .AcFyControl_12 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 12 maps to slot _13.
                            If Me.AcFyControl(12) IsNot Nothing Then
                                ' Entry 12 follows the one-character rule.
                                .AcFyControl_13 = QSSHPNET.VBStrToHPStr(Me.AcFyControl(12).PadRight(1), 1)
                            Else
                                ' Slot _13 gets one space for a Nothing entry 12.
                                .AcFyControl_13 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 13 goes to slot _14.
                            If Me.AcFyControl(13) IsNot Nothing Then
                                ' Entry 13 is padded to one character.
                                .AcFyControl_14 = QSSHPNET.VBStrToHPStr(Me.AcFyControl(13).PadRight(1), 1)
                            Else
                                ' A Nothing entry 13 gives one blank.
                                .AcFyControl_14 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 14 fills slot _15.
                            If Me.AcFyControl(14) IsNot Nothing Then
                                ' Entry 14 is sent with width 1.
                                .AcFyControl_15 = QSSHPNET.VBStrToHPStr(Me.AcFyControl(14).PadRight(1), 1)
                            Else
                                ' One space for a Nothing entry 14.
                                .AcFyControl_15 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' The last AcFyControl test, at index 15.
                            If Me.AcFyControl(15) IsNot Nothing Then
                                ' Entry 15 fills slot _16.
                                .AcFyControl_16 = QSSHPNET.VBStrToHPStr(Me.AcFyControl(15).PadRight(1), 1)
                            Else
                                ' Slot _16 gets one blank for a Nothing entry 15.
                                .AcFyControl_16 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' 4 AC_FIELD_START is unsigned_number natural
                            .AcFieldStart_1 = QSSHPNET.VarToHPUnsignedNum(Me.AcFieldStart(0), 4, 0)
                            ' AcFieldStart and AcFieldLen below are numeric arrays written for
                            ' all 16 positions at width 4 with 0 decimals. No relation between
                            ' a start, its length and AcNoFields is enforced here; each value
                            ' is converted on its own.
                            .AcFieldStart_2 = QSSHPNET.VarToHPUnsignedNum(Me.AcFieldStart(1), 4, 0)
                            ' Index 2 of AcFieldStart goes to slot _3. A two-element array throws
                            ' here, after slots _1 and _2 are written.
                            .AcFieldStart_3 = QSSHPNET.VarToHPUnsignedNum(Me.AcFieldStart(2), 4, 0)
                            ' Index 3 fills slot _4 at width 4 with 0 decimals.
                            .AcFieldStart_4 = QSSHPNET.VarToHPUnsignedNum(Me.AcFieldStart(3), 4, 0)
                            ' Index 4 maps to slot _5.
                            .AcFieldStart_5 = QSSHPNET.VarToHPUnsignedNum(Me.AcFieldStart(4), 4, 0)
                            ' Index 5 goes to slot _6.
                            .AcFieldStart_6 = QSSHPNET.VarToHPUnsignedNum(Me.AcFieldStart(5), 4, 0)
                            ' Index 6 fills slot _7.
                            .AcFieldStart_7 = QSSHPNET.VarToHPUnsignedNum(Me.AcFieldStart(6), 4, 0)
                            ' Index 7 maps to slot _8.
                            .AcFieldStart_8 = QSSHPNET.VarToHPUnsignedNum(Me.AcFieldStart(7), 4, 0)
                            ' Index 8 goes to slot _9. An eight-element AcFieldStart stops here.
                            .AcFieldStart_9 = QSSHPNET.VarToHPUnsignedNum(Me.AcFieldStart(8), 4, 0)
                            ' Index 9 fills slot _10.
                            .AcFieldStart_10 = QSSHPNET.VarToHPUnsignedNum(Me.AcFieldStart(9), 4, 0)
                            ' Index 10 maps to slot _11.
                            .AcFieldStart_11 = QSSHPNET.VarToHPUnsignedNum(Me.AcFieldStart(10), 4, 0)
                            ' Index 11 goes to slot _12.
                            .AcFieldStart_12 = QSSHPNET.VarToHPUnsignedNum(Me.AcFieldStart(11), 4, 0)
                            ' Index 12 fills slot _13.
                            .AcFieldStart_13 = QSSHPNET.VarToHPUnsignedNum(Me.AcFieldStart(12), 4, 0)
                            ' Index 13 maps to slot _14.
                            .AcFieldStart_14 = QSSHPNET.VarToHPUnsignedNum(Me.AcFieldStart(13), 4, 0)
                            ' Index 14 goes to slot _15.
                            .AcFieldStart_15 = QSSHPNET.VarToHPUnsignedNum(Me.AcFieldStart(14), 4, 0)
                            ' Index 15 is the last AcFieldStart entry read, so this array needs
                            ' sixteen elements too.
                            .AcFieldStart_16 = QSSHPNET.VarToHPUnsignedNum(Me.AcFieldStart(15), 4, 0)
                            ' 4 AC_FIELD_LEN is unsigned_number natural
                            .AcFieldLen_1 = QSSHPNET.VarToHPUnsignedNum(Me.AcFieldLen(0), 4, 0)
                            ' AcFieldLen entry k goes to AcFieldLen_(k+1), matching
                            ' AcFieldStart entry k in AcFieldStart_(k+1), so a start and its
                            ' length share the same slot suffix.
                            .AcFieldLen_2 = QSSHPNET.VarToHPUnsignedNum(Me.AcFieldLen(1), 4, 0)
                            ' Index 2 of AcFieldLen goes to slot _3, the same slot number that
                            ' AcFieldStart index 2 used.
                            .AcFieldLen_3 = QSSHPNET.VarToHPUnsignedNum(Me.AcFieldLen(2), 4, 0)
                            ' Index 3 fills slot _4.
                            .AcFieldLen_4 = QSSHPNET.VarToHPUnsignedNum(Me.AcFieldLen(3), 4, 0)
                            ' Index 4 maps to slot _5.
                            .AcFieldLen_5 = QSSHPNET.VarToHPUnsignedNum(Me.AcFieldLen(4), 4, 0)
                            ' Index 5 goes to slot _6.
                            .AcFieldLen_6 = QSSHPNET.VarToHPUnsignedNum(Me.AcFieldLen(5), 4, 0)
                            ' Index 6 fills slot _7.
                            .AcFieldLen_7 = QSSHPNET.VarToHPUnsignedNum(Me.AcFieldLen(6), 4, 0)
                            ' Index 7 maps to slot _8.
                            .AcFieldLen_8 = QSSHPNET.VarToHPUnsignedNum(Me.AcFieldLen(7), 4, 0)
                            ' Index 8 goes to slot _9.
                            .AcFieldLen_9 = QSSHPNET.VarToHPUnsignedNum(Me.AcFieldLen(8), 4, 0)
                            ' Index 9 fills slot _10.
                            .AcFieldLen_10 = QSSHPNET.VarToHPUnsignedNum(Me.AcFieldLen(9), 4, 0)
                            ' Index 10 maps to slot _11.
                            .AcFieldLen_11 = QSSHPNET.VarToHPUnsignedNum(Me.AcFieldLen(10), 4, 0)
                            ' Index 11 goes to slot _12.
                            .AcFieldLen_12 = QSSHPNET.VarToHPUnsignedNum(Me.AcFieldLen(11), 4, 0)
                            ' Index 12 fills slot _13.
                            .AcFieldLen_13 = QSSHPNET.VarToHPUnsignedNum(Me.AcFieldLen(12), 4, 0)
                            ' Index 13 maps to slot _14.
                            .AcFieldLen_14 = QSSHPNET.VarToHPUnsignedNum(Me.AcFieldLen(13), 4, 0)
                            ' Index 14 goes to slot _15.
                            .AcFieldLen_15 = QSSHPNET.VarToHPUnsignedNum(Me.AcFieldLen(14), 4, 0)
                            ' Index 15 is the last AcFieldLen entry read. A fifteen-element
                            ' AcFieldLen throws here, after the AcFieldStart slots are complete.
                            .AcFieldLen_16 = QSSHPNET.VarToHPUnsignedNum(Me.AcFieldLen(15), 4, 0)
                            ' 1 AC_FIELD_BALSHEET is string array_x natural right
                            If Me.AcFieldBalsheet(0) IsNot Nothing Then
                                ' AcFieldBalsheet is the last array in this branch. Like the
                                ' others it is read at indexes 0 to 15, with no bound taken
                                ' from AcNoFields.
                                .AcFieldBalsheet_1 = QSSHPNET.VBStrToHPStr(Me.AcFieldBalsheet(0).PadRight(1), 1)
                            Else
                                ' A Nothing AcFieldBalsheet entry 0 becomes one space in slot _1.
                                .AcFieldBalsheet_1 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 1 goes to slot _2. A one-element AcFieldBalsheet fails here,
                            ' even though every earlier array in the branch has been written.
                            If Me.AcFieldBalsheet(1) IsNot Nothing Then
                                ' Entry 1 is padded on the right to one character.
                                .AcFieldBalsheet_2 = QSSHPNET.VBStrToHPStr(Me.AcFieldBalsheet(1).PadRight(1), 1)
                            Else
                                ' One blank for a Nothing entry 1.
                                .AcFieldBalsheet_2 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 2 fills slot _3.
                            If Me.AcFieldBalsheet(2) IsNot Nothing Then
                                ' Entry 2 is sent with width 1.
                                .AcFieldBalsheet_3 = QSSHPNET.VBStrToHPStr(Me.AcFieldBalsheet(2).PadRight(1), 1)
                            Else
                                ' A Nothing entry 2 gives one space.
                                .AcFieldBalsheet_3 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 3 maps to slot _4.
                            If Me.AcFieldBalsheet(3) IsNot Nothing Then
                                ' Entry 3 follows the one-character rule.
                                .AcFieldBalsheet_4 = QSSHPNET.VBStrToHPStr(Me.AcFieldBalsheet(3).PadRight(1), 1)
                            Else
                                ' Slot _4 gets one blank for a Nothing entry 3.
                                .AcFieldBalsheet_4 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 4 goes to slot _5.
                            If Me.AcFieldBalsheet(4) IsNot Nothing Then
                                ' Entry 4 is padded to one character.
                                .AcFieldBalsheet_5 = QSSHPNET.VBStrToHPStr(Me.AcFieldBalsheet(4).PadRight(1), 1)
                            Else
                                ' One space for a Nothing entry 4.
                                .AcFieldBalsheet_5 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 5 fills slot _6.
                            If Me.AcFieldBalsheet(5) IsNot Nothing Then
                                ' Entry 5 is sent with width 1.
                                .AcFieldBalsheet_6 = QSSHPNET.VBStrToHPStr(Me.AcFieldBalsheet(5).PadRight(1), 1)
                            Else
                                ' A Nothing entry 5 becomes one blank.
                                .AcFieldBalsheet_6 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 6 maps to slot _7.
                            If Me.AcFieldBalsheet(6) IsNot Nothing Then
                                ' Entry 6 follows the one-character rule.
                                .AcFieldBalsheet_7 = QSSHPNET.VBStrToHPStr(Me.AcFieldBalsheet(6).PadRight(1), 1)
                            Else
                                ' One space for a Nothing entry 6.
                                .AcFieldBalsheet_7 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 7 goes to slot _8.
                            If Me.AcFieldBalsheet(7) IsNot Nothing Then
                                ' Entry 7 is padded on the right.
                                .AcFieldBalsheet_8 = QSSHPNET.VBStrToHPStr(Me.AcFieldBalsheet(7).PadRight(1), 1)
                            Else
                                ' Slot _8 gets one blank for a Nothing entry 7.
                                .AcFieldBalsheet_8 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 8 fills slot _9.
                            If Me.AcFieldBalsheet(8) IsNot Nothing Then
                                ' Entry 8 is sent with width 1.
                                .AcFieldBalsheet_9 = QSSHPNET.VBStrToHPStr(Me.AcFieldBalsheet(8).PadRight(1), 1)
                            Else
                                ' A Nothing entry 8 gives one space.
                                .AcFieldBalsheet_9 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 9 maps to slot _10.
                            If Me.AcFieldBalsheet(9) IsNot Nothing Then
                                ' Slot _10 takes index 9.
                                .AcFieldBalsheet_10 = QSSHPNET.VBStrToHPStr(Me.AcFieldBalsheet(9).PadRight(1), 1)
                            Else
                                ' One blank for a Nothing entry 9.
                                .AcFieldBalsheet_10 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 10 goes to slot _11.
                            If Me.AcFieldBalsheet(10) IsNot Nothing Then
                                ' Entry 10 follows the one-character rule.
                                .AcFieldBalsheet_11 = QSSHPNET.VBStrToHPStr(Me.AcFieldBalsheet(10).PadRight(1), 1)
                            Else
                                ' A Nothing entry 10 becomes one space.
                                .AcFieldBalsheet_11 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 11 fills slot _12.
                            If Me.AcFieldBalsheet(11) IsNot Nothing Then
                                ' Entry 11 is padded to one character.
                                .AcFieldBalsheet_12 = QSSHPNET.VBStrToHPStr(Me.AcFieldBalsheet(11).PadRight(1), 1)
                            Else
                                ' One blank for a Nothing entry 11.
                                .AcFieldBalsheet_12 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 12 maps to slot _13.
                            If Me.AcFieldBalsheet(12) IsNot Nothing Then
                                ' Entry 12 is sent with width 1.
                                .AcFieldBalsheet_13 = QSSHPNET.VBStrToHPStr(Me.AcFieldBalsheet(12).PadRight(1), 1)
                            Else
                                ' Slot _13 gets one space for a Nothing entry 12.
                                .AcFieldBalsheet_13 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 13 goes to slot _14.
                            If Me.AcFieldBalsheet(13) IsNot Nothing Then
                                ' Entry 13 is padded on the right.
                                .AcFieldBalsheet_14 = QSSHPNET.VBStrToHPStr(Me.AcFieldBalsheet(13).PadRight(1), 1)
                            Else
                                ' A Nothing entry 13 gives one blank.
                                .AcFieldBalsheet_14 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 14 fills slot _15.
                            If Me.AcFieldBalsheet(14) IsNot Nothing Then
                                ' Entry 14 follows the same rule.
                                .AcFieldBalsheet_15 = QSSHPNET.VBStrToHPStr(Me.AcFieldBalsheet(14).PadRight(1), 1)
                            Else
                                ' One space for a Nothing entry 14.
                                .AcFieldBalsheet_15 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' The last AcFieldBalsheet test, and the last array read in this
                            ' branch. After this only the three audit fields remain before the
                            ' string is built.
                            If Me.AcFieldBalsheet(15) IsNot Nothing Then
                                ' Entry 15 fills slot _16.
                                .AcFieldBalsheet_16 = QSSHPNET.VBStrToHPStr(Me.AcFieldBalsheet(15).PadRight(1), 1)
                            Else
                                ' Slot _16 gets one blank for a Nothing entry 15.
                                .AcFieldBalsheet_16 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' 4 AUDIT_DATE is date 
                            .AuditDate = QSSHPNET.VBDateToHPUnsignedNum(Me.AuditDate)
                            ' 8 AUDIT_TIME is unsigned_number natural
                            .AuditTime = QSSHPNET.VarToHPUnsignedNum(Me.AuditTime, 8, 0)
                            ' 8 AUDIT_ID is string natural right
                            If Me.AuditId IsNot Nothing Then
                                ' In this branch AuditDate goes through VBDateToHPUnsignedNum,
                                ' AuditTime is a number of width 8 and AuditId is 8 characters
                                ' of text. "CLERK01", 7 characters, goes out as "CLERK01" plus
                                ' one space. The HP branch gives AuditId only 4 characters.
                                .AuditId = QSSHPNET.VBStrToHPStr(Me.AuditId.PadRight(8), 8)
                            Else
                                ' A Nothing AuditId becomes eight spaces.
                                .AuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                            End If

                            '
                            ' complete the CONTRIVED field conversions
                            '
                            ' copy the AsString value to the AsString variable
                            AsString = sQDBIInt.AsString 'string values to string variable
                            '
                        End With

                    Catch e As Exception

                        ' The dialog is modal, so the Throw on the next line runs only after
                        ' the user closes it. The text names the failing conversion's message
                        ' and stack trace, for example an IndexOutOfRangeException from an
                        ' array with fewer than 16 elements.
                        MsgBox("Error in public AsString.  Class>GLDSYS and structure>DISTRICT.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                        ' The new ApplicationException carries the original message and stack
                        ' trace only as text. The original exception is not passed as
                        ' InnerException, so callers can catch this only as
                        ' ApplicationException and cannot test for the original exception
                        ' type.
                        Throw New ApplicationException("Error in public AsString.  Class>GLDSYS and structure>DISTRICT.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)

                    End Try

                ' Any DataFormatString other than QDBI, after trimming and upper-casing, comes
                ' here. That includes an empty string and a misspelt name, so a caller that
                ' mistypes QDBI gets the HP layout rather than an error. The two layouts
                ' differ in field widths and use different numeric and date converters, so one
                ' layout's output cannot be read as the other.
                Case Else
                    '
                    ' default the HP map format to make sure the data layout is correct by name 
                    Try
                        '
                        ' move vb string variables to the structure 
                        With sHPInt
                            '
                            ' no is string natural right
                            If Me.No IsNot Nothing Then
                                ' In this layout No is plain two-character text with no
                                ' InflateString call: "7" becomes "7" plus a space. The QDBI
                                ' branch builds a three-character field instead.
                                .No = QSSHPNET.VBStrToHPStr(Me.No.PadRight(2), 2)
                            Else
                                ' A Nothing No becomes two spaces here, whereas the QDBI
                                ' branch still passes it through InflateString.
                                .No = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' yr_no is string natural right
                            If Me.YrNo IsNot Nothing Then
                                ' YrNo here is two characters of plain text with no year
                                ' conversion. A four-character value is not shortened by
                                ' PadRight(2) and reaches VBStrToHPStr at full length.
                                .YrNo = QSSHPNET.VBStrToHPStr(Me.YrNo.PadRight(2), 2)
                            Else
                                ' A Nothing YrNo becomes two spaces here, while the QDBI branch
                                ' still sends it through VBStrToQDBIYear.
                                .YrNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' 30 name is string natural right
                            If Me.Name IsNot Nothing Then
                                ' Name is 30 characters in both layouts, so the same value
                                ' gives the same padded text in either branch.
                                .Name = QSSHPNET.VBStrToHPStr(Me.Name.PadRight(30), 30)
                            Else
                                ' A Nothing Name gives 30 blanks, exactly what the QDBI branch
                                ' writes for it, because Name has the same width in both layouts.
                                .Name = QSSHPNET.VBStrToHPStr(Space(30), 30)
                            End If
                            ' 2 status1 is string natural right
                            If Me.Status1 IsNot Nothing Then
                                ' Status1 is two characters here as in the QDBI branch. "A" is
                                ' sent as "A" plus a space.
                                .Status1 = QSSHPNET.VBStrToHPStr(Me.Status1.PadRight(2), 2)
                            Else
                                ' A Nothing Status1 becomes two spaces.
                                .Status1 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' 2 status2 is string natural right
                            If Me.Status2 IsNot Nothing Then
                                ' Status2 is padded on the right to two characters, the same as in
                                ' the other branch.
                                .Status2 = QSSHPNET.VBStrToHPStr(Me.Status2.PadRight(2), 2)
                            Else
                                ' Two blanks for a Nothing Status2.
                                .Status2 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' 2 status3 is string natural right
                            If Me.Status3 IsNot Nothing Then
                                ' Status3 follows the same two-character rule.
                                .Status3 = QSSHPNET.VBStrToHPStr(Me.Status3.PadRight(2), 2)
                            Else
                                ' A Nothing Status3 gives two spaces.
                                .Status3 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' 1 collapse_level is string natural right
                            If Me.CollapseLevel IsNot Nothing Then
                                ' CollapseLevel is one character in both layouts. An empty value
                                ' becomes a single space.
                                .CollapseLevel = QSSHPNET.VBStrToHPStr(Me.CollapseLevel.PadRight(1), 1)
                            Else
                                ' One blank for a Nothing CollapseLevel.
                                .CollapseLevel = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' 1 no_collapse_option is string natural right
                            If Me.NoCollapseOption IsNot Nothing Then
                                ' NoCollapseOption is padded on the right to one character.
                                .NoCollapseOption = QSSHPNET.VBStrToHPStr(Me.NoCollapseOption.PadRight(1), 1)
                            Else
                                ' A Nothing NoCollapseOption becomes one space.
                                .NoCollapseOption = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' 2 gl_di_no is string natural right
                            If Me.GlDiNo IsNot Nothing Then
                                ' GlDiNo is two characters of text here, against three through
                                ' InflateString in the QDBI branch; "5" becomes "5" plus a
                                ' space.
                                .GlDiNo = QSSHPNET.VBStrToHPStr(Me.GlDiNo.PadRight(2), 2)
                            Else
                                ' A Nothing GlDiNo gives two plain spaces here, where the QDBI
                                ' branch passes three spaces through InflateString.
                                .GlDiNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' 2 actbal_flag is string natural right
                            If Me.ActbalFlag IsNot Nothing Then
                                ' ActbalFlag keeps its two-character width in this layout.
                                .ActbalFlag = QSSHPNET.VBStrToHPStr(Me.ActbalFlag.PadRight(2), 2)
                            Else
                                ' Two blanks for a Nothing ActbalFlag.
                                .ActbalFlag = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' 8 overide_pwd is string natural right
                            If Me.OveridePwd IsNot Nothing Then
                                ' OveridePwd is eight characters here too. A six-character value
                                ' gains two trailing spaces.
                                .OveridePwd = QSSHPNET.VBStrToHPStr(Me.OveridePwd.PadRight(8), 8)
                            Else
                                ' A Nothing OveridePwd becomes eight spaces.
                                .OveridePwd = QSSHPNET.VBStrToHPStr(Space(8), 8)
                            End If
                            ' 2 mapping_beg is string array_x natural right
                            ' complete the CONTRIVED field conversions
                            If Me.MappingBeg(0) IsNot Nothing Then
                                ' The mapping arrays keep the same 2-character text width and
                                ' the same 0-to-15 indexing as in the QDBI branch.
                                .MappingBeg_1 = QSSHPNET.VBStrToHPStr(Me.MappingBeg(0).PadRight(2), 2)
                            Else
                                ' A Nothing MappingBeg entry 0 fills slot _1 with two spaces, as
                                ' it does in the QDBI branch.
                                .MappingBeg_1 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' Index 1 of MappingBeg goes to slot _2 in sHPInt. A one-element array
                            ' throws here, and the Catch of this branch handles it.
                            If Me.MappingBeg(1) IsNot Nothing Then
                                ' "12" fills slot _2 exactly, and "9" becomes "9" plus a space.
                                .MappingBeg_2 = QSSHPNET.VBStrToHPStr(Me.MappingBeg(1).PadRight(2), 2)
                            Else
                                ' Two blanks for a Nothing entry 1.
                                .MappingBeg_2 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' Index 2 fills slot _3.
                            If Me.MappingBeg(2) IsNot Nothing Then
                                ' Entry 2 is padded on the right to two characters.
                                .MappingBeg_3 = QSSHPNET.VBStrToHPStr(Me.MappingBeg(2).PadRight(2), 2)
                            Else
                                ' A Nothing entry 2 gives two spaces.
                                .MappingBeg_3 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' Index 3 maps to slot _4.
                            If Me.MappingBeg(3) IsNot Nothing Then
                                ' Entry 3 is sent with width 2.
                                .MappingBeg_4 = QSSHPNET.VBStrToHPStr(Me.MappingBeg(3).PadRight(2), 2)
                            Else
                                ' Slot _4 gets two blanks for a Nothing entry 3.
                                .MappingBeg_4 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' Index 4 goes to slot _5.
                            If Me.MappingBeg(4) IsNot Nothing Then
                                ' Entry 4 follows the two-character rule.
                                .MappingBeg_5 = QSSHPNET.VBStrToHPStr(Me.MappingBeg(4).PadRight(2), 2)
                            Else
                                ' Two spaces for a Nothing entry 4.
                                .MappingBeg_5 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' Index 5 fills slot _6.
                            If Me.MappingBeg(5) IsNot Nothing Then
                                ' Entry 5 is padded to two characters.
                                .MappingBeg_6 = QSSHPNET.VBStrToHPStr(Me.MappingBeg(5).PadRight(2), 2)
                            Else
                                ' A Nothing entry 5 becomes two blanks.
                                .MappingBeg_6 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' Index 6 maps to slot _7.
                            If Me.MappingBeg(6) IsNot Nothing Then
                                ' Entry 6 is sent with width 2.
                                .MappingBeg_7 = QSSHPNET.VBStrToHPStr(Me.MappingBeg(6).PadRight(2), 2)
                            Else
                                ' Two spaces for a Nothing entry 6.
                                .MappingBeg_7 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' Index 7 goes to slot _8.
                            If Me.MappingBeg(7) IsNot Nothing Then
                                ' Entry 7 follows the two-character rule.
                                .MappingBeg_8 = QSSHPNET.VBStrToHPStr(Me.MappingBeg(7).PadRight(2), 2)
                            Else
                                ' Slot _8 gets two blanks for a Nothing entry 7.
                                .MappingBeg_8 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' Index 8 fills slot _9. An eight-element MappingBeg stops here.
                            If Me.MappingBeg(8) IsNot Nothing Then
                                ' Entry 8 is padded on the right.
                                .MappingBeg_9 = QSSHPNET.VBStrToHPStr(Me.MappingBeg(8).PadRight(2), 2)
                            Else
                                ' A Nothing entry 8 gives two spaces.
                                .MappingBeg_9 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' Index 9 maps to slot _10.
                            If Me.MappingBeg(9) IsNot Nothing Then
                                ' Slot _10 takes index 9.
                                .MappingBeg_10 = QSSHPNET.VBStrToHPStr(Me.MappingBeg(9).PadRight(2), 2)
                            Else
                                ' Two blanks for a Nothing entry 9.
                                .MappingBeg_10 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' Index 10 goes to slot _11.
                            If Me.MappingBeg(10) IsNot Nothing Then
                                ' Entry 10 is sent with width 2.
                                .MappingBeg_11 = QSSHPNET.VBStrToHPStr(Me.MappingBeg(10).PadRight(2), 2)
                            Else
                                ' A Nothing entry 10 becomes two spaces.
                                .MappingBeg_11 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' Index 11 fills slot _12.
                            If Me.MappingBeg(11) IsNot Nothing Then
                                ' Entry 11 follows the two-character rule.
                                .MappingBeg_12 = QSSHPNET.VBStrToHPStr(Me.MappingBeg(11).PadRight(2), 2)
                            Else
                                ' Two blanks for a Nothing entry 11.
                                .MappingBeg_12 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' Index 12 maps to slot _13.
                            If Me.MappingBeg(12) IsNot Nothing Then
                                ' Entry 12 is padded to two characters.
                                .MappingBeg_13 = QSSHPNET.VBStrToHPStr(Me.MappingBeg(12).PadRight(2), 2)
                            Else
                                ' Slot _13 gets two spaces for a Nothing entry 12.
                                .MappingBeg_13 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' Index 13 goes to slot _14.
                            If Me.MappingBeg(13) IsNot Nothing Then
                                ' Entry 13 is sent with width 2.
                                .MappingBeg_14 = QSSHPNET.VBStrToHPStr(Me.MappingBeg(13).PadRight(2), 2)
                            Else
                                ' A Nothing entry 13 gives two blanks.
                                .MappingBeg_14 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' Index 14 fills slot _15.
                            If Me.MappingBeg(14) IsNot Nothing Then
                                ' Entry 14 follows the two-character rule.
                                .MappingBeg_15 = QSSHPNET.VBStrToHPStr(Me.MappingBeg(14).PadRight(2), 2)
                            Else
                                ' Two spaces for a Nothing entry 14.
                                .MappingBeg_15 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' The last MappingBeg test in this layout, at index 15.
                            If Me.MappingBeg(15) IsNot Nothing Then
                                ' In this branch too, a MappingBeg array with fewer than 16
                                ' elements fails at the first index past its end, and the
                                ' Catch below handles it the same way as in the QDBI branch.
                                .MappingBeg_16 = QSSHPNET.VBStrToHPStr(Me.MappingBeg(15).PadRight(2), 2)
                            Else
                                ' A Nothing entry 15 fills slot _16 with two blanks.
                                .MappingBeg_16 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' 2 mapping_len is string array_x natural right
                            If Me.MappingLen(0) IsNot Nothing Then
                                ' MappingLen entry 0 fills slot _1 padded to two characters, the
                                ' same as in the QDBI branch.
                                .MappingLen_1 = QSSHPNET.VBStrToHPStr(Me.MappingLen(0).PadRight(2), 2)
                            Else
                                ' Two spaces for a Nothing MappingLen entry 0.
                                .MappingLen_1 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' Index 1 goes to slot _2. MappingLen is checked separately from
                            ' MappingBeg, so it needs its own sixteen elements.
                            If Me.MappingLen(1) IsNot Nothing Then
                                ' Entry 1 is sent with width 2.
                                .MappingLen_2 = QSSHPNET.VBStrToHPStr(Me.MappingLen(1).PadRight(2), 2)
                            Else
                                ' A Nothing entry 1 becomes two blanks.
                                .MappingLen_2 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' Index 2 fills slot _3.
                            If Me.MappingLen(2) IsNot Nothing Then
                                ' Entry 2 follows the two-character rule.
                                .MappingLen_3 = QSSHPNET.VBStrToHPStr(Me.MappingLen(2).PadRight(2), 2)
                            Else
                                ' Two spaces for a Nothing entry 2.
                                .MappingLen_3 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' Index 3 maps to slot _4.
                            If Me.MappingLen(3) IsNot Nothing Then
                                ' Entry 3 is padded on the right.
                                .MappingLen_4 = QSSHPNET.VBStrToHPStr(Me.MappingLen(3).PadRight(2), 2)
                            Else
                                ' Slot _4 gets two blanks for a Nothing entry 3.
                                .MappingLen_4 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' Index 4 goes to slot _5.
                            If Me.MappingLen(4) IsNot Nothing Then
                                ' Entry 4 is sent with width 2.
                                .MappingLen_5 = QSSHPNET.VBStrToHPStr(Me.MappingLen(4).PadRight(2), 2)
                            Else
                                ' A Nothing entry 4 gives two spaces.
                                .MappingLen_5 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' Index 5 fills slot _6.
                            If Me.MappingLen(5) IsNot Nothing Then
                                ' Entry 5 follows the two-character rule.
                                .MappingLen_6 = QSSHPNET.VBStrToHPStr(Me.MappingLen(5).PadRight(2), 2)
                            Else
                                ' Two blanks for a Nothing entry 5.
                                .MappingLen_6 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' Index 6 maps to slot _7.
                            If Me.MappingLen(6) IsNot Nothing Then
                                ' Entry 6 is padded to two characters.
                                .MappingLen_7 = QSSHPNET.VBStrToHPStr(Me.MappingLen(6).PadRight(2), 2)
                            Else
                                ' A Nothing entry 6 becomes two spaces.
                                .MappingLen_7 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' Index 7 goes to slot _8.
                            If Me.MappingLen(7) IsNot Nothing Then
                                ' Entry 7 is sent with width 2.
                                .MappingLen_8 = QSSHPNET.VBStrToHPStr(Me.MappingLen(7).PadRight(2), 2)
                            Else
                                ' Slot _8 gets two blanks for a Nothing entry 7.
                                .MappingLen_8 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' Index 8 fills slot _9.
                            If Me.MappingLen(8) IsNot Nothing Then
                                ' Entry 8 follows the two-character rule.
                                .MappingLen_9 = QSSHPNET.VBStrToHPStr(Me.MappingLen(8).PadRight(2), 2)
                            Else
                                ' Two spaces for a Nothing entry 8.
                                .MappingLen_9 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' Index 9 maps to slot _10.
                            If Me.MappingLen(9) IsNot Nothing Then
                                ' Slot _10 takes index 9.
                                .MappingLen_10 = QSSHPNET.VBStrToHPStr(Me.MappingLen(9).PadRight(2), 2)
                            Else
                                ' A Nothing entry 9 gives two blanks.
                                .MappingLen_10 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' Index 10 goes to slot _11.
                            If Me.MappingLen(10) IsNot Nothing Then
                                ' Entry 10 is padded on the right.
                                .MappingLen_11 = QSSHPNET.VBStrToHPStr(Me.MappingLen(10).PadRight(2), 2)
                            Else
                                ' Two spaces for a Nothing entry 10.
                                .MappingLen_11 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' Index 11 fills slot _12.
                            If Me.MappingLen(11) IsNot Nothing Then
                                ' Entry 11 is sent with width 2.
                                .MappingLen_12 = QSSHPNET.VBStrToHPStr(Me.MappingLen(11).PadRight(2), 2)
                            Else
                                ' A Nothing entry 11 becomes two blanks.
                                .MappingLen_12 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' Index 12 maps to slot _13.
                            If Me.MappingLen(12) IsNot Nothing Then
                                ' Entry 12 follows the two-character rule.
                                .MappingLen_13 = QSSHPNET.VBStrToHPStr(Me.MappingLen(12).PadRight(2), 2)
                            Else
                                ' Slot _13 gets two spaces for a Nothing entry 12.
                                .MappingLen_13 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' Index 13 goes to slot _14.
                            If Me.MappingLen(13) IsNot Nothing Then
                                ' Entry 13 is padded to two characters.
                                .MappingLen_14 = QSSHPNET.VBStrToHPStr(Me.MappingLen(13).PadRight(2), 2)
                            Else
                                ' Two blanks for a Nothing entry 13.
                                .MappingLen_14 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' Index 14 fills slot _15.
                            If Me.MappingLen(14) IsNot Nothing Then
                                ' Entry 14 is sent with width 2.
                                .MappingLen_15 = QSSHPNET.VBStrToHPStr(Me.MappingLen(14).PadRight(2), 2)
                            Else
                                ' A Nothing entry 14 gives two spaces.
                                .MappingLen_15 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' The last MappingLen test in this layout, at index 15.
                            If Me.MappingLen(15) IsNot Nothing Then
                                ' Entry 15 fills slot _16.
                                .MappingLen_16 = QSSHPNET.VBStrToHPStr(Me.MappingLen(15).PadRight(2), 2)
                            Else
                                ' Slot _16 gets two blanks for a Nothing entry 15.
                                .MappingLen_16 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' 46 acct_title is string natural right
                            If Me.AcctTitle IsNot Nothing Then
                                ' The three account texts are 46 characters here, 18 fewer
                                ' than in the QDBI layout. PadRight(46) leaves a 50-character
                                ' title at 50, and whatever happens to the 4 extra characters
                                ' is up to VBStrToHPStr. A title that fits the QDBI record may
                                ' therefore not fit this one.
                                .AcctTitle = QSSHPNET.VBStrToHPStr(Me.AcctTitle.PadRight(46), 46)
                            Else
                                ' A Nothing AcctTitle becomes 46 spaces here, against 64 in the
                                ' QDBI branch.
                                .AcctTitle = QSSHPNET.VBStrToHPStr(Space(46), 46)
                            End If
                            ' 46 acct_preset is string natural right
                            If Me.AcctPreset IsNot Nothing Then
                                ' AcctPreset is 46 characters here; a Nothing value becomes 46
                                ' spaces.
                                .AcctPreset = QSSHPNET.VBStrToHPStr(Me.AcctPreset.PadRight(46), 46)
                            Else
                                ' Space(46) matches the width argument 46, so an absent AcctPreset
                                ' reaches the converter at the same length as a padded short one.
                                .AcctPreset = QSSHPNET.VBStrToHPStr(Space(46), 46)
                            End If
                            ' 46 acct_preset_req is string natural right
                            If Me.AcctPresetReq IsNot Nothing Then
                                ' AcctPresetReq follows the same 46-character rule as the
                                ' other two account texts in this layout.
                                .AcctPresetReq = QSSHPNET.VBStrToHPStr(Me.AcctPresetReq.PadRight(46), 46)
                            Else
                                ' A Nothing AcctPresetReq gives 46 blanks. Together the three
                                ' account texts give 138 characters of input in this layout.
                                .AcctPresetReq = QSSHPNET.VBStrToHPStr(Space(46), 46)
                            End If
                            ' 4 fund_loc is unsigned_number
                            .FundLoc = QSSHPNET.VarToCOMP(Me.FundLoc, 4, 0)
                            ' 4 subfund_loc is unsigned_number
                            .SubfundLoc = QSSHPNET.VarToCOMP(Me.SubfundLoc, 4, 0)
                            ' 4 resource is unsigned_number
                            .Resource = QSSHPNET.VarToCOMP(Me.Resource, 4, 0)
                            ' 4 project_year is unsigned_number
                            .ProjectYear = QSSHPNET.VarToCOMP(Me.ProjectYear, 4, 0)
                            ' 4 program is unsigned_number
                            .Program = QSSHPNET.VarToCOMP(Me.Program, 4, 0)
                            ' 4 subprogram is unsigned_number
                            .Subprogram = QSSHPNET.VarToCOMP(Me.Subprogram, 4, 0)
                            ' 4 function1 is unsigned_number
                            .Function1 = QSSHPNET.VarToCOMP(Me.Function1, 4, 0)
                            ' 4 object_loc is unsigned_number
                            .ObjectLoc = QSSHPNET.VarToCOMP(Me.ObjectLoc, 4, 0)
                            ' 4 subobject_loc is unsigned_number
                            .SubobjectLoc = QSSHPNET.VarToCOMP(Me.SubobjectLoc, 4, 0)
                            ' 4 school is unsigned_number
                            .School = QSSHPNET.VarToCOMP(Me.School, 4, 0)
                            ' 4 local_loc is unsigned_number
                            .LocalLoc = QSSHPNET.VarToCOMP(Me.LocalLoc, 4, 0)
                            ' 4 user_loc is unsigned_number
                            .UserLoc = QSSHPNET.VarToCOMP(Me.UserLoc, 4, 0)
                            ' 4 fy_no is unsigned_number
                            .FyNo = QSSHPNET.VarToCOMP(Me.FyNo, 4, 0)
                            ' 4 acctclass_len is unsigned_number
                            .AcctclassLen = QSSHPNET.VarToCOMP(Me.AcctclassLen, 4, 0)
                            ' 4 pseudocode_len is unsigned_number
                            .PseudocodeLen = QSSHPNET.VarToCOMP(Me.PseudocodeLen, 4, 0)
                            ' 4 ac_no_fields is unsigned_number
                            .AcNoFields = QSSHPNET.VarToCOMP(Me.AcNoFields, 4, 0)
                            ' 4 ac_field_id is string array_x natural right
                            If Me.AcFieldId(0) IsNot Nothing Then
                                ' AcFieldId keeps its 4-character width from the QDBI branch.
                                ' Between the two layouts only No, YrNo, GlDiNo, the three
                                ' account texts, AuditId and the numeric and date converters
                                ' differ.
                                .AcFieldId_1 = QSSHPNET.VBStrToHPStr(Me.AcFieldId(0).PadRight(4), 4)
                            Else
                                ' A Nothing AcFieldId entry 0 fills slot _1 with four spaces.
                                .AcFieldId_1 = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If
                            ' Index 1 of AcFieldId goes to slot _2. A one-element array throws
                            ' here.
                            If Me.AcFieldId(1) IsNot Nothing Then
                                ' "FD" becomes "FD" plus two spaces, and "FUND" fills the slot
                                ' exactly.
                                .AcFieldId_2 = QSSHPNET.VBStrToHPStr(Me.AcFieldId(1).PadRight(4), 4)
                            Else
                                ' Four blanks for a Nothing entry 1.
                                .AcFieldId_2 = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If
                            ' Index 2 fills slot _3.
                            If Me.AcFieldId(2) IsNot Nothing Then
                                ' Entry 2 is padded on the right to four characters.
                                .AcFieldId_3 = QSSHPNET.VBStrToHPStr(Me.AcFieldId(2).PadRight(4), 4)
                            Else
                                ' A Nothing entry 2 gives four spaces.
                                .AcFieldId_3 = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If
                            ' Index 3 maps to slot _4.
                            If Me.AcFieldId(3) IsNot Nothing Then
                                ' Entry 3 is sent with width 4.
                                .AcFieldId_4 = QSSHPNET.VBStrToHPStr(Me.AcFieldId(3).PadRight(4), 4)
                            Else
                                ' Slot _4 gets four blanks for a Nothing entry 3.
                                .AcFieldId_4 = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If
                            ' Index 4 goes to slot _5.
                            If Me.AcFieldId(4) IsNot Nothing Then
                                ' Entry 4 follows the four-character rule.
                                .AcFieldId_5 = QSSHPNET.VBStrToHPStr(Me.AcFieldId(4).PadRight(4), 4)
                            Else
                                ' Four spaces for a Nothing entry 4.
                                .AcFieldId_5 = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If
                            ' Index 5 fills slot _6.
                            If Me.AcFieldId(5) IsNot Nothing Then
                                ' Entry 5 is padded to four characters.
                                .AcFieldId_6 = QSSHPNET.VBStrToHPStr(Me.AcFieldId(5).PadRight(4), 4)
                            Else
                                ' A Nothing entry 5 becomes four blanks.
                                .AcFieldId_6 = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If
                            ' Index 6 maps to slot _7.
                            If Me.AcFieldId(6) IsNot Nothing Then
                                ' Entry 6 is sent with width 4.
                                .AcFieldId_7 = QSSHPNET.VBStrToHPStr(Me.AcFieldId(6).PadRight(4), 4)
                            Else
                                ' Four spaces for a Nothing entry 6.
                                .AcFieldId_7 = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If
                            ' Index 7 goes to slot _8.
                            If Me.AcFieldId(7) IsNot Nothing Then
                                ' Entry 7 follows the four-character rule.
                                .AcFieldId_8 = QSSHPNET.VBStrToHPStr(Me.AcFieldId(7).PadRight(4), 4)
                            Else
                                ' Slot _8 gets four blanks for a Nothing entry 7.
                                .AcFieldId_8 = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If
                            ' Index 8 fills slot _9.
                            If Me.AcFieldId(8) IsNot Nothing Then
                                ' Entry 8 is padded on the right.
                                .AcFieldId_9 = QSSHPNET.VBStrToHPStr(Me.AcFieldId(8).PadRight(4), 4)
                            Else
                                ' A Nothing entry 8 gives four spaces.
                                .AcFieldId_9 = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If
                            ' Index 9 maps to slot _10.
                            If Me.AcFieldId(9) IsNot Nothing Then
                                ' Slot _10 takes index 9.
                                .AcFieldId_10 = QSSHPNET.VBStrToHPStr(Me.AcFieldId(9).PadRight(4), 4)
                            Else
                                ' Four blanks for a Nothing entry 9.
                                .AcFieldId_10 = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If
                            ' Index 10 goes to slot _11.
                            If Me.AcFieldId(10) IsNot Nothing Then
                                ' Entry 10 is sent with width 4.
                                .AcFieldId_11 = QSSHPNET.VBStrToHPStr(Me.AcFieldId(10).PadRight(4), 4)
                            Else
                                ' A Nothing entry 10 becomes four spaces.
                                .AcFieldId_11 = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If
                            ' Index 11 fills slot _12.
                            If Me.AcFieldId(11) IsNot Nothing Then
                                ' Entry 11 follows the four-character rule.
                                .AcFieldId_12 = QSSHPNET.VBStrToHPStr(Me.AcFieldId(11).PadRight(4), 4)
                            Else
                                ' Four blanks for a Nothing entry 11.
                                .AcFieldId_12 = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If
                            ' Index 12 maps to slot _13.
                            If Me.AcFieldId(12) IsNot Nothing Then
                                ' Entry 12 is padded to four characters.
                                .AcFieldId_13 = QSSHPNET.VBStrToHPStr(Me.AcFieldId(12).PadRight(4), 4)
                            Else
                                ' Slot _13 gets four spaces for a Nothing entry 12.
                                .AcFieldId_13 = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If
                            ' Index 13 goes to slot _14.
                            If Me.AcFieldId(13) IsNot Nothing Then
                                ' Entry 13 is sent with width 4.
                                .AcFieldId_14 = QSSHPNET.VBStrToHPStr(Me.AcFieldId(13).PadRight(4), 4)
                            Else
                                ' A Nothing entry 13 gives four blanks.
                                .AcFieldId_14 = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If
                            ' Index 14 fills slot _15.
                            If Me.AcFieldId(14) IsNot Nothing Then
                                ' Entry 14 follows the four-character rule.
                                .AcFieldId_15 = QSSHPNET.VBStrToHPStr(Me.AcFieldId(14).PadRight(4), 4)
                            Else
                                ' Four spaces for a Nothing entry 14.
                                .AcFieldId_15 = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If
                            ' The last AcFieldId test in this layout, at index 15.
                            If Me.AcFieldId(15) IsNot Nothing Then
                                ' Entry 15 fills slot _16.
                                .AcFieldId_16 = QSSHPNET.VBStrToHPStr(Me.AcFieldId(15).PadRight(4), 4)
                            Else
                                ' Slot _16 gets four blanks for a Nothing entry 15.
                                .AcFieldId_16 = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If
                            ' 1 ac_field_delim is string array_x natural right
                            If Me.AcFieldDelim(0) IsNot Nothing Then
                                ' AcFieldDelim entry 0 fills slot _1 padded to one character. "-"
                                ' passes unchanged.
                                .AcFieldDelim_1 = QSSHPNET.VBStrToHPStr(Me.AcFieldDelim(0).PadRight(1), 1)
                            Else
                                ' A Nothing entry 0 becomes one space.
                                .AcFieldDelim_1 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 1 goes to slot _2. A one-element AcFieldDelim throws here.
                            If Me.AcFieldDelim(1) IsNot Nothing Then
                                ' Entry 1 is sent with width 1.
                                .AcFieldDelim_2 = QSSHPNET.VBStrToHPStr(Me.AcFieldDelim(1).PadRight(1), 1)
                            Else
                                ' One blank for a Nothing entry 1.
                                .AcFieldDelim_2 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 2 fills slot _3.
                            If Me.AcFieldDelim(2) IsNot Nothing Then
                                ' Entry 2 follows the one-character rule.
                                .AcFieldDelim_3 = QSSHPNET.VBStrToHPStr(Me.AcFieldDelim(2).PadRight(1), 1)
                            Else
                                ' A Nothing entry 2 gives one space.
                                .AcFieldDelim_3 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 3 maps to slot _4.
                            If Me.AcFieldDelim(3) IsNot Nothing Then
                                ' Entry 3 is padded on the right.
                                .AcFieldDelim_4 = QSSHPNET.VBStrToHPStr(Me.AcFieldDelim(3).PadRight(1), 1)
                            Else
                                ' Slot _4 gets one blank for a Nothing entry 3.
                                .AcFieldDelim_4 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 4 goes to slot _5.
                            If Me.AcFieldDelim(4) IsNot Nothing Then
                                ' Entry 4 is sent with width 1.
                                .AcFieldDelim_5 = QSSHPNET.VBStrToHPStr(Me.AcFieldDelim(4).PadRight(1), 1)
                            Else
                                ' One space for a Nothing entry 4.
                                .AcFieldDelim_5 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 5 fills slot _6.
                            If Me.AcFieldDelim(5) IsNot Nothing Then
                                ' Entry 5 follows the one-character rule.
                                .AcFieldDelim_6 = QSSHPNET.VBStrToHPStr(Me.AcFieldDelim(5).PadRight(1), 1)
                            Else
                                ' A Nothing entry 5 becomes one blank.
                                .AcFieldDelim_6 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 6 maps to slot _7.
                            If Me.AcFieldDelim(6) IsNot Nothing Then
                                ' Entry 6 is padded to one character.
                                .AcFieldDelim_7 = QSSHPNET.VBStrToHPStr(Me.AcFieldDelim(6).PadRight(1), 1)
                            Else
                                ' One space for a Nothing entry 6.
                                .AcFieldDelim_7 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 7 goes to slot _8.
                            If Me.AcFieldDelim(7) IsNot Nothing Then
                                ' Entry 7 is sent with width 1.
                                .AcFieldDelim_8 = QSSHPNET.VBStrToHPStr(Me.AcFieldDelim(7).PadRight(1), 1)
                            Else
                                ' Slot _8 gets one blank for a Nothing entry 7.
                                .AcFieldDelim_8 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 8 fills slot _9.
                            If Me.AcFieldDelim(8) IsNot Nothing Then
                                ' Entry 8 follows the one-character rule.
                                .AcFieldDelim_9 = QSSHPNET.VBStrToHPStr(Me.AcFieldDelim(8).PadRight(1), 1)
                            Else
                                ' A Nothing entry 8 gives one space.
                                .AcFieldDelim_9 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 9 maps to slot _10.
                            If Me.AcFieldDelim(9) IsNot Nothing Then
                                ' Slot _10 takes index 9.
                                .AcFieldDelim_10 = QSSHPNET.VBStrToHPStr(Me.AcFieldDelim(9).PadRight(1), 1)
                            Else
                                ' One blank for a Nothing entry 9.
                                .AcFieldDelim_10 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 10 goes to slot _11.
                            If Me.AcFieldDelim(10) IsNot Nothing Then
                                ' Entry 10 is padded on the right.
                                .AcFieldDelim_11 = QSSHPNET.VBStrToHPStr(Me.AcFieldDelim(10).PadRight(1), 1)
                            Else
                                ' A Nothing entry 10 becomes one space.
                                .AcFieldDelim_11 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 11 fills slot _12.
                            If Me.AcFieldDelim(11) IsNot Nothing Then
                                ' Entry 11 is sent with width 1.
                                .AcFieldDelim_12 = QSSHPNET.VBStrToHPStr(Me.AcFieldDelim(11).PadRight(1), 1)
                            Else
                                ' One blank for a Nothing entry 11.
                                .AcFieldDelim_12 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 12 maps to slot _13.
                            If Me.AcFieldDelim(12) IsNot Nothing Then
                                ' Entry 12 follows the one-character rule.
                                .AcFieldDelim_13 = QSSHPNET.VBStrToHPStr(Me.AcFieldDelim(12).PadRight(1), 1)
                            Else
                                ' Slot _13 gets one space for a Nothing entry 12.
                                .AcFieldDelim_13 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 13 goes to slot _14.
                            If Me.AcFieldDelim(13) IsNot Nothing Then
                                ' Entry 13 is padded to one character.
                                .AcFieldDelim_14 = QSSHPNET.VBStrToHPStr(Me.AcFieldDelim(13).PadRight(1), 1)
                            Else
                                ' A Nothing entry 13 gives one blank.
                                .AcFieldDelim_14 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 14 fills slot _15.
                            If Me.AcFieldDelim(14) IsNot Nothing Then
                                ' Entry 14 is sent with width 1.
                                .AcFieldDelim_15 = QSSHPNET.VBStrToHPStr(Me.AcFieldDelim(14).PadRight(1), 1)
                            Else
                                ' One space for a Nothing entry 14.
                                .AcFieldDelim_15 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' The last AcFieldDelim test in this layout, at index 15.
                            If Me.AcFieldDelim(15) IsNot Nothing Then
                                ' Entry 15 fills slot _16.
                                .AcFieldDelim_16 = QSSHPNET.VBStrToHPStr(Me.AcFieldDelim(15).PadRight(1), 1)
                            Else
                                ' Slot _16 gets one blank for a Nothing entry 15.
                                .AcFieldDelim_16 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' 4 ac_field_link is unsigned_number natural
                            .AcFieldLink_1 = QSSHPNET.VarToCOMP(Me.AcFieldLink(0), 4, 0)
                            ' Every numeric field in this branch, here and FundLoc through
                            ' AcNoFields above, goes through VarToCOMP instead of the
                            ' VarToHPUnsignedNum used by the QDBI branch. The width 4 and 0
                            ' decimals are the same. Because the converter differs between
                            ' layouts, a numeric line copied from one branch to the other must
                            ' have its call changed too.
                            .AcFieldLink_2 = QSSHPNET.VarToCOMP(Me.AcFieldLink(1), 4, 0)
                            ' Index 2 of AcFieldLink goes to slot _3 through VarToCOMP. A
                            ' two-element array throws here.
                            .AcFieldLink_3 = QSSHPNET.VarToCOMP(Me.AcFieldLink(2), 4, 0)
                            ' Index 3 fills slot _4.
                            .AcFieldLink_4 = QSSHPNET.VarToCOMP(Me.AcFieldLink(3), 4, 0)
                            ' Index 4 maps to slot _5.
                            .AcFieldLink_5 = QSSHPNET.VarToCOMP(Me.AcFieldLink(4), 4, 0)
                            ' Index 5 goes to slot _6.
                            .AcFieldLink_6 = QSSHPNET.VarToCOMP(Me.AcFieldLink(5), 4, 0)
                            ' Index 6 fills slot _7.
                            .AcFieldLink_7 = QSSHPNET.VarToCOMP(Me.AcFieldLink(6), 4, 0)
                            ' Index 7 maps to slot _8.
                            .AcFieldLink_8 = QSSHPNET.VarToCOMP(Me.AcFieldLink(7), 4, 0)
                            ' Index 8 goes to slot _9. An eight-element AcFieldLink stops here.
                            .AcFieldLink_9 = QSSHPNET.VarToCOMP(Me.AcFieldLink(8), 4, 0)
                            ' Index 9 fills slot _10.
                            .AcFieldLink_10 = QSSHPNET.VarToCOMP(Me.AcFieldLink(9), 4, 0)
                            ' Index 10 maps to slot _11.
                            .AcFieldLink_11 = QSSHPNET.VarToCOMP(Me.AcFieldLink(10), 4, 0)
                            ' Index 11 goes to slot _12.
                            .AcFieldLink_12 = QSSHPNET.VarToCOMP(Me.AcFieldLink(11), 4, 0)
                            ' Index 12 fills slot _13.
                            .AcFieldLink_13 = QSSHPNET.VarToCOMP(Me.AcFieldLink(12), 4, 0)
                            ' Index 13 maps to slot _14.
                            .AcFieldLink_14 = QSSHPNET.VarToCOMP(Me.AcFieldLink(13), 4, 0)
                            ' Index 14 goes to slot _15.
                            .AcFieldLink_15 = QSSHPNET.VarToCOMP(Me.AcFieldLink(14), 4, 0)
                            ' Index 15 is the last AcFieldLink entry read, so the array needs
                            ' 16 elements in this layout too.
                            .AcFieldLink_16 = QSSHPNET.VarToCOMP(Me.AcFieldLink(15), 4, 0)
                            ' 1 ac_field_sig is string array_x natural right
                            If Me.AcFieldSig(0) IsNot Nothing Then
                                ' AcFieldSig entry 0 fills slot _1 padded to one character.
                                .AcFieldSig_1 = QSSHPNET.VBStrToHPStr(Me.AcFieldSig(0).PadRight(1), 1)
                            Else
                                ' A Nothing entry 0 becomes one space.
                                .AcFieldSig_1 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 1 goes to slot _2. A one-element AcFieldSig throws here.
                            If Me.AcFieldSig(1) IsNot Nothing Then
                                ' Entry 1 is sent with width 1.
                                .AcFieldSig_2 = QSSHPNET.VBStrToHPStr(Me.AcFieldSig(1).PadRight(1), 1)
                            Else
                                ' One blank for a Nothing entry 1.
                                .AcFieldSig_2 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 2 fills slot _3.
                            If Me.AcFieldSig(2) IsNot Nothing Then
                                ' Entry 2 follows the one-character rule.
                                .AcFieldSig_3 = QSSHPNET.VBStrToHPStr(Me.AcFieldSig(2).PadRight(1), 1)
                            Else
                                ' A Nothing entry 2 gives one space.
                                .AcFieldSig_3 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 3 maps to slot _4.
                            If Me.AcFieldSig(3) IsNot Nothing Then
                                ' Entry 3 is padded on the right.
                                .AcFieldSig_4 = QSSHPNET.VBStrToHPStr(Me.AcFieldSig(3).PadRight(1), 1)
                            Else
                                ' Slot _4 gets one blank for a Nothing entry 3.
                                .AcFieldSig_4 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 4 goes to slot _5.
                            If Me.AcFieldSig(4) IsNot Nothing Then
                                ' Entry 4 is sent with width 1.
                                .AcFieldSig_5 = QSSHPNET.VBStrToHPStr(Me.AcFieldSig(4).PadRight(1), 1)
                            Else
                                ' One space for a Nothing entry 4.
                                .AcFieldSig_5 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 5 fills slot _6.
                            If Me.AcFieldSig(5) IsNot Nothing Then
                                ' Entry 5 follows the one-character rule.
                                .AcFieldSig_6 = QSSHPNET.VBStrToHPStr(Me.AcFieldSig(5).PadRight(1), 1)
                            Else
                                ' A Nothing entry 5 becomes one blank.
                                .AcFieldSig_6 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 6 maps to slot _7.
                            If Me.AcFieldSig(6) IsNot Nothing Then
                                ' Entry 6 is padded to one character.
                                .AcFieldSig_7 = QSSHPNET.VBStrToHPStr(Me.AcFieldSig(6).PadRight(1), 1)
                            Else
                                ' One space for a Nothing entry 6.
                                .AcFieldSig_7 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 7 goes to slot _8.
                            If Me.AcFieldSig(7) IsNot Nothing Then
                                ' Entry 7 is sent with width 1.
                                .AcFieldSig_8 = QSSHPNET.VBStrToHPStr(Me.AcFieldSig(7).PadRight(1), 1)
                            Else
                                ' Slot _8 gets one blank for a Nothing entry 7.
                                .AcFieldSig_8 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 8 fills slot _9.
                            If Me.AcFieldSig(8) IsNot Nothing Then
                                ' Entry 8 follows the one-character rule.
                                .AcFieldSig_9 = QSSHPNET.VBStrToHPStr(Me.AcFieldSig(8).PadRight(1), 1)
                            Else
                                ' A Nothing entry 8 gives one space.
                                .AcFieldSig_9 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 9 maps to slot _10.
                            If Me.AcFieldSig(9) IsNot Nothing Then
                                ' Slot _10 takes index 9.
                                .AcFieldSig_10 = QSSHPNET.VBStrToHPStr(Me.AcFieldSig(9).PadRight(1), 1)
                            Else
                                ' One blank for a Nothing entry 9.
                                .AcFieldSig_10 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 10 goes to slot _11.
                            If Me.AcFieldSig(10) IsNot Nothing Then
                                ' Entry 10 is padded on the right.
                                .AcFieldSig_11 = QSSHPNET.VBStrToHPStr(Me.AcFieldSig(10).PadRight(1), 1)
                            Else
                                ' A Nothing entry 10 becomes one space.
                                .AcFieldSig_11 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 11 fills slot _12.
                            If Me.AcFieldSig(11) IsNot Nothing Then
                                ' Entry 11 is sent with width 1.
                                .AcFieldSig_12 = QSSHPNET.VBStrToHPStr(Me.AcFieldSig(11).PadRight(1), 1)
                            Else
                                ' One blank for a Nothing entry 11.
                                .AcFieldSig_12 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 12 maps to slot _13.
                            If Me.AcFieldSig(12) IsNot Nothing Then
                                ' Entry 12 follows the one-character rule.
                                .AcFieldSig_13 = QSSHPNET.VBStrToHPStr(Me.AcFieldSig(12).PadRight(1), 1)
                            Else
                                ' Slot _13 gets one space for a Nothing entry 12.
                                .AcFieldSig_13 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 13 goes to slot _14.
                            If Me.AcFieldSig(13) IsNot Nothing Then
                                ' Entry 13 is padded to one character.
                                .AcFieldSig_14 = QSSHPNET.VBStrToHPStr(Me.AcFieldSig(13).PadRight(1), 1)
                            Else
                                ' A Nothing entry 13 gives one blank.
                                .AcFieldSig_14 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 14 fills slot _15.
                            If Me.AcFieldSig(14) IsNot Nothing Then
                                ' Entry 14 is sent with width 1.
                                .AcFieldSig_15 = QSSHPNET.VBStrToHPStr(Me.AcFieldSig(14).PadRight(1), 1)
                            Else
                                ' One space for a Nothing entry 14.
                                .AcFieldSig_15 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' The last AcFieldSig test in this layout, at index 15.
                            If Me.AcFieldSig(15) IsNot Nothing Then
                                ' Entry 15 fills slot _16.
                                .AcFieldSig_16 = QSSHPNET.VBStrToHPStr(Me.AcFieldSig(15).PadRight(1), 1)
                            Else
                                ' Slot _16 gets one blank for a Nothing entry 15.
                                .AcFieldSig_16 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' 1 ac_field_type is string array_x natural right
                            If Me.AcFieldType(0) IsNot Nothing Then
                                ' AcFieldType entry 0 fills slot _1. "AB" stays at two characters
                                ' after PadRight(1).
                                .AcFieldType_1 = QSSHPNET.VBStrToHPStr(Me.AcFieldType(0).PadRight(1), 1)
                            Else
                                ' A Nothing entry 0 becomes one space.
                                .AcFieldType_1 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 1 goes to slot _2. A one-element AcFieldType throws here.
                            If Me.AcFieldType(1) IsNot Nothing Then
                                ' Entry 1 is sent with width 1.
                                .AcFieldType_2 = QSSHPNET.VBStrToHPStr(Me.AcFieldType(1).PadRight(1), 1)
                            Else
                                ' One blank for a Nothing entry 1.
                                .AcFieldType_2 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 2 fills slot _3.
                            If Me.AcFieldType(2) IsNot Nothing Then
                                ' Entry 2 follows the one-character rule.
                                .AcFieldType_3 = QSSHPNET.VBStrToHPStr(Me.AcFieldType(2).PadRight(1), 1)
                            Else
                                ' A Nothing entry 2 gives one space.
                                .AcFieldType_3 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 3 maps to slot _4.
                            If Me.AcFieldType(3) IsNot Nothing Then
                                ' Entry 3 is padded on the right.
                                .AcFieldType_4 = QSSHPNET.VBStrToHPStr(Me.AcFieldType(3).PadRight(1), 1)
                            Else
                                ' Slot _4 gets one blank for a Nothing entry 3.
                                .AcFieldType_4 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 4 goes to slot _5.
                            If Me.AcFieldType(4) IsNot Nothing Then
                                ' Entry 4 is sent with width 1.
                                .AcFieldType_5 = QSSHPNET.VBStrToHPStr(Me.AcFieldType(4).PadRight(1), 1)
                            Else
                                ' One space for a Nothing entry 4.
                                .AcFieldType_5 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 5 fills slot _6.
                            If Me.AcFieldType(5) IsNot Nothing Then
                                ' Entry 5 follows the one-character rule.
                                .AcFieldType_6 = QSSHPNET.VBStrToHPStr(Me.AcFieldType(5).PadRight(1), 1)
                            Else
                                ' A Nothing entry 5 becomes one blank.
                                .AcFieldType_6 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 6 maps to slot _7.
                            If Me.AcFieldType(6) IsNot Nothing Then
                                ' Entry 6 is padded to one character.
                                .AcFieldType_7 = QSSHPNET.VBStrToHPStr(Me.AcFieldType(6).PadRight(1), 1)
                            Else
                                ' One space for a Nothing entry 6.
                                .AcFieldType_7 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 7 goes to slot _8.
                            If Me.AcFieldType(7) IsNot Nothing Then
                                ' Entry 7 is sent with width 1.
                                .AcFieldType_8 = QSSHPNET.VBStrToHPStr(Me.AcFieldType(7).PadRight(1), 1)
                            Else
                                ' Slot _8 gets one blank for a Nothing entry 7.
                                .AcFieldType_8 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 8 fills slot _9.
                            If Me.AcFieldType(8) IsNot Nothing Then
                                ' Entry 8 follows the one-character rule.
                                .AcFieldType_9 = QSSHPNET.VBStrToHPStr(Me.AcFieldType(8).PadRight(1), 1)
                            Else
                                ' A Nothing entry 8 gives one space.
                                .AcFieldType_9 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 9 maps to slot _10.
                            If Me.AcFieldType(9) IsNot Nothing Then
                                ' Slot _10 takes index 9.
                                .AcFieldType_10 = QSSHPNET.VBStrToHPStr(Me.AcFieldType(9).PadRight(1), 1)
                            Else
                                ' One blank for a Nothing entry 9.
                                .AcFieldType_10 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 10 goes to slot _11.
                            If Me.AcFieldType(10) IsNot Nothing Then
                                ' Entry 10 is padded on the right.
                                .AcFieldType_11 = QSSHPNET.VBStrToHPStr(Me.AcFieldType(10).PadRight(1), 1)
                            Else
                                ' A Nothing entry 10 becomes one space.
                                .AcFieldType_11 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 11 fills slot _12.
                            If Me.AcFieldType(11) IsNot Nothing Then
                                ' Entry 11 is sent with width 1.
                                .AcFieldType_12 = QSSHPNET.VBStrToHPStr(Me.AcFieldType(11).PadRight(1), 1)
                            Else
                                ' One blank for a Nothing entry 11.
                                .AcFieldType_12 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 12 maps to slot _13.
                            If Me.AcFieldType(12) IsNot Nothing Then
                                ' Entry 12 follows the one-character rule.
                                .AcFieldType_13 = QSSHPNET.VBStrToHPStr(Me.AcFieldType(12).PadRight(1), 1)
                            Else
                                ' Slot _13 gets one space for a Nothing entry 12.
                                .AcFieldType_13 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 13 goes to slot _14.
                            If Me.AcFieldType(13) IsNot Nothing Then
                                ' Entry 13 is padded to one character.
                                .AcFieldType_14 = QSSHPNET.VBStrToHPStr(Me.AcFieldType(13).PadRight(1), 1)
                            Else
                                ' A Nothing entry 13 gives one blank.
                                .AcFieldType_14 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 14 fills slot _15.
                            If Me.AcFieldType(14) IsNot Nothing Then
                                ' Entry 14 is sent with width 1.
                                .AcFieldType_15 = QSSHPNET.VBStrToHPStr(Me.AcFieldType(14).PadRight(1), 1)
                            Else
                                ' One space for a Nothing entry 14.
                                .AcFieldType_15 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' The last AcFieldType test in this layout, at index 15.
                            If Me.AcFieldType(15) IsNot Nothing Then
                                ' Entry 15 fills slot _16.
                                .AcFieldType_16 = QSSHPNET.VBStrToHPStr(Me.AcFieldType(15).PadRight(1), 1)
                            Else
                                ' Slot _16 gets one blank for a Nothing entry 15.
                                .AcFieldType_16 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' 1 ac_county_control is string array_x natural right
                            If Me.AcCountyControl(0) IsNot Nothing Then
                                ' AcCountyControl entry 0 fills slot _1 padded to one character.
                                .AcCountyControl_1 = QSSHPNET.VBStrToHPStr(Me.AcCountyControl(0).PadRight(1), 1)
                            Else
                                ' A Nothing entry 0 becomes one space.
                                .AcCountyControl_1 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 1 goes to slot _2. A one-element AcCountyControl throws here.
                            If Me.AcCountyControl(1) IsNot Nothing Then
                                ' Entry 1 is sent with width 1.
                                .AcCountyControl_2 = QSSHPNET.VBStrToHPStr(Me.AcCountyControl(1).PadRight(1), 1)
                            Else
                                ' One blank for a Nothing entry 1.
                                .AcCountyControl_2 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 2 fills slot _3.
                            If Me.AcCountyControl(2) IsNot Nothing Then
                                ' Entry 2 follows the one-character rule.
                                .AcCountyControl_3 = QSSHPNET.VBStrToHPStr(Me.AcCountyControl(2).PadRight(1), 1)
                            Else
                                ' A Nothing entry 2 gives one space.
                                .AcCountyControl_3 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 3 maps to slot _4.
                            If Me.AcCountyControl(3) IsNot Nothing Then
                                ' Entry 3 is padded on the right.
                                .AcCountyControl_4 = QSSHPNET.VBStrToHPStr(Me.AcCountyControl(3).PadRight(1), 1)
                            Else
                                ' Slot _4 gets one blank for a Nothing entry 3.
                                .AcCountyControl_4 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 4 goes to slot _5.
                            If Me.AcCountyControl(4) IsNot Nothing Then
                                ' Entry 4 is sent with width 1.
                                .AcCountyControl_5 = QSSHPNET.VBStrToHPStr(Me.AcCountyControl(4).PadRight(1), 1)
                            Else
                                ' One space for a Nothing entry 4.
                                .AcCountyControl_5 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 5 fills slot _6.
                            If Me.AcCountyControl(5) IsNot Nothing Then
                                ' Entry 5 follows the one-character rule.
                                .AcCountyControl_6 = QSSHPNET.VBStrToHPStr(Me.AcCountyControl(5).PadRight(1), 1)
                            Else
                                ' A Nothing entry 5 becomes one blank.
                                .AcCountyControl_6 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 6 maps to slot _7.
                            If Me.AcCountyControl(6) IsNot Nothing Then
                                ' Entry 6 is padded to one character.
                                .AcCountyControl_7 = QSSHPNET.VBStrToHPStr(Me.AcCountyControl(6).PadRight(1), 1)
                            Else
                                ' One space for a Nothing entry 6.
                                .AcCountyControl_7 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 7 goes to slot _8.
                            If Me.AcCountyControl(7) IsNot Nothing Then
                                ' Entry 7 is sent with width 1.
                                .AcCountyControl_8 = QSSHPNET.VBStrToHPStr(Me.AcCountyControl(7).PadRight(1), 1)
                            Else
                                ' Slot _8 gets one blank for a Nothing entry 7.
                                .AcCountyControl_8 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 8 fills slot _9.
                            If Me.AcCountyControl(8) IsNot Nothing Then
                                ' Entry 8 follows the one-character rule.
                                .AcCountyControl_9 = QSSHPNET.VBStrToHPStr(Me.AcCountyControl(8).PadRight(1), 1)
                            Else
                                ' A Nothing entry 8 gives one space.
                                .AcCountyControl_9 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 9 maps to slot _10.
                            If Me.AcCountyControl(9) IsNot Nothing Then
                                ' Slot _10 takes index 9.
                                .AcCountyControl_10 = QSSHPNET.VBStrToHPStr(Me.AcCountyControl(9).PadRight(1), 1)
                            Else
                                ' One blank for a Nothing entry 9.
                                .AcCountyControl_10 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 10 goes to slot _11.
                            If Me.AcCountyControl(10) IsNot Nothing Then
                                ' Entry 10 is padded on the right.
                                .AcCountyControl_11 = QSSHPNET.VBStrToHPStr(Me.AcCountyControl(10).PadRight(1), 1)
                            Else
                                ' A Nothing entry 10 becomes one space.
                                .AcCountyControl_11 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 11 fills slot _12.
                            If Me.AcCountyControl(11) IsNot Nothing Then
                                ' Entry 11 is sent with width 1.
                                .AcCountyControl_12 = QSSHPNET.VBStrToHPStr(Me.AcCountyControl(11).PadRight(1), 1)
                            Else
                                ' One blank for a Nothing entry 11.
                                .AcCountyControl_12 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 12 maps to slot _13.
                            If Me.AcCountyControl(12) IsNot Nothing Then
                                ' Entry 12 follows the one-character rule.
                                .AcCountyControl_13 = QSSHPNET.VBStrToHPStr(Me.AcCountyControl(12).PadRight(1), 1)
                            Else
                                ' Slot _13 gets one space for a Nothing entry 12.
                                .AcCountyControl_13 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 13 goes to slot _14.
                            If Me.AcCountyControl(13) IsNot Nothing Then
                                ' Entry 13 is padded to one character.
                                .AcCountyControl_14 = QSSHPNET.VBStrToHPStr(Me.AcCountyControl(13).PadRight(1), 1)
                            Else
                                ' A Nothing entry 13 gives one blank.
                                .AcCountyControl_14 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 14 fills slot _15.
                            If Me.AcCountyControl(14) IsNot Nothing Then
                                ' Entry 14 is sent with width 1.
                                .AcCountyControl_15 = QSSHPNET.VBStrToHPStr(Me.AcCountyControl(14).PadRight(1), 1)
                            Else
                                ' One space for a Nothing entry 14.
                                .AcCountyControl_15 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' The last AcCountyControl test in this layout, at index 15.
                            If Me.AcCountyControl(15) IsNot Nothing Then
                                ' Entry 15 fills slot _16.
                                .AcCountyControl_16 = QSSHPNET.VBStrToHPStr(Me.AcCountyControl(15).PadRight(1), 1)
                            Else
                                ' Slot _16 gets one blank for a Nothing entry 15.
                                .AcCountyControl_16 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' 1 ac_fy_control is string array_x natural right
                            If Me.AcFyControl(0) IsNot Nothing Then
                                ' AcFyControl entry 0 fills slot _1 padded to one character.
                                .AcFyControl_1 = QSSHPNET.VBStrToHPStr(Me.AcFyControl(0).PadRight(1), 1)
                            Else
                                ' A Nothing entry 0 becomes one space.
                                .AcFyControl_1 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 1 goes to slot _2. A one-element AcFyControl throws here.
                            If Me.AcFyControl(1) IsNot Nothing Then
                                ' Entry 1 is sent with width 1.
                                .AcFyControl_2 = QSSHPNET.VBStrToHPStr(Me.AcFyControl(1).PadRight(1), 1)
                            Else
                                ' One blank for a Nothing entry 1.
                                .AcFyControl_2 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 2 fills slot _3.
                            If Me.AcFyControl(2) IsNot Nothing Then
                                ' Entry 2 follows the one-character rule.
                                .AcFyControl_3 = QSSHPNET.VBStrToHPStr(Me.AcFyControl(2).PadRight(1), 1)
                            Else
                                ' A Nothing entry 2 gives one space.
                                .AcFyControl_3 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 3 maps to slot _4.
                            If Me.AcFyControl(3) IsNot Nothing Then
                                ' Entry 3 is padded on the right.
                                .AcFyControl_4 = QSSHPNET.VBStrToHPStr(Me.AcFyControl(3).PadRight(1), 1)
                            Else
                                ' Slot _4 gets one blank for a Nothing entry 3.
                                .AcFyControl_4 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 4 goes to slot _5.
                            If Me.AcFyControl(4) IsNot Nothing Then
                                ' Entry 4 is sent with width 1.
                                .AcFyControl_5 = QSSHPNET.VBStrToHPStr(Me.AcFyControl(4).PadRight(1), 1)
                            Else
                                ' One space for a Nothing entry 4.
                                .AcFyControl_5 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 5 fills slot _6.
                            If Me.AcFyControl(5) IsNot Nothing Then
                                ' Entry 5 follows the one-character rule.
                                .AcFyControl_6 = QSSHPNET.VBStrToHPStr(Me.AcFyControl(5).PadRight(1), 1)
                            Else
                                ' A Nothing entry 5 becomes one blank.
                                .AcFyControl_6 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 6 maps to slot _7.
                            If Me.AcFyControl(6) IsNot Nothing Then
                                ' Entry 6 is padded to one character.
                                .AcFyControl_7 = QSSHPNET.VBStrToHPStr(Me.AcFyControl(6).PadRight(1), 1)
                            Else
                                ' One space for a Nothing entry 6.
                                .AcFyControl_7 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 7 goes to slot _8.
                            If Me.AcFyControl(7) IsNot Nothing Then
                                ' Entry 7 is sent with width 1.
                                .AcFyControl_8 = QSSHPNET.VBStrToHPStr(Me.AcFyControl(7).PadRight(1), 1)
                            Else
                                ' Slot _8 gets one blank for a Nothing entry 7.
                                .AcFyControl_8 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 8 fills slot _9.
                            If Me.AcFyControl(8) IsNot Nothing Then
                                ' Entry 8 follows the one-character rule.
                                .AcFyControl_9 = QSSHPNET.VBStrToHPStr(Me.AcFyControl(8).PadRight(1), 1)
                            Else
                                ' A Nothing entry 8 gives one space.
                                .AcFyControl_9 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 9 maps to slot _10.
                            If Me.AcFyControl(9) IsNot Nothing Then
                                ' Slot _10 takes index 9.
                                .AcFyControl_10 = QSSHPNET.VBStrToHPStr(Me.AcFyControl(9).PadRight(1), 1)
                            Else
                                ' One blank for a Nothing entry 9.
                                .AcFyControl_10 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 10 goes to slot _11.
                            If Me.AcFyControl(10) IsNot Nothing Then
                                ' Entry 10 is padded on the right.
                                .AcFyControl_11 = QSSHPNET.VBStrToHPStr(Me.AcFyControl(10).PadRight(1), 1)
                            Else
                                ' A Nothing entry 10 becomes one space.
                                .AcFyControl_11 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 11 fills slot _12.
                            If Me.AcFyControl(11) IsNot Nothing Then
                                ' Entry 11 is sent with width 1.
                                .AcFyControl_12 = QSSHPNET.VBStrToHPStr(Me.AcFyControl(11).PadRight(1), 1)
                            Else
                                ' One blank for a Nothing entry 11.
                                .AcFyControl_12 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 12 maps to slot _13.
                            If Me.AcFyControl(12) IsNot Nothing Then
                                ' Entry 12 follows the one-character rule.
                                .AcFyControl_13 = QSSHPNET.VBStrToHPStr(Me.AcFyControl(12).PadRight(1), 1)
                            Else
                                ' Slot _13 gets one space for a Nothing entry 12.
                                .AcFyControl_13 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 13 goes to slot _14.
                            If Me.AcFyControl(13) IsNot Nothing Then
                                ' Entry 13 is padded to one character.
                                .AcFyControl_14 = QSSHPNET.VBStrToHPStr(Me.AcFyControl(13).PadRight(1), 1)
                            Else
                                ' A Nothing entry 13 gives one blank.
                                .AcFyControl_14 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 14 fills slot _15.
                            If Me.AcFyControl(14) IsNot Nothing Then
                                ' Entry 14 is sent with width 1.
                                .AcFyControl_15 = QSSHPNET.VBStrToHPStr(Me.AcFyControl(14).PadRight(1), 1)
                            Else
                                ' One space for a Nothing entry 14.
                                .AcFyControl_15 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' The last AcFyControl test in this layout, at index 15.
                            If Me.AcFyControl(15) IsNot Nothing Then
                                ' Entry 15 fills slot _16.
                                .AcFyControl_16 = QSSHPNET.VBStrToHPStr(Me.AcFyControl(15).PadRight(1), 1)
                            Else
                                ' Slot _16 gets one blank for a Nothing entry 15.
                                .AcFyControl_16 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' 4 ac_field_start is unsigned_number natural
                            .AcFieldStart_1 = QSSHPNET.VarToCOMP(Me.AcFieldStart(0), 4, 0)
                            ' AcFieldStart goes through VarToCOMP at width 4 with 0 decimals
                            ' for all 16 entries, the same as AcFieldLink.
                            .AcFieldStart_2 = QSSHPNET.VarToCOMP(Me.AcFieldStart(1), 4, 0)
                            ' Index 2 of AcFieldStart goes to slot _3 through VarToCOMP. A
                            ' two-element array throws here.
                            .AcFieldStart_3 = QSSHPNET.VarToCOMP(Me.AcFieldStart(2), 4, 0)
                            ' Index 3 fills slot _4.
                            .AcFieldStart_4 = QSSHPNET.VarToCOMP(Me.AcFieldStart(3), 4, 0)
                            ' Index 4 maps to slot _5.
                            .AcFieldStart_5 = QSSHPNET.VarToCOMP(Me.AcFieldStart(4), 4, 0)
                            ' Index 5 goes to slot _6.
                            .AcFieldStart_6 = QSSHPNET.VarToCOMP(Me.AcFieldStart(5), 4, 0)
                            ' Index 6 fills slot _7.
                            .AcFieldStart_7 = QSSHPNET.VarToCOMP(Me.AcFieldStart(6), 4, 0)
                            ' Index 7 maps to slot _8.
                            .AcFieldStart_8 = QSSHPNET.VarToCOMP(Me.AcFieldStart(7), 4, 0)
                            ' Index 8 goes to slot _9. An eight-element AcFieldStart stops here.
                            .AcFieldStart_9 = QSSHPNET.VarToCOMP(Me.AcFieldStart(8), 4, 0)
                            ' Index 9 fills slot _10.
                            .AcFieldStart_10 = QSSHPNET.VarToCOMP(Me.AcFieldStart(9), 4, 0)
                            ' Index 10 maps to slot _11.
                            .AcFieldStart_11 = QSSHPNET.VarToCOMP(Me.AcFieldStart(10), 4, 0)
                            ' Index 11 goes to slot _12.
                            .AcFieldStart_12 = QSSHPNET.VarToCOMP(Me.AcFieldStart(11), 4, 0)
                            ' Index 12 fills slot _13.
                            .AcFieldStart_13 = QSSHPNET.VarToCOMP(Me.AcFieldStart(12), 4, 0)
                            ' Index 13 maps to slot _14.
                            .AcFieldStart_14 = QSSHPNET.VarToCOMP(Me.AcFieldStart(13), 4, 0)
                            ' Index 14 goes to slot _15.
                            .AcFieldStart_15 = QSSHPNET.VarToCOMP(Me.AcFieldStart(14), 4, 0)
                            ' Index 15 is the last AcFieldStart entry read in this layout.
                            .AcFieldStart_16 = QSSHPNET.VarToCOMP(Me.AcFieldStart(15), 4, 0)
                            ' 4 ac_field_len is unsigned_number natural
                            .AcFieldLen_1 = QSSHPNET.VarToCOMP(Me.AcFieldLen(0), 4, 0)
                            ' AcFieldLen uses the same VarToCOMP call, and entry k again goes
                            ' to slot k+1.
                            .AcFieldLen_2 = QSSHPNET.VarToCOMP(Me.AcFieldLen(1), 4, 0)
                            ' Index 2 of AcFieldLen goes to slot _3, the same suffix as
                            ' AcFieldStart index 2.
                            .AcFieldLen_3 = QSSHPNET.VarToCOMP(Me.AcFieldLen(2), 4, 0)
                            ' Index 3 fills slot _4.
                            .AcFieldLen_4 = QSSHPNET.VarToCOMP(Me.AcFieldLen(3), 4, 0)
                            ' Index 4 maps to slot _5.
                            .AcFieldLen_5 = QSSHPNET.VarToCOMP(Me.AcFieldLen(4), 4, 0)
                            ' Index 5 goes to slot _6.
                            .AcFieldLen_6 = QSSHPNET.VarToCOMP(Me.AcFieldLen(5), 4, 0)
                            ' Index 6 fills slot _7.
                            .AcFieldLen_7 = QSSHPNET.VarToCOMP(Me.AcFieldLen(6), 4, 0)
                            ' Index 7 maps to slot _8.
                            .AcFieldLen_8 = QSSHPNET.VarToCOMP(Me.AcFieldLen(7), 4, 0)
                            ' Index 8 goes to slot _9.
                            .AcFieldLen_9 = QSSHPNET.VarToCOMP(Me.AcFieldLen(8), 4, 0)
                            ' Index 9 fills slot _10.
                            .AcFieldLen_10 = QSSHPNET.VarToCOMP(Me.AcFieldLen(9), 4, 0)
                            ' Index 10 maps to slot _11.
                            .AcFieldLen_11 = QSSHPNET.VarToCOMP(Me.AcFieldLen(10), 4, 0)
                            ' Index 11 goes to slot _12.
                            .AcFieldLen_12 = QSSHPNET.VarToCOMP(Me.AcFieldLen(11), 4, 0)
                            ' Index 12 fills slot _13.
                            .AcFieldLen_13 = QSSHPNET.VarToCOMP(Me.AcFieldLen(12), 4, 0)
                            ' Index 13 maps to slot _14.
                            .AcFieldLen_14 = QSSHPNET.VarToCOMP(Me.AcFieldLen(13), 4, 0)
                            ' Index 14 goes to slot _15.
                            .AcFieldLen_15 = QSSHPNET.VarToCOMP(Me.AcFieldLen(14), 4, 0)
                            ' Index 15 is the last AcFieldLen entry read. A fifteen-element array
                            ' throws here.
                            .AcFieldLen_16 = QSSHPNET.VarToCOMP(Me.AcFieldLen(15), 4, 0)
                            ' 1 ac_field_balsheet is string array_x natural right
                            If Me.AcFieldBalsheet(0) IsNot Nothing Then
                                ' AcFieldBalsheet entry 0 fills slot _1 padded to one character.
                                .AcFieldBalsheet_1 = QSSHPNET.VBStrToHPStr(Me.AcFieldBalsheet(0).PadRight(1), 1)
                            Else
                                ' A Nothing entry 0 becomes one space.
                                .AcFieldBalsheet_1 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 1 goes to slot _2. A one-element AcFieldBalsheet throws here.
                            If Me.AcFieldBalsheet(1) IsNot Nothing Then
                                ' Entry 1 is sent with width 1.
                                .AcFieldBalsheet_2 = QSSHPNET.VBStrToHPStr(Me.AcFieldBalsheet(1).PadRight(1), 1)
                            Else
                                ' One blank for a Nothing entry 1.
                                .AcFieldBalsheet_2 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 2 fills slot _3.
                            If Me.AcFieldBalsheet(2) IsNot Nothing Then
                                ' Entry 2 follows the one-character rule.
                                .AcFieldBalsheet_3 = QSSHPNET.VBStrToHPStr(Me.AcFieldBalsheet(2).PadRight(1), 1)
                            Else
                                ' A Nothing entry 2 gives one space.
                                .AcFieldBalsheet_3 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 3 maps to slot _4.
                            If Me.AcFieldBalsheet(3) IsNot Nothing Then
                                ' Entry 3 is padded on the right.
                                .AcFieldBalsheet_4 = QSSHPNET.VBStrToHPStr(Me.AcFieldBalsheet(3).PadRight(1), 1)
                            Else
                                ' Slot _4 gets one blank for a Nothing entry 3.
                                .AcFieldBalsheet_4 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 4 goes to slot _5.
                            If Me.AcFieldBalsheet(4) IsNot Nothing Then
                                ' Entry 4 is sent with width 1.
                                .AcFieldBalsheet_5 = QSSHPNET.VBStrToHPStr(Me.AcFieldBalsheet(4).PadRight(1), 1)
                            Else
                                ' One space for a Nothing entry 4.
                                .AcFieldBalsheet_5 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 5 fills slot _6.
                            If Me.AcFieldBalsheet(5) IsNot Nothing Then
                                ' Entry 5 follows the one-character rule.
                                .AcFieldBalsheet_6 = QSSHPNET.VBStrToHPStr(Me.AcFieldBalsheet(5).PadRight(1), 1)
                            Else
                                ' A Nothing entry 5 becomes one blank.
                                .AcFieldBalsheet_6 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 6 maps to slot _7.
                            If Me.AcFieldBalsheet(6) IsNot Nothing Then
                                ' Entry 6 is padded to one character.
                                .AcFieldBalsheet_7 = QSSHPNET.VBStrToHPStr(Me.AcFieldBalsheet(6).PadRight(1), 1)
                            Else
                                ' One space for a Nothing entry 6.
                                .AcFieldBalsheet_7 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 7 goes to slot _8.
                            If Me.AcFieldBalsheet(7) IsNot Nothing Then
                                ' Entry 7 is sent with width 1.
                                .AcFieldBalsheet_8 = QSSHPNET.VBStrToHPStr(Me.AcFieldBalsheet(7).PadRight(1), 1)
                            Else
                                ' Slot _8 gets one blank for a Nothing entry 7.
                                .AcFieldBalsheet_8 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 8 fills slot _9.
                            If Me.AcFieldBalsheet(8) IsNot Nothing Then
                                ' Entry 8 follows the one-character rule.
                                .AcFieldBalsheet_9 = QSSHPNET.VBStrToHPStr(Me.AcFieldBalsheet(8).PadRight(1), 1)
                            Else
                                ' A Nothing entry 8 gives one space.
                                .AcFieldBalsheet_9 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 9 maps to slot _10.
                            If Me.AcFieldBalsheet(9) IsNot Nothing Then
                                ' Slot _10 takes index 9.
                                .AcFieldBalsheet_10 = QSSHPNET.VBStrToHPStr(Me.AcFieldBalsheet(9).PadRight(1), 1)
                            Else
                                ' One blank for a Nothing entry 9.
                                .AcFieldBalsheet_10 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 10 goes to slot _11.
                            If Me.AcFieldBalsheet(10) IsNot Nothing Then
                                ' Entry 10 is padded on the right.
                                .AcFieldBalsheet_11 = QSSHPNET.VBStrToHPStr(Me.AcFieldBalsheet(10).PadRight(1), 1)
                            Else
                                ' A Nothing entry 10 becomes one space.
                                .AcFieldBalsheet_11 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 11 fills slot _12.
                            If Me.AcFieldBalsheet(11) IsNot Nothing Then
                                ' Entry 11 is sent with width 1.
                                .AcFieldBalsheet_12 = QSSHPNET.VBStrToHPStr(Me.AcFieldBalsheet(11).PadRight(1), 1)
                            Else
                                ' One blank for a Nothing entry 11.
                                .AcFieldBalsheet_12 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 12 maps to slot _13.
                            If Me.AcFieldBalsheet(12) IsNot Nothing Then
                                ' Entry 12 follows the one-character rule.
                                .AcFieldBalsheet_13 = QSSHPNET.VBStrToHPStr(Me.AcFieldBalsheet(12).PadRight(1), 1)
                            Else
                                ' Slot _13 gets one space for a Nothing entry 12.
                                .AcFieldBalsheet_13 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 13 goes to slot _14.
                            If Me.AcFieldBalsheet(13) IsNot Nothing Then
                                ' Entry 13 is padded to one character.
                                .AcFieldBalsheet_14 = QSSHPNET.VBStrToHPStr(Me.AcFieldBalsheet(13).PadRight(1), 1)
                            Else
                                ' A Nothing entry 13 gives one blank.
                                .AcFieldBalsheet_14 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Index 14 fills slot _15.
                            If Me.AcFieldBalsheet(14) IsNot Nothing Then
                                ' Entry 14 is sent with width 1.
                                .AcFieldBalsheet_15 = QSSHPNET.VBStrToHPStr(Me.AcFieldBalsheet(14).PadRight(1), 1)
                            Else
                                ' One space for a Nothing entry 14.
                                .AcFieldBalsheet_15 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' The last array test in this layout. After it only the audit date,
                            ' time and id remain before sHPInt.AsString builds the result.
                            If Me.AcFieldBalsheet(15) IsNot Nothing Then
                                ' Entry 15 fills slot _16.
                                .AcFieldBalsheet_16 = QSSHPNET.VBStrToHPStr(Me.AcFieldBalsheet(15).PadRight(1), 1)
                            Else
                                ' Slot _16 gets one blank for a Nothing entry 15.
                                .AcFieldBalsheet_16 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' 4 audit_date is date 
                            .AuditDate = QSSHPNET.VBDateToCOMP(Me.AuditDate)
                            ' 8 audit_time is unsigned_number natural
                            .AuditTime = QSSHPNET.VarToCOMP(Me.AuditTime, 8, 0)
                            ' 4 audit_id is string natural right
                            If Me.AuditId IsNot Nothing Then
                                ' AuditId is four characters here against eight in the QDBI
                                ' branch. PadRight(4) leaves "CLERK01" at 7 characters, and it
                                ' reaches VBStrToHPStr at that length. The audit date and time
                                ' above go through VBDateToCOMP and VarToCOMP, with the time
                                ' at width 8, in place of the QDBI converters.
                                .AuditId = QSSHPNET.VBStrToHPStr(Me.AuditId.PadRight(4), 4)
                            Else
                                ' A Nothing AuditId becomes four spaces here, half the width
                                ' it gets in the QDBI branch.
                                .AuditId = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If

                        End With

                        '
                        ' copy the AsString value to the AsString variable
                        AsString = sHPInt.AsString 'load the string variable with a string value
                    Catch e As Exception

                        ' This text is word for word the same as in the QDBI handler, so
                        ' neither the dialog nor the exception message says which layout was
                        ' being built when the conversion failed.
                        MsgBox("Error in public AsString.  Class>GLDSYS and structure>DISTRICT.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                        ' As in the QDBI handler, the original exception survives only as
                        ' message and stack-trace text inside the new ApplicationException;
                        ' its type is not kept.
                        Throw New ApplicationException("Error in public AsString.  Class>GLDSYS and structure>DISTRICT.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)

                    End Try

            End Select

        End Function
        '
    End Structure

End Class
