Partial Public Class GLDSYS
    Partial Public Structure D_BUD_WARN
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Builds one fixed-width record from the structure's current members, in the layout named
        ''' by DataFormatString. Both branches read BegObNo, EndObNo, WarnLvl1, WarnLvl2 and
        ''' WarnLvl3 at indices 0 through 23, so each of those arrays must be allocated and hold at
        ''' least 24 elements. A shorter or unallocated array raises an exception that the Catch
        ''' reports and turns into an ApplicationException. The function either returns the whole
        ''' record or throws; it never returns a partly built one.
        ''' </summary>
        Public Overloads Function AsString(ByVal DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.AsString
            ' AsString is the function's implicit return variable. Every path in both Select
            ' branches ends in an explicit Return or a Throw, so a caller never receives this
            ' empty string. A new branch that fell through without returning would hand back
            ' exactly this empty text.
            AsString = ""

            ' The format name is trimmed and upper-cased before matching, so " qdbi " or "Qdbi"
            ' selects the QDBI layout. Any other text, blank included, falls to Case Else and gets
            ' the native layout rather than an error, so a misspelt format name silently produces
            ' the other record.
            Select Case Trim(UCase(DataFormatString))
                ' The match is exact after trimming and upper-casing, so only the four letters
                ' QDBI select this branch. "QDBI " matches, but "QDBI-2" or "Q DBI" go to Case
                ' Else. The VB Trim function strips spaces, not tabs, so a value ending in a tab
                ' also misses.
                Case "QDBI"
                    ' One Try covers every field, so a single failing conversion abandons the
                    ' whole record and no later field is attempted.
                    Try
                        ' Every member set inside this With block belongs to sQDBIInt, and none of
                        ' them is read back here. The QDBI text comes only from the
                        ' sQDBIInt.AsString call after End With, so it reflects every value
                        ' assigned in this pass.
                        With sQDBIInt
                            ' The test is only Is Nothing. A zero-length DiNo is not Nothing, so
                            ' it takes this path, and PadRight(3) turns it into three spaces, the
                            ' same input the Else path passes.
                            If (DiNo Is Nothing = False) Then
                                ' The division is 3 characters wide in this layout but 2 in the
                                ' native one, and it goes through InflateString here instead of
                                ' VBStrToHPStr. Keep each width matched to its own layout when
                                ' changing either branch. A one-character value such as "5"
                                ' becomes "5  " after PadRight(3), before InflateString sees it.
                                .DiNo = TELTANORNetBase.QSSHPNET.InflateString(DiNo.PadRight(3), 3, "0", False).ToCharArray
                            Else
                                ' A missing division is still written, as three spaces, so the
                                ' field is present in every record.
                                .DiNo = TELTANORNetBase.QSSHPNET.InflateString(Space(3), 3, "0", False).ToCharArray
                            End If
                            ' EffThruDate gets no Nothing check in either layout. It is converted
                            ' with the same call and the same width, 8, in both branches.
                            .EffThruDate = TELTANORNetBase.QSSHPNET.VBDateToHPStr(EffThruDate, 8).ToCharArray
                            ' SeqNo uses the same Nothing-only test as DiNo. An empty SeqNo
                            ' therefore takes this path, and PadRight(2) turns it into two spaces,
                            ' the same text the Else path builds.
                            If (SeqNo Is Nothing = False) Then
                                ' SeqNo is 2 characters wide in both layouts; "7" becomes "7 "
                                ' before conversion. A longer value is not cut by PadRight.
                                .SeqNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(SeqNo.PadRight(2), 2).ToCharArray
                            Else
                                ' Space(2) is exactly the width argument, so on this path the
                                ' converter receives a two-character string.
                                .SeqNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                            End If
                            ' Each element is tested for Nothing because calling PadRight on
                            ' Nothing would throw a NullReferenceException; an unset element is
                            ' written as eight spaces instead. Array index i fills field number i
                            ' + 1, so BegObNo(0) goes to BegObNo_1 and BegObNo(23) to BegObNo_24.
                            If (BegObNo(0) Is Nothing = False) Then
                                ' A code of "4100" becomes "4100    " (8 characters) before
                                ' conversion. PadRight only lengthens, so a code longer than 8
                                ' characters reaches VBStrToHPStr at its full length.
                                .BegObNo_1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(BegObNo(0).PadRight(8), 8).ToCharArray
                            Else
                                ' Space(8) is the same text that an empty-string element produces
                                ' after PadRight(8). A Nothing element and a "" element therefore
                                ' yield identical fields.
                                .BegObNo_1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            End If
                            ' Each element has its own If block, so a Nothing at BegObNo(1)
                            ' affects only BegObNo_2, and its neighbours are still converted from
                            ' their own values. For example, BegObNo(1) = "52" reaches the
                            ' converter as "52" followed by six spaces.
                            If (BegObNo(1) Is Nothing = False) Then
                                ' ToCharArray copies the converter's returned string into a new
                                ' Char array. The length stored in BegObNo_2 is therefore whatever
                                ' length VBStrToHPStr returns for the width-8 call.
                                .BegObNo_2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(BegObNo(1).PadRight(8), 8).ToCharArray
                            Else
                                ' The blank is rebuilt on every call. A field that held a code on
                                ' an earlier call is overwritten with spaces when its element is
                                ' now Nothing; it does not keep the old code.
                                .BegObNo_2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            End If
                            ' Indices are written as literals rather than produced by a loop, so
                            ' array position and field name are tied only by the text of each
                            ' line. BegObNo(2) must feed BegObNo_3, and a mismatched pair would
                            ' still compile and run without any error.
                            If (BegObNo(2) Is Nothing = False) Then
                                .BegObNo_3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(BegObNo(2).PadRight(8), 8).ToCharArray
                            Else
                                .BegObNo_3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            End If
                            ' Reading BegObNo(3) throws IndexOutOfRangeException when the array
                            ' holds only three elements, and a Nothing array fails even earlier,
                            ' at BegObNo(0), with a NullReferenceException. Either way the Catch
                            ' runs and the whole QDBI record is abandoned, even though the fields
                            ' before the failing read were already set.
                            If (BegObNo(3) Is Nothing = False) Then
                                .BegObNo_4 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(BegObNo(3).PadRight(8), 8).ToCharArray
                            Else
                                .BegObNo_4 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            End If
                            ' Leading spaces are not trimmed. " 41" keeps its leading space and is
                            ' padded to " 41" plus five spaces, so the stored code sits one
                            ' character further right than "41" would.
                            If (BegObNo(4) Is Nothing = False) Then
                                .BegObNo_5 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(BegObNo(4).PadRight(8), 8).ToCharArray
                            Else
                                .BegObNo_5 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            End If
                            ' Only PadRight touches the text before VBStrToHPStr. This method does
                            ' not change the case of a code, so "ab12" arrives at the converter
                            ' still in lower case.
                            If (BegObNo(5) Is Nothing = False) Then
                                .BegObNo_6 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(BegObNo(5).PadRight(8), 8).ToCharArray
                            Else
                                .BegObNo_6 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            End If
                            ' A code made only of spaces is not Nothing, so it takes this path.
                            ' PadRight(8) on "   " adds five more spaces, and the converter gets
                            ' the same eight spaces the Else path passes.
                            If (BegObNo(6) Is Nothing = False) Then
                                .BegObNo_7 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(BegObNo(6).PadRight(8), 8).ToCharArray
                            Else
                                .BegObNo_7 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            End If
                            If (BegObNo(7) Is Nothing = False) Then
                                .BegObNo_8 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(BegObNo(7).PadRight(8), 8).ToCharArray
                            Else
                                .BegObNo_8 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            End If
                            ' Trailing spaces already in a code count toward the width. "12  " has
                            ' length 4 and gains four more spaces, which gives the same eight
                            ' characters as padding "12".
                            If (BegObNo(8) Is Nothing = False) Then
                                .BegObNo_9 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(BegObNo(8).PadRight(8), 8).ToCharArray
                            Else
                                .BegObNo_9 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            End If
                            ' BegObNo(9) fills BegObNo_10, the first field with a two-digit
                            ' suffix. The offset of one between index and suffix holds all the way
                            ' up to index 23 and field 24.
                            If (BegObNo(9) Is Nothing = False) Then
                                .BegObNo_10 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(BegObNo(9).PadRight(8), 8).ToCharArray
                            Else
                                .BegObNo_10 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            End If
                            ' Each slot costs one begin-code field and one end-code field of width
                            ' 8. The 24 slots therefore account for 48 code fields, each eight
                            ' characters before conversion.
                            If (BegObNo(10) Is Nothing = False) Then
                                .BegObNo_11 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(BegObNo(10).PadRight(8), 8).ToCharArray
                            Else
                                .BegObNo_11 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            End If
                            If (BegObNo(11) Is Nothing = False) Then
                                .BegObNo_12 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(BegObNo(11).PadRight(8), 8).ToCharArray
                            Else
                                .BegObNo_12 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            End If
                            ' No character filtering happens in this method. Any character in a
                            ' code reaches VBStrToHPStr unchanged apart from the added trailing
                            ' spaces.
                            If (BegObNo(12) Is Nothing = False) Then
                                .BegObNo_13 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(BegObNo(12).PadRight(8), 8).ToCharArray
                            Else
                                .BegObNo_13 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            End If
                            If (BegObNo(13) Is Nothing = False) Then
                                .BegObNo_14 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(BegObNo(13).PadRight(8), 8).ToCharArray
                            Else
                                .BegObNo_14 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            End If
                            If (BegObNo(14) Is Nothing = False) Then
                                .BegObNo_15 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(BegObNo(14).PadRight(8), 8).ToCharArray
                            Else
                                .BegObNo_15 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            End If
                            If (BegObNo(15) Is Nothing = False) Then
                                .BegObNo_16 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(BegObNo(15).PadRight(8), 8).ToCharArray
                            Else
                                .BegObNo_16 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            End If
                            If (BegObNo(16) Is Nothing = False) Then
                                .BegObNo_17 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(BegObNo(16).PadRight(8), 8).ToCharArray
                            Else
                                .BegObNo_17 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            End If
                            If (BegObNo(17) Is Nothing = False) Then
                                .BegObNo_18 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(BegObNo(17).PadRight(8), 8).ToCharArray
                            Else
                                .BegObNo_18 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            End If
                            ' BegObNo(18) feeds BegObNo_19. The field suffix is always the literal
                            ' index plus one, which is the quickest check when reading any of
                            ' these lines.
                            If (BegObNo(18) Is Nothing = False) Then
                                .BegObNo_19 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(BegObNo(18).PadRight(8), 8).ToCharArray
                            Else
                                .BegObNo_19 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            End If
                            If (BegObNo(19) Is Nothing = False) Then
                                .BegObNo_20 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(BegObNo(19).PadRight(8), 8).ToCharArray
                            Else
                                .BegObNo_20 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            End If
                            ' Each line names its index and field explicitly. Inserting a slot in
                            ' the middle would shift the index-to-suffix pairing on every later
                            ' line, in both branches.
                            If (BegObNo(20) Is Nothing = False) Then
                                .BegObNo_21 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(BegObNo(20).PadRight(8), 8).ToCharArray
                            Else
                                .BegObNo_21 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            End If
                            If (BegObNo(21) Is Nothing = False) Then
                                .BegObNo_22 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(BegObNo(21).PadRight(8), 8).ToCharArray
                            Else
                                .BegObNo_22 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            End If
                            If (BegObNo(22) Is Nothing = False) Then
                                .BegObNo_23 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(BegObNo(22).PadRight(8), 8).ToCharArray
                            Else
                                .BegObNo_23 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            End If
                            ' Index 23 is the highest position read from any of the five arrays,
                            ' so elements beyond it never reach the record.
                            If (BegObNo(23) Is Nothing = False) Then
                                ' BegObNo_24 is the last begin-code field, and EndObNo(0) is the
                                ' next element read. The begin and end arrays are consumed one
                                ' after the other, not interleaved slot by slot.
                                .BegObNo_24 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(BegObNo(23).PadRight(8), 8).ToCharArray
                            Else
                                .BegObNo_24 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            End If
                            ' The end codes follow the same rules as BegObNo: an 8-character
                            ' width, Nothing written as spaces, and EndObNo(i) filling EndObNo_(i
                            ' + 1). BegObNo(i) and EndObNo(i) land in the same field number, so
                            ' the two arrays must stay aligned by index.
                            If (EndObNo(0) Is Nothing = False) Then
                                ' EndObNo(0) pairs with BegObNo(0). For a range "5000" to "5999",
                                ' BegObNo_1 receives "5000    " and EndObNo_1 receives "5999    ".
                                ' Nothing here checks that the end code is not below the begin
                                ' code, or that both codes of a pair are set.
                                .EndObNo_1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(EndObNo(0).PadRight(8), 8).ToCharArray
                            Else
                                ' An unset end code becomes eight spaces while its begin code may
                                ' still hold a value, so a slot can be half blank in the record.
                                .EndObNo_1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            End If
                            ' EndObNo(1) and BegObNo(1) form slot 2. The same converter and width
                            ' serve begin and end codes, so a begin code and an end code with
                            ' equal text are encoded identically.
                            If (EndObNo(1) Is Nothing = False) Then
                                .EndObNo_2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(EndObNo(1).PadRight(8), 8).ToCharArray
                            Else
                                .EndObNo_2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            End If
                            If (EndObNo(2) Is Nothing = False) Then
                                .EndObNo_3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(EndObNo(2).PadRight(8), 8).ToCharArray
                            Else
                                .EndObNo_3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            End If
                            ' An end code of "59999" has five characters and is padded to eight
                            ' with three spaces. The same rule gives "5" seven spaces.
                            If (EndObNo(3) Is Nothing = False) Then
                                .EndObNo_4 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(EndObNo(3).PadRight(8), 8).ToCharArray
                            Else
                                .EndObNo_4 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            End If
                            If (EndObNo(4) Is Nothing = False) Then
                                .EndObNo_5 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(EndObNo(4).PadRight(8), 8).ToCharArray
                            Else
                                .EndObNo_5 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            End If
                            If (EndObNo(5) Is Nothing = False) Then
                                .EndObNo_6 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(EndObNo(5).PadRight(8), 8).ToCharArray
                            Else
                                .EndObNo_6 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            End If
                            ' On an array of six elements, reading EndObNo(6) throws here. By then
                            ' all 24 begin fields and six end fields have been assigned to
                            ' sQDBIInt, but the Catch still abandons the record.
                            If (EndObNo(6) Is Nothing = False) Then
                                .EndObNo_7 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(EndObNo(6).PadRight(8), 8).ToCharArray
                            Else
                                .EndObNo_7 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            End If
                            If (EndObNo(7) Is Nothing = False) Then
                                .EndObNo_8 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(EndObNo(7).PadRight(8), 8).ToCharArray
                            Else
                                .EndObNo_8 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            End If
                            If (EndObNo(8) Is Nothing = False) Then
                                .EndObNo_9 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(EndObNo(8).PadRight(8), 8).ToCharArray
                            Else
                                .EndObNo_9 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            End If
                            ' Nothing here compares EndObNo(9) with BegObNo(9), so a pair entered
                            ' in reverse order is stored as given.
                            If (EndObNo(9) Is Nothing = False) Then
                                .EndObNo_10 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(EndObNo(9).PadRight(8), 8).ToCharArray
                            Else
                                .EndObNo_10 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            End If
                            If (EndObNo(10) Is Nothing = False) Then
                                .EndObNo_11 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(EndObNo(10).PadRight(8), 8).ToCharArray
                            Else
                                .EndObNo_11 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            End If
                            If (EndObNo(11) Is Nothing = False) Then
                                .EndObNo_12 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(EndObNo(11).PadRight(8), 8).ToCharArray
                            Else
                                .EndObNo_12 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            End If
                            ' Codes stay strings throughout. "00100" keeps its leading zeros,
                            ' because no numeric conversion is applied before VBStrToHPStr.
                            If (EndObNo(12) Is Nothing = False) Then
                                .EndObNo_13 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(EndObNo(12).PadRight(8), 8).ToCharArray
                            Else
                                .EndObNo_13 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            End If
                            If (EndObNo(13) Is Nothing = False) Then
                                .EndObNo_14 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(EndObNo(13).PadRight(8), 8).ToCharArray
                            Else
                                .EndObNo_14 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            End If
                            If (EndObNo(14) Is Nothing = False) Then
                                .EndObNo_15 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(EndObNo(14).PadRight(8), 8).ToCharArray
                            Else
                                .EndObNo_15 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            End If
                            ' The end block follows the begin block's order, so EndObNo_16 is the
                            ' 40th code field assigned: 24 begin fields, then 16 end fields.
                            If (EndObNo(15) Is Nothing = False) Then
                                .EndObNo_16 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(EndObNo(15).PadRight(8), 8).ToCharArray
                            Else
                                .EndObNo_16 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            End If
                            If (EndObNo(16) Is Nothing = False) Then
                                .EndObNo_17 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(EndObNo(16).PadRight(8), 8).ToCharArray
                            Else
                                .EndObNo_17 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            End If
                            If (EndObNo(17) Is Nothing = False) Then
                                .EndObNo_18 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(EndObNo(17).PadRight(8), 8).ToCharArray
                            Else
                                .EndObNo_18 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            End If
                            If (EndObNo(18) Is Nothing = False) Then
                                .EndObNo_19 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(EndObNo(18).PadRight(8), 8).ToCharArray
                            Else
                                .EndObNo_19 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            End If
                            If (EndObNo(19) Is Nothing = False) Then
                                .EndObNo_20 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(EndObNo(19).PadRight(8), 8).ToCharArray
                            Else
                                .EndObNo_20 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            End If
                            If (EndObNo(20) Is Nothing = False) Then
                                .EndObNo_21 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(EndObNo(20).PadRight(8), 8).ToCharArray
                            Else
                                .EndObNo_21 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            End If
                            ' Slots that are not in use may hold Nothing, and each is written as
                            ' eight spaces. An array of 24 with only two codes set still yields 24
                            ' end fields.
                            If (EndObNo(21) Is Nothing = False) Then
                                .EndObNo_22 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(EndObNo(21).PadRight(8), 8).ToCharArray
                            Else
                                .EndObNo_22 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            End If
                            If (EndObNo(22) Is Nothing = False) Then
                                .EndObNo_23 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(EndObNo(22).PadRight(8), 8).ToCharArray
                            Else
                                .EndObNo_23 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            End If
                            ' EndObNo(23) is the last text code read. The warning levels that
                            ' follow are numeric values, not padded text.
                            If (EndObNo(23) Is Nothing = False) Then
                                .EndObNo_24 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(EndObNo(23).PadRight(8), 8).ToCharArray
                            Else
                                .EndObNo_24 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            End If
                            ' Unlike the code fields, the warning levels get no Nothing check
                            ' before conversion, so an unset element is passed straight to
                            ' VarToQDBISignedNum. The 1, 2 arguments are repeated unchanged in the
                            ' native branch. Change them in both places, or the two layouts will
                            ' encode the same value differently.
                            .WarnLvl1_1 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(WarnLvl1(0), 1, 2).ToCharArray
                            ' WarnLvl1(1) is passed exactly as it stands. Any rounding, sign
                            ' handling or range limit comes from VarToQDBISignedNum and its 1, 2
                            ' arguments, not from this method.
                            .WarnLvl1_2 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(WarnLvl1(1), 1, 2).ToCharArray
                            .WarnLvl1_3 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(WarnLvl1(2), 1, 2).ToCharArray
                            .WarnLvl1_4 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(WarnLvl1(3), 1, 2).ToCharArray
                            .WarnLvl1_5 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(WarnLvl1(4), 1, 2).ToCharArray
                            .WarnLvl1_6 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(WarnLvl1(5), 1, 2).ToCharArray
                            .WarnLvl1_7 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(WarnLvl1(6), 1, 2).ToCharArray
                            .WarnLvl1_8 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(WarnLvl1(7), 1, 2).ToCharArray
                            ' All 24 lines of this level use the same 1, 2 literals. Changing one
                            ' line alone would give that single slot a different encoding from its
                            ' neighbours.
                            .WarnLvl1_9 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(WarnLvl1(8), 1, 2).ToCharArray
                            .WarnLvl1_10 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(WarnLvl1(9), 1, 2).ToCharArray
                            .WarnLvl1_11 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(WarnLvl1(10), 1, 2).ToCharArray
                            .WarnLvl1_12 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(WarnLvl1(11), 1, 2).ToCharArray
                            .WarnLvl1_13 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(WarnLvl1(12), 1, 2).ToCharArray
                            .WarnLvl1_14 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(WarnLvl1(13), 1, 2).ToCharArray
                            .WarnLvl1_15 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(WarnLvl1(14), 1, 2).ToCharArray
                            ' WarnLvl1(15) is read directly by index. An array of 15 elements
                            ' fails here, after every code field and 15 level-1 values have been
                            ' set.
                            .WarnLvl1_16 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(WarnLvl1(15), 1, 2).ToCharArray
                            .WarnLvl1_17 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(WarnLvl1(16), 1, 2).ToCharArray
                            .WarnLvl1_18 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(WarnLvl1(17), 1, 2).ToCharArray
                            .WarnLvl1_19 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(WarnLvl1(18), 1, 2).ToCharArray
                            .WarnLvl1_20 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(WarnLvl1(19), 1, 2).ToCharArray
                            .WarnLvl1_21 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(WarnLvl1(20), 1, 2).ToCharArray
                            .WarnLvl1_22 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(WarnLvl1(21), 1, 2).ToCharArray
                            .WarnLvl1_23 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(WarnLvl1(22), 1, 2).ToCharArray
                            ' WarnLvl1_24 closes level 1, and level 2 starts again from index 0.
                            ' The three levels are written as consecutive blocks of 24, not level
                            ' by level within each slot.
                            .WarnLvl1_24 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(WarnLvl1(23), 1, 2).ToCharArray

                            ' Level 2 uses the same converter and arguments as level 1, and
                            ' element i again maps to field i + 1.
                            .WarnLvl2_1 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(WarnLvl2(0), 1, 2).ToCharArray
                            ' WarnLvl2(1) and WarnLvl1(1) share index 1. Each slot i takes its
                            ' begin code, end code and three warning values from position i of
                            ' their arrays.
                            .WarnLvl2_2 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(WarnLvl2(1), 1, 2).ToCharArray
                            .WarnLvl2_3 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(WarnLvl2(2), 1, 2).ToCharArray
                            .WarnLvl2_4 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(WarnLvl2(3), 1, 2).ToCharArray
                            .WarnLvl2_5 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(WarnLvl2(4), 1, 2).ToCharArray
                            .WarnLvl2_6 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(WarnLvl2(5), 1, 2).ToCharArray
                            .WarnLvl2_7 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(WarnLvl2(6), 1, 2).ToCharArray
                            .WarnLvl2_8 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(WarnLvl2(7), 1, 2).ToCharArray
                            ' Each warning value is converted on its own. No relation or ordering
                            ' between a slot's level 1, level 2 and level 3 values is checked
                            ' here.
                            .WarnLvl2_9 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(WarnLvl2(8), 1, 2).ToCharArray
                            .WarnLvl2_10 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(WarnLvl2(9), 1, 2).ToCharArray
                            .WarnLvl2_11 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(WarnLvl2(10), 1, 2).ToCharArray
                            .WarnLvl2_12 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(WarnLvl2(11), 1, 2).ToCharArray
                            .WarnLvl2_13 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(WarnLvl2(12), 1, 2).ToCharArray
                            .WarnLvl2_14 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(WarnLvl2(13), 1, 2).ToCharArray
                            .WarnLvl2_15 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(WarnLvl2(14), 1, 2).ToCharArray
                            .WarnLvl2_16 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(WarnLvl2(15), 1, 2).ToCharArray
                            .WarnLvl2_17 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(WarnLvl2(16), 1, 2).ToCharArray
                            .WarnLvl2_18 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(WarnLvl2(17), 1, 2).ToCharArray
                            .WarnLvl2_19 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(WarnLvl2(18), 1, 2).ToCharArray
                            .WarnLvl2_20 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(WarnLvl2(19), 1, 2).ToCharArray
                            .WarnLvl2_21 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(WarnLvl2(20), 1, 2).ToCharArray
                            .WarnLvl2_22 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(WarnLvl2(21), 1, 2).ToCharArray
                            .WarnLvl2_23 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(WarnLvl2(22), 1, 2).ToCharArray
                            ' WarnLvl2_24 ends the second block, which brings the total to 48 of
                            ' the 72 warning assignments.
                            .WarnLvl2_24 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(WarnLvl2(23), 1, 2).ToCharArray

                            ' With three levels of 24 entries, each record carries 72 numeric
                            ' warning fields.
                            .WarnLvl3_1 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(WarnLvl3(0), 1, 2).ToCharArray
                            ' If WarnLvl3 itself is Nothing, reading WarnLvl3(0) on the line above
                            ' throws a NullReferenceException after levels 1 and 2 are already
                            ' written. Level 3 otherwise differs from the other levels only in the
                            ' array and field names it uses.
                            .WarnLvl3_2 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(WarnLvl3(1), 1, 2).ToCharArray
                            .WarnLvl3_3 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(WarnLvl3(2), 1, 2).ToCharArray
                            .WarnLvl3_4 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(WarnLvl3(3), 1, 2).ToCharArray
                            .WarnLvl3_5 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(WarnLvl3(4), 1, 2).ToCharArray
                            .WarnLvl3_6 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(WarnLvl3(5), 1, 2).ToCharArray
                            .WarnLvl3_7 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(WarnLvl3(6), 1, 2).ToCharArray
                            .WarnLvl3_8 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(WarnLvl3(7), 1, 2).ToCharArray
                            .WarnLvl3_9 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(WarnLvl3(8), 1, 2).ToCharArray
                            .WarnLvl3_10 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(WarnLvl3(9), 1, 2).ToCharArray
                            .WarnLvl3_11 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(WarnLvl3(10), 1, 2).ToCharArray
                            .WarnLvl3_12 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(WarnLvl3(11), 1, 2).ToCharArray
                            .WarnLvl3_13 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(WarnLvl3(12), 1, 2).ToCharArray
                            .WarnLvl3_14 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(WarnLvl3(13), 1, 2).ToCharArray
                            .WarnLvl3_15 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(WarnLvl3(14), 1, 2).ToCharArray
                            .WarnLvl3_16 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(WarnLvl3(15), 1, 2).ToCharArray
                            ' WarnLvl3(16) maps to WarnLvl3_17, the same index-plus-one rule as
                            ' the two levels above.
                            .WarnLvl3_17 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(WarnLvl3(16), 1, 2).ToCharArray
                            .WarnLvl3_18 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(WarnLvl3(17), 1, 2).ToCharArray
                            .WarnLvl3_19 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(WarnLvl3(18), 1, 2).ToCharArray
                            .WarnLvl3_20 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(WarnLvl3(19), 1, 2).ToCharArray
                            .WarnLvl3_21 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(WarnLvl3(20), 1, 2).ToCharArray
                            .WarnLvl3_22 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(WarnLvl3(21), 1, 2).ToCharArray
                            .WarnLvl3_23 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(WarnLvl3(22), 1, 2).ToCharArray
                            ' This is the last assignment of the QDBI block. If any earlier
                            ' conversion throws, control goes straight to the Catch and the Return
                            ' below is never reached.
                            .WarnLvl3_24 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(WarnLvl3(23), 1, 2).ToCharArray

                        End With
                        ' The record text is assembled by sQDBIInt.AsString from the fields set
                        ' above, so field positions and total length are decided there, and
                        ' reordering the assignments in this block does not change the output.
                        Return sQDBIInt.AsString
                    Catch Excpt As Exception
                        ' MsgBox is modal, so the ApplicationException below is thrown only after
                        ' the user closes the box. The shown text reads "Error in public AsString.
                        ' Class>GLDSYS and structure>D_BUD_WARN.  message>", then the original
                        ' message, "<stacktrace>" and the stack trace.
                        MsgBox("Error in public AsString.  Class>" _
                                & "GLDSYS" _
                                & " and structure>" _
                                & "D_BUD_WARN" _
                               & ".  message>" & Excpt.Message.ToString _
                                & "<stacktrace>" & Excpt.StackTrace.ToString)
                        ' Only the text of the caught exception travels on: it is not attached as
                        ' InnerException, so callers always receive an ApplicationException
                        ' whatever the original type was, and must read the message to learn the
                        ' cause.
                        Throw New ApplicationException("Error in public AsString.  Class>" _
                                & "GLDSYS" _
                                & " and structure>" _
                                & "D_BUD_WARN" _
                                & ".  message>" & Excpt.Message.ToString _
                                & "<stacktrace>" & Excpt.StackTrace.ToString)
                    End Try
                ' The native layout is the default for every format name other than QDBI.
                Case Else
                    ' This Try is separate from the QDBI one, and only one of the two branches
                    ' runs per call. A failure here is reported by this branch's own Catch.
                    Try

                        ' sHPInt is a different target from sQDBIInt. Building the native record
                        ' assigns no sQDBIInt field, so the QDBI fields keep whatever they held
                        ' before this call.
                        With sHPInt
                            ' As in the QDBI branch, only Nothing is tested, so an empty DiNo
                            ' becomes two spaces through PadRight(2). A three-character division
                            ' such as "123" is not shortened by PadRight and reaches VBStrToHPStr
                            ' at length 3.
                            If (DiNo Is Nothing = False) Then
                                ' In this layout the division is 2 characters against 3 in QDBI,
                                ' and VBStrToHPStr is used with no fill argument; "5" becomes "5 "
                                ' before conversion.
                                .DiNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(DiNo.PadRight(2), 2).ToCharArray
                            Else
                                ' A missing division becomes two spaces in this layout.
                                .DiNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                            End If
                            ' The date is converted after DiNo and before SeqNo. If this call
                            ' throws, control jumps to the Catch, and SeqNo and every later field
                            ' of sHPInt are not assigned in this call.
                            .EffThruDate = TELTANORNetBase.QSSHPNET.VBDateToHPStr(EffThruDate, 8).ToCharArray
                            ' SeqNo keeps width 2 in both layouts, unlike DiNo, whose width
                            ' differs between them.
                            If (SeqNo Is Nothing = False) Then
                                ' For example, SeqNo "3" becomes "3 " before VBStrToHPStr, the
                                ' same input the QDBI branch builds.
                                .SeqNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(SeqNo.PadRight(2), 2).ToCharArray
                            Else
                                ' Space(2) makes the Nothing case identical to an empty SeqNo,
                                ' just as in the QDBI branch.
                                .SeqNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                            End If
                            ' The code fields here repeat the QDBI branch exactly: the same
                            ' converter, the same 8-character width, the same space filling for
                            ' Nothing and the same index-to-field mapping.
                            If (BegObNo(0) Is Nothing = False) Then
                                ' BegObNo_1 here receives the same input string as the QDBI branch
                                ' builds, so for a given structure both records start from the
                                ' same padded begin codes.
                                .BegObNo_1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(BegObNo(0).PadRight(8), 8).ToCharArray
                            Else
                                .BegObNo_1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            End If
                            If (BegObNo(1) Is Nothing = False) Then
                                ' As in QDBI, BegObNo(1) = "7300" becomes "7300    " before
                                ' conversion, so the native field gets exactly the same input
                                ' string.
                                .BegObNo_2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(BegObNo(1).PadRight(8), 8).ToCharArray
                            Else
                                .BegObNo_2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            End If
                            If (BegObNo(2) Is Nothing = False) Then
                                .BegObNo_3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(BegObNo(2).PadRight(8), 8).ToCharArray
                            Else
                                .BegObNo_3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            End If
                            If (BegObNo(3) Is Nothing = False) Then
                                ' The Nothing test guards only against a Nothing element. An index
                                ' past the end of BegObNo still throws here and sends control to
                                ' this branch's Catch.
                                .BegObNo_4 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(BegObNo(3).PadRight(8), 8).ToCharArray
                            Else
                                .BegObNo_4 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            End If
                            If (BegObNo(4) Is Nothing = False) Then
                                .BegObNo_5 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(BegObNo(4).PadRight(8), 8).ToCharArray
                            Else
                                .BegObNo_5 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            End If
                            If (BegObNo(5) Is Nothing = False) Then
                                .BegObNo_6 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(BegObNo(5).PadRight(8), 8).ToCharArray
                            Else
                                .BegObNo_6 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            End If
                            If (BegObNo(6) Is Nothing = False) Then
                                .BegObNo_7 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(BegObNo(6).PadRight(8), 8).ToCharArray
                            Else
                                .BegObNo_7 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            End If
                            If (BegObNo(7) Is Nothing = False) Then
                                .BegObNo_8 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(BegObNo(7).PadRight(8), 8).ToCharArray
                            Else
                                .BegObNo_8 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            End If
                            If (BegObNo(8) Is Nothing = False) Then
                                .BegObNo_9 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(BegObNo(8).PadRight(8), 8).ToCharArray
                            Else
                                .BegObNo_9 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            End If
                            If (BegObNo(9) Is Nothing = False) Then
                                ' The native field names match the QDBI ones, with BegObNo(9)
                                ' again filling BegObNo_10. The same index-to-suffix check applies
                                ' in both With blocks.
                                .BegObNo_10 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(BegObNo(9).PadRight(8), 8).ToCharArray
                            Else
                                .BegObNo_10 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            End If
                            If (BegObNo(10) Is Nothing = False) Then
                                .BegObNo_11 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(BegObNo(10).PadRight(8), 8).ToCharArray
                            Else
                                .BegObNo_11 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            End If
                            If (BegObNo(11) Is Nothing = False) Then
                                .BegObNo_12 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(BegObNo(11).PadRight(8), 8).ToCharArray
                            Else
                                .BegObNo_12 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            End If
                            If (BegObNo(12) Is Nothing = False) Then
                                .BegObNo_13 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(BegObNo(12).PadRight(8), 8).ToCharArray
                            Else
                                .BegObNo_13 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            End If
                            If (BegObNo(13) Is Nothing = False) Then
                                .BegObNo_14 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(BegObNo(13).PadRight(8), 8).ToCharArray
                            Else
                                .BegObNo_14 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            End If
                            If (BegObNo(14) Is Nothing = False) Then
                                .BegObNo_15 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(BegObNo(14).PadRight(8), 8).ToCharArray
                            Else
                                .BegObNo_15 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            End If
                            If (BegObNo(15) Is Nothing = False) Then
                                ' Once this function returns its String, that text is fixed.
                                ' Changing BegObNo(15) after the call does not alter text already
                                ' returned; only a new call picks up the change.
                                .BegObNo_16 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(BegObNo(15).PadRight(8), 8).ToCharArray
                            Else
                                .BegObNo_16 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            End If
                            If (BegObNo(16) Is Nothing = False) Then
                                .BegObNo_17 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(BegObNo(16).PadRight(8), 8).ToCharArray
                            Else
                                .BegObNo_17 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            End If
                            If (BegObNo(17) Is Nothing = False) Then
                                .BegObNo_18 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(BegObNo(17).PadRight(8), 8).ToCharArray
                            Else
                                .BegObNo_18 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            End If
                            If (BegObNo(18) Is Nothing = False) Then
                                .BegObNo_19 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(BegObNo(18).PadRight(8), 8).ToCharArray
                            Else
                                .BegObNo_19 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            End If
                            If (BegObNo(19) Is Nothing = False) Then
                                .BegObNo_20 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(BegObNo(19).PadRight(8), 8).ToCharArray
                            Else
                                .BegObNo_20 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            End If
                            If (BegObNo(20) Is Nothing = False) Then
                                .BegObNo_21 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(BegObNo(20).PadRight(8), 8).ToCharArray
                            Else
                                .BegObNo_21 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            End If
                            If (BegObNo(21) Is Nothing = False) Then
                                .BegObNo_22 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(BegObNo(21).PadRight(8), 8).ToCharArray
                            Else
                                .BegObNo_22 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            End If
                            If (BegObNo(22) Is Nothing = False) Then
                                .BegObNo_23 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(BegObNo(22).PadRight(8), 8).ToCharArray
                            Else
                                .BegObNo_23 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            End If
                            If (BegObNo(23) Is Nothing = False) Then
                                ' BegObNo_24 is the last begin field written to sHPInt. The end
                                ' codes follow in the same order as in the QDBI branch.
                                .BegObNo_24 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(BegObNo(23).PadRight(8), 8).ToCharArray
                            Else
                                .BegObNo_24 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            End If
                            If (EndObNo(0) Is Nothing = False) Then
                                ' EndObNo(0) goes to EndObNo_1 of sHPInt and pairs with BegObNo_1
                                ' by slot, just as in the QDBI record.
                                .EndObNo_1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(EndObNo(0).PadRight(8), 8).ToCharArray
                            Else
                                .EndObNo_1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            End If
                            If (EndObNo(1) Is Nothing = False) Then
                                .EndObNo_2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(EndObNo(1).PadRight(8), 8).ToCharArray
                            Else
                                .EndObNo_2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            End If
                            If (EndObNo(2) Is Nothing = False) Then
                                .EndObNo_3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(EndObNo(2).PadRight(8), 8).ToCharArray
                            Else
                                .EndObNo_3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            End If
                            If (EndObNo(3) Is Nothing = False) Then
                                ' For example, EndObNo(3) = "8999" becomes "8999    " here and
                                ' fills EndObNo_4.
                                .EndObNo_4 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(EndObNo(3).PadRight(8), 8).ToCharArray
                            Else
                                .EndObNo_4 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            End If
                            If (EndObNo(4) Is Nothing = False) Then
                                .EndObNo_5 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(EndObNo(4).PadRight(8), 8).ToCharArray
                            Else
                                .EndObNo_5 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            End If
                            If (EndObNo(5) Is Nothing = False) Then
                                .EndObNo_6 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(EndObNo(5).PadRight(8), 8).ToCharArray
                            Else
                                .EndObNo_6 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            End If
                            If (EndObNo(6) Is Nothing = False) Then
                                .EndObNo_7 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(EndObNo(6).PadRight(8), 8).ToCharArray
                            Else
                                .EndObNo_7 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            End If
                            If (EndObNo(7) Is Nothing = False) Then
                                .EndObNo_8 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(EndObNo(7).PadRight(8), 8).ToCharArray
                            Else
                                .EndObNo_8 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            End If
                            If (EndObNo(8) Is Nothing = False) Then
                                .EndObNo_9 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(EndObNo(8).PadRight(8), 8).ToCharArray
                            Else
                                .EndObNo_9 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            End If
                            If (EndObNo(9) Is Nothing = False) Then
                                .EndObNo_10 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(EndObNo(9).PadRight(8), 8).ToCharArray
                            Else
                                .EndObNo_10 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            End If
                            If (EndObNo(10) Is Nothing = False) Then
                                .EndObNo_11 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(EndObNo(10).PadRight(8), 8).ToCharArray
                            Else
                                .EndObNo_11 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            End If
                            If (EndObNo(11) Is Nothing = False) Then
                                .EndObNo_12 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(EndObNo(11).PadRight(8), 8).ToCharArray
                            Else
                                .EndObNo_12 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            End If
                            If (EndObNo(12) Is Nothing = False) Then
                                ' Leading zeros survive here too: "00720" stays text and is padded
                                ' to "00720   " before conversion.
                                .EndObNo_13 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(EndObNo(12).PadRight(8), 8).ToCharArray
                            Else
                                .EndObNo_13 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            End If
                            If (EndObNo(13) Is Nothing = False) Then
                                .EndObNo_14 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(EndObNo(13).PadRight(8), 8).ToCharArray
                            Else
                                .EndObNo_14 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            End If
                            If (EndObNo(14) Is Nothing = False) Then
                                .EndObNo_15 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(EndObNo(14).PadRight(8), 8).ToCharArray
                            Else
                                .EndObNo_15 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            End If
                            If (EndObNo(15) Is Nothing = False) Then
                                .EndObNo_16 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(EndObNo(15).PadRight(8), 8).ToCharArray
                            Else
                                .EndObNo_16 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            End If
                            If (EndObNo(16) Is Nothing = False) Then
                                .EndObNo_17 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(EndObNo(16).PadRight(8), 8).ToCharArray
                            Else
                                .EndObNo_17 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            End If
                            If (EndObNo(17) Is Nothing = False) Then
                                .EndObNo_18 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(EndObNo(17).PadRight(8), 8).ToCharArray
                            Else
                                .EndObNo_18 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            End If
                            If (EndObNo(18) Is Nothing = False) Then
                                .EndObNo_19 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(EndObNo(18).PadRight(8), 8).ToCharArray
                            Else
                                .EndObNo_19 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            End If
                            If (EndObNo(19) Is Nothing = False) Then
                                .EndObNo_20 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(EndObNo(19).PadRight(8), 8).ToCharArray
                            Else
                                .EndObNo_20 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            End If
                            If (EndObNo(20) Is Nothing = False) Then
                                .EndObNo_21 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(EndObNo(20).PadRight(8), 8).ToCharArray
                            Else
                                .EndObNo_21 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            End If
                            If (EndObNo(21) Is Nothing = False) Then
                                .EndObNo_22 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(EndObNo(21).PadRight(8), 8).ToCharArray
                            Else
                                .EndObNo_22 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            End If
                            If (EndObNo(22) Is Nothing = False) Then
                                .EndObNo_23 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(EndObNo(22).PadRight(8), 8).ToCharArray
                            Else
                                .EndObNo_23 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            End If
                            If (EndObNo(23) Is Nothing = False) Then
                                ' EndObNo(23) is the last text field of the native record; only
                                ' numeric warning values follow.
                                .EndObNo_24 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(EndObNo(23).PadRight(8), 8).ToCharArray
                            Else
                                .EndObNo_24 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            End If
                            ' The native warning levels use VarToCOMP where QDBI uses
                            ' VarToQDBISignedNum, with the same 1, 2 arguments. Together with the
                            ' division width, this is the only difference in encoding between the
                            ' two records. The code and date fields are written the same way in
                            ' both.
                            .WarnLvl1_1 = TELTANORNetBase.QSSHPNET.VarToCOMP(WarnLvl1(0), 1, 2).ToCharArray
                            ' WarnLvl1(1) reaches VarToCOMP without a Nothing test, just as the
                            ' QDBI branch passes values to its converter. How an unset value is
                            ' encoded is therefore decided entirely by VarToCOMP.
                            .WarnLvl1_2 = TELTANORNetBase.QSSHPNET.VarToCOMP(WarnLvl1(1), 1, 2).ToCharArray
                            .WarnLvl1_3 = TELTANORNetBase.QSSHPNET.VarToCOMP(WarnLvl1(2), 1, 2).ToCharArray
                            .WarnLvl1_4 = TELTANORNetBase.QSSHPNET.VarToCOMP(WarnLvl1(3), 1, 2).ToCharArray
                            .WarnLvl1_5 = TELTANORNetBase.QSSHPNET.VarToCOMP(WarnLvl1(4), 1, 2).ToCharArray
                            .WarnLvl1_6 = TELTANORNetBase.QSSHPNET.VarToCOMP(WarnLvl1(5), 1, 2).ToCharArray
                            .WarnLvl1_7 = TELTANORNetBase.QSSHPNET.VarToCOMP(WarnLvl1(6), 1, 2).ToCharArray
                            .WarnLvl1_8 = TELTANORNetBase.QSSHPNET.VarToCOMP(WarnLvl1(7), 1, 2).ToCharArray
                            .WarnLvl1_9 = TELTANORNetBase.QSSHPNET.VarToCOMP(WarnLvl1(8), 1, 2).ToCharArray
                            .WarnLvl1_10 = TELTANORNetBase.QSSHPNET.VarToCOMP(WarnLvl1(9), 1, 2).ToCharArray
                            .WarnLvl1_11 = TELTANORNetBase.QSSHPNET.VarToCOMP(WarnLvl1(10), 1, 2).ToCharArray
                            ' This is slot 12's first warning value. As in every other block,
                            ' index i feeds the field with suffix i + 1.
                            .WarnLvl1_12 = TELTANORNetBase.QSSHPNET.VarToCOMP(WarnLvl1(11), 1, 2).ToCharArray
                            .WarnLvl1_13 = TELTANORNetBase.QSSHPNET.VarToCOMP(WarnLvl1(12), 1, 2).ToCharArray
                            .WarnLvl1_14 = TELTANORNetBase.QSSHPNET.VarToCOMP(WarnLvl1(13), 1, 2).ToCharArray
                            .WarnLvl1_15 = TELTANORNetBase.QSSHPNET.VarToCOMP(WarnLvl1(14), 1, 2).ToCharArray
                            .WarnLvl1_16 = TELTANORNetBase.QSSHPNET.VarToCOMP(WarnLvl1(15), 1, 2).ToCharArray
                            .WarnLvl1_17 = TELTANORNetBase.QSSHPNET.VarToCOMP(WarnLvl1(16), 1, 2).ToCharArray
                            .WarnLvl1_18 = TELTANORNetBase.QSSHPNET.VarToCOMP(WarnLvl1(17), 1, 2).ToCharArray
                            .WarnLvl1_19 = TELTANORNetBase.QSSHPNET.VarToCOMP(WarnLvl1(18), 1, 2).ToCharArray
                            .WarnLvl1_20 = TELTANORNetBase.QSSHPNET.VarToCOMP(WarnLvl1(19), 1, 2).ToCharArray
                            .WarnLvl1_21 = TELTANORNetBase.QSSHPNET.VarToCOMP(WarnLvl1(20), 1, 2).ToCharArray
                            .WarnLvl1_22 = TELTANORNetBase.QSSHPNET.VarToCOMP(WarnLvl1(21), 1, 2).ToCharArray
                            .WarnLvl1_23 = TELTANORNetBase.QSSHPNET.VarToCOMP(WarnLvl1(22), 1, 2).ToCharArray
                            ' Level 1 ends here after 24 VarToCOMP calls. Levels 2 and 3 below
                            ' repeat the pattern with their own arrays.
                            .WarnLvl1_24 = TELTANORNetBase.QSSHPNET.VarToCOMP(WarnLvl1(23), 1, 2).ToCharArray

                            ' WarnLvl2(0) belongs to the same slot as BegObNo(0) and EndObNo(0).
                            ' The record keeps that slot relation only through matching field
                            ' suffixes.
                            .WarnLvl2_1 = TELTANORNetBase.QSSHPNET.VarToCOMP(WarnLvl2(0), 1, 2).ToCharArray
                            .WarnLvl2_2 = TELTANORNetBase.QSSHPNET.VarToCOMP(WarnLvl2(1), 1, 2).ToCharArray
                            .WarnLvl2_3 = TELTANORNetBase.QSSHPNET.VarToCOMP(WarnLvl2(2), 1, 2).ToCharArray
                            .WarnLvl2_4 = TELTANORNetBase.QSSHPNET.VarToCOMP(WarnLvl2(3), 1, 2).ToCharArray
                            .WarnLvl2_5 = TELTANORNetBase.QSSHPNET.VarToCOMP(WarnLvl2(4), 1, 2).ToCharArray
                            .WarnLvl2_6 = TELTANORNetBase.QSSHPNET.VarToCOMP(WarnLvl2(5), 1, 2).ToCharArray
                            .WarnLvl2_7 = TELTANORNetBase.QSSHPNET.VarToCOMP(WarnLvl2(6), 1, 2).ToCharArray
                            .WarnLvl2_8 = TELTANORNetBase.QSSHPNET.VarToCOMP(WarnLvl2(7), 1, 2).ToCharArray
                            .WarnLvl2_9 = TELTANORNetBase.QSSHPNET.VarToCOMP(WarnLvl2(8), 1, 2).ToCharArray
                            .WarnLvl2_10 = TELTANORNetBase.QSSHPNET.VarToCOMP(WarnLvl2(9), 1, 2).ToCharArray
                            .WarnLvl2_11 = TELTANORNetBase.QSSHPNET.VarToCOMP(WarnLvl2(10), 1, 2).ToCharArray
                            .WarnLvl2_12 = TELTANORNetBase.QSSHPNET.VarToCOMP(WarnLvl2(11), 1, 2).ToCharArray
                            .WarnLvl2_13 = TELTANORNetBase.QSSHPNET.VarToCOMP(WarnLvl2(12), 1, 2).ToCharArray
                            .WarnLvl2_14 = TELTANORNetBase.QSSHPNET.VarToCOMP(WarnLvl2(13), 1, 2).ToCharArray
                            .WarnLvl2_15 = TELTANORNetBase.QSSHPNET.VarToCOMP(WarnLvl2(14), 1, 2).ToCharArray
                            .WarnLvl2_16 = TELTANORNetBase.QSSHPNET.VarToCOMP(WarnLvl2(15), 1, 2).ToCharArray
                            .WarnLvl2_17 = TELTANORNetBase.QSSHPNET.VarToCOMP(WarnLvl2(16), 1, 2).ToCharArray
                            .WarnLvl2_18 = TELTANORNetBase.QSSHPNET.VarToCOMP(WarnLvl2(17), 1, 2).ToCharArray
                            .WarnLvl2_19 = TELTANORNetBase.QSSHPNET.VarToCOMP(WarnLvl2(18), 1, 2).ToCharArray
                            .WarnLvl2_20 = TELTANORNetBase.QSSHPNET.VarToCOMP(WarnLvl2(19), 1, 2).ToCharArray
                            .WarnLvl2_21 = TELTANORNetBase.QSSHPNET.VarToCOMP(WarnLvl2(20), 1, 2).ToCharArray
                            .WarnLvl2_22 = TELTANORNetBase.QSSHPNET.VarToCOMP(WarnLvl2(21), 1, 2).ToCharArray
                            .WarnLvl2_23 = TELTANORNetBase.QSSHPNET.VarToCOMP(WarnLvl2(22), 1, 2).ToCharArray
                            .WarnLvl2_24 = TELTANORNetBase.QSSHPNET.VarToCOMP(WarnLvl2(23), 1, 2).ToCharArray

                            ' WarnLvl3(0) starts the last 24 conversions. An exception from any
                            ' one of them still discards the whole native record.
                            .WarnLvl3_1 = TELTANORNetBase.QSSHPNET.VarToCOMP(WarnLvl3(0), 1, 2).ToCharArray
                            .WarnLvl3_2 = TELTANORNetBase.QSSHPNET.VarToCOMP(WarnLvl3(1), 1, 2).ToCharArray
                            .WarnLvl3_3 = TELTANORNetBase.QSSHPNET.VarToCOMP(WarnLvl3(2), 1, 2).ToCharArray
                            .WarnLvl3_4 = TELTANORNetBase.QSSHPNET.VarToCOMP(WarnLvl3(3), 1, 2).ToCharArray
                            .WarnLvl3_5 = TELTANORNetBase.QSSHPNET.VarToCOMP(WarnLvl3(4), 1, 2).ToCharArray
                            .WarnLvl3_6 = TELTANORNetBase.QSSHPNET.VarToCOMP(WarnLvl3(5), 1, 2).ToCharArray
                            .WarnLvl3_7 = TELTANORNetBase.QSSHPNET.VarToCOMP(WarnLvl3(6), 1, 2).ToCharArray
                            .WarnLvl3_8 = TELTANORNetBase.QSSHPNET.VarToCOMP(WarnLvl3(7), 1, 2).ToCharArray
                            .WarnLvl3_9 = TELTANORNetBase.QSSHPNET.VarToCOMP(WarnLvl3(8), 1, 2).ToCharArray
                            .WarnLvl3_10 = TELTANORNetBase.QSSHPNET.VarToCOMP(WarnLvl3(9), 1, 2).ToCharArray
                            .WarnLvl3_11 = TELTANORNetBase.QSSHPNET.VarToCOMP(WarnLvl3(10), 1, 2).ToCharArray
                            .WarnLvl3_12 = TELTANORNetBase.QSSHPNET.VarToCOMP(WarnLvl3(11), 1, 2).ToCharArray
                            .WarnLvl3_13 = TELTANORNetBase.QSSHPNET.VarToCOMP(WarnLvl3(12), 1, 2).ToCharArray
                            .WarnLvl3_14 = TELTANORNetBase.QSSHPNET.VarToCOMP(WarnLvl3(13), 1, 2).ToCharArray
                            .WarnLvl3_15 = TELTANORNetBase.QSSHPNET.VarToCOMP(WarnLvl3(14), 1, 2).ToCharArray
                            .WarnLvl3_16 = TELTANORNetBase.QSSHPNET.VarToCOMP(WarnLvl3(15), 1, 2).ToCharArray
                            .WarnLvl3_17 = TELTANORNetBase.QSSHPNET.VarToCOMP(WarnLvl3(16), 1, 2).ToCharArray
                            .WarnLvl3_18 = TELTANORNetBase.QSSHPNET.VarToCOMP(WarnLvl3(17), 1, 2).ToCharArray
                            .WarnLvl3_19 = TELTANORNetBase.QSSHPNET.VarToCOMP(WarnLvl3(18), 1, 2).ToCharArray
                            .WarnLvl3_20 = TELTANORNetBase.QSSHPNET.VarToCOMP(WarnLvl3(19), 1, 2).ToCharArray
                            .WarnLvl3_21 = TELTANORNetBase.QSSHPNET.VarToCOMP(WarnLvl3(20), 1, 2).ToCharArray
                            .WarnLvl3_22 = TELTANORNetBase.QSSHPNET.VarToCOMP(WarnLvl3(21), 1, 2).ToCharArray
                            .WarnLvl3_23 = TELTANORNetBase.QSSHPNET.VarToCOMP(WarnLvl3(22), 1, 2).ToCharArray
                            ' This is the last native assignment, and the record text is taken
                            ' only after it. A failure in any earlier call means no native text is
                            ' returned.
                            .WarnLvl3_24 = TELTANORNetBase.QSSHPNET.VarToCOMP(WarnLvl3(23), 1, 2).ToCharArray

                        End With
                        ' As in the QDBI branch, the text comes from sHPInt.AsString, which fixes
                        ' the field positions; the order of the assignments above does not.
                        Return sHPInt.AsString()
                    Catch Excpt As Exception
                        ' Reporting matches the QDBI branch: the user sees the message first, and
                        ' the caller then receives an ApplicationException carrying the same text.
                        MsgBox("Error in public AsString.  Class>" _
                                & "GLDSYS" _
                                & " and structure>" _
                                & "D_BUD_WARN" _
                                & ".  message>" & Excpt.Message.ToString _
                                & "<stacktrace>" & Excpt.StackTrace.ToString)
                        ' The new exception is created here, so its own StackTrace starts in this
                        ' Catch, and the original stack survives only as text after "<stacktrace>"
                        ' in the message. The QDBI Catch builds the identical prefix, so the
                        ' message text does not say which format was being built.
                        Throw New ApplicationException("Error in public AsString.  Class>" _
                                & "GLDSYS" _
                                & " and structure>" _
                                & "D_BUD_WARN" _
                                & ".  message>" & Excpt.Message.ToString _
                                & "<stacktrace>" & Excpt.StackTrace.ToString)
                    End Try
            End Select

        End Function

    End Structure
End Class
