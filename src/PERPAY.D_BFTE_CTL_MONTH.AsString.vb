Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY
    Partial Public Structure D_BFTE_CTL_MONTH
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever
        ''' <summary>
        ''' Builds one fixed-width record from this structure's fields in one of two layouts chosen
        ''' by DataFormatString. Only "QDBI" selects the first layout. Every other value, including
        ''' a blank string or a misspelt code, takes the Case Else layout without complaint, so an
        ''' unknown format is never rejected here. Any failure while encoding a field is shown in a
        ''' message box and then raised as ApplicationException, so nothing partial is ever
        ''' returned.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            ' UCase runs first and Trim second, so only spaces at the two ends are dropped. For
            ' example " qdbi " becomes " QDBI " and then "QDBI", which takes the first case, while
            ' "Q DBI" keeps its inner space and falls to Case Else. DataFormatString is read only
            ' in this expression and nowhere else in the method, so nothing later in either branch
            ' depends on how the caller spelled the code.
            Select Case Trim(UCase(DataFormatString))
                ' This is the only named case, so the method can produce exactly two layouts: this
                ' one and the Case Else one. The comparison is on the whole string, so "QDB" and
                ' "QDBIX" do not partly match and both build the Case Else record. Any new layout
                ' must be added as a case above Case Else, or callers asking for it will be routed
                ' to the Case Else layout with no error.
                Case "QDBI"
                    ' The Try spans every field assignment and the Return of this branch. Any
                    ' exception raised while reading a source member or calling an encoder here is
                    ' handled by this branch's own Catch, never by the Case Else branch's Catch,
                    ' although the two Catch blocks produce identical text.
                    Try
                        ' Inside this With block a name with a leading dot is a member of
                        ' sQDBIInt, while the same name without a dot reads this structure's own
                        ' member. Both sides use names such as BfcmDiNo, so the leading dot alone
                        ' sets the direction of each copy: values are read from this structure,
                        ' encoded, and stored into sQDBIInt, whose AsString later yields the
                        ' record.
                        With sQDBIInt
                            ' Nothing is tested first because calling PadRight on a null string
                            ' throws NullReferenceException. A missing value is then written
                            ' exactly like a blank one, as three spaces. PadRight only lengthens,
                            ' so a value longer than three characters reaches InflateString at
                            ' full length. This layout gives the field 3 characters, but the HP
                            ' branch writes it 2 wide as a plain string.
                            If BfcmDiNo IsNot Nothing Then
                                ' For a district number of "7", PadRight(3) gives "7" followed by
                                ' two spaces. That three-character text is what InflateString
                                ' receives, together with the arguments 3, "0" and False. Because
                                ' the padding happens before the call, the helper gets at least
                                ' three characters for any non-null value.
                                .BfcmDiNo = QSSHPNET.InflateString(BfcmDiNo.PadRight(3), 3, "0", False)
                            Else
                                ' An empty string reaches the helper in the same form, because
                                ' "".PadRight(3) is also three spaces. An empty district number
                                ' and a missing one therefore produce the same encoded text, and
                                ' only the non-null path can pass a value longer than three
                                ' characters.
                                .BfcmDiNo = QSSHPNET.InflateString(Space(3), 3, "0", False)
                            End If
                            ' The year gets its own Nothing test before PadRight is called. A
                            ' value such as "24" is padded to "24" plus two spaces before the
                            ' converter sees it. Leading spaces are kept, so " 24" arrives as " 24
                            ' " and is not aligned the same way as "24".
                            If BfcmYrNo IsNot Nothing Then
                                ' In this layout the year is 4 wide and goes through the year
                                ' converter with the "XXXX" argument. The HP branch instead writes
                                ' it as a plain 2-character string, so the two layouts hold the
                                ' year in different forms. A null year is passed as four spaces.
                                .BfcmYrNo = QSSHPNET.VBStrToQDBIYear(BfcmYrNo.PadRight(4), "XXXX")
                            Else
                                ' Four spaces go through the same converter call as a real year,
                                ' with the same "XXXX" argument. An empty year, which PadRight(4)
                                ' also turns into four spaces, and a missing year therefore give
                                ' one identical result, and the converter alone decides what a
                                ' blank year becomes.
                                .BfcmYrNo = QSSHPNET.VBStrToQDBIYear(Space(4), "XXXX")
                            End If
                            ' The identifier, month and day count use the HP-named unsigned-number
                            ' helper even in this QDBI layout, with widths 8, 2 and 2 and no
                            ' decimals. The HP branch makes these three calls unchanged.
                            .BfcmIdNo = QSSHPNET.VarToHPUnsignedNum(BfcmIdNo, 8, 0)
                            ' Unlike the string fields, the numeric fields get no IsNot Nothing
                            ' test. Each value is handed to the helper exactly as stored, together
                            ' with a pair of fixed arguments, so how the helper treats an empty or
                            ' unexpected value decides what this field holds. The month uses the
                            ' arguments 2 and 0.
                            .BfcmMonth = QSSHPNET.VarToHPUnsignedNum(BfcmMonth, 2, 0)
                            ' The day count uses the same arguments as the month, 2 and 0. A value
                            ' such as 100 is passed to the helper unchanged because nothing here
                            ' checks its range. This is the last scalar field before the seven
                            ' series, so up to this point five fields of sQDBIInt have been set.
                            .BfcmDays = QSSHPNET.VarToHPUnsignedNum(BfcmDays, 2, 0)
                            ' Seven series of 31 values follow, 217 encoded fields in all. Field
                            ' _n always reads element n - 1: _1 takes index 0 and _31 takes index
                            ' 30. Each series must therefore reach index 30. A shorter or missing
                            ' array makes the indexing fail, which goes to the Catch below and
                            ' abandons the whole record, not just that series. Elements past index
                            ' 30 are never written. Every value in every series passes the
                            ' arguments 5 and 4, the same pair the HP branch hands to its own
                            ' encoder.
                            .BfcmBfteBudget_1 = QSSHPNET.VarToQDBISignedNum(BfcmBfteBudget(0), 5, 4)
                            ' The argument pair 5 and 4 is written out on every line rather than
                            ' held in one place. Changing it for one series means editing all 31
                            ' lines of that series, and the same lines in the Case Else branch as
                            ' well, if the two layouts are to keep matching arguments.
                            .BfcmBfteBudget_2 = QSSHPNET.VarToQDBISignedNum(BfcmBfteBudget(1), 5, 4)
                            .BfcmBfteBudget_3 = QSSHPNET.VarToQDBISignedNum(BfcmBfteBudget(2), 5, 4)
                            .BfcmBfteBudget_4 = QSSHPNET.VarToQDBISignedNum(BfcmBfteBudget(3), 5, 4)
                            .BfcmBfteBudget_5 = QSSHPNET.VarToQDBISignedNum(BfcmBfteBudget(4), 5, 4)
                            .BfcmBfteBudget_6 = QSSHPNET.VarToQDBISignedNum(BfcmBfteBudget(5), 5, 4)
                            .BfcmBfteBudget_7 = QSSHPNET.VarToQDBISignedNum(BfcmBfteBudget(6), 5, 4)
                            .BfcmBfteBudget_8 = QSSHPNET.VarToQDBISignedNum(BfcmBfteBudget(7), 5, 4)
                            .BfcmBfteBudget_9 = QSSHPNET.VarToQDBISignedNum(BfcmBfteBudget(8), 5, 4)
                            .BfcmBfteBudget_10 = QSSHPNET.VarToQDBISignedNum(BfcmBfteBudget(9), 5, 4)
                            .BfcmBfteBudget_11 = QSSHPNET.VarToQDBISignedNum(BfcmBfteBudget(10), 5, 4)
                            .BfcmBfteBudget_12 = QSSHPNET.VarToQDBISignedNum(BfcmBfteBudget(11), 5, 4)
                            .BfcmBfteBudget_13 = QSSHPNET.VarToQDBISignedNum(BfcmBfteBudget(12), 5, 4)
                            .BfcmBfteBudget_14 = QSSHPNET.VarToQDBISignedNum(BfcmBfteBudget(13), 5, 4)
                            .BfcmBfteBudget_15 = QSSHPNET.VarToQDBISignedNum(BfcmBfteBudget(14), 5, 4)
                            ' The suffix and the index of each line must change together. A copied
                            ' line whose suffix is updated but whose index is not would make two
                            ' fields read the same element and leave one element unread, and no
                            ' error would be raised, because both indices are still in range.
                            .BfcmBfteBudget_16 = QSSHPNET.VarToQDBISignedNum(BfcmBfteBudget(15), 5, 4)
                            .BfcmBfteBudget_17 = QSSHPNET.VarToQDBISignedNum(BfcmBfteBudget(16), 5, 4)
                            .BfcmBfteBudget_18 = QSSHPNET.VarToQDBISignedNum(BfcmBfteBudget(17), 5, 4)
                            .BfcmBfteBudget_19 = QSSHPNET.VarToQDBISignedNum(BfcmBfteBudget(18), 5, 4)
                            .BfcmBfteBudget_20 = QSSHPNET.VarToQDBISignedNum(BfcmBfteBudget(19), 5, 4)
                            .BfcmBfteBudget_21 = QSSHPNET.VarToQDBISignedNum(BfcmBfteBudget(20), 5, 4)
                            .BfcmBfteBudget_22 = QSSHPNET.VarToQDBISignedNum(BfcmBfteBudget(21), 5, 4)
                            .BfcmBfteBudget_23 = QSSHPNET.VarToQDBISignedNum(BfcmBfteBudget(22), 5, 4)
                            .BfcmBfteBudget_24 = QSSHPNET.VarToQDBISignedNum(BfcmBfteBudget(23), 5, 4)
                            .BfcmBfteBudget_25 = QSSHPNET.VarToQDBISignedNum(BfcmBfteBudget(24), 5, 4)
                            .BfcmBfteBudget_26 = QSSHPNET.VarToQDBISignedNum(BfcmBfteBudget(25), 5, 4)
                            .BfcmBfteBudget_27 = QSSHPNET.VarToQDBISignedNum(BfcmBfteBudget(26), 5, 4)
                            .BfcmBfteBudget_28 = QSSHPNET.VarToQDBISignedNum(BfcmBfteBudget(27), 5, 4)
                            .BfcmBfteBudget_29 = QSSHPNET.VarToQDBISignedNum(BfcmBfteBudget(28), 5, 4)
                            .BfcmBfteBudget_30 = QSSHPNET.VarToQDBISignedNum(BfcmBfteBudget(29), 5, 4)
                            ' Index 30 is the highest one read in any series. An array declared as
                            ' Dim a(30) holds indices 0 to 30, which is exactly what is needed.
                            ' One declared as Dim a(29) gets through the thirty lines above and
                            ' fails only here, after which the Catch discards everything encoded
                            ' so far.
                            .BfcmBfteBudget_31 = QSSHPNET.VarToQDBISignedNum(BfcmBfteBudget(30), 5, 4)
                            ' This series follows the same mapping: BfcmBftePos(0) fills _1, and
                            ' so on through BfcmBftePos(30) into _31.
                            .BfcmBftePos_1 = QSSHPNET.VarToQDBISignedNum(BfcmBftePos(0), 5, 4)
                            ' The position series is read only after the whole budget series has
                            ' been encoded. If BfcmBftePos is Nothing, the failure comes on this
                            ' line, at its first access, while all 31 budget fields above are
                            ' already set in sQDBIInt but are never returned.
                            .BfcmBftePos_2 = QSSHPNET.VarToQDBISignedNum(BfcmBftePos(1), 5, 4)
                            .BfcmBftePos_3 = QSSHPNET.VarToQDBISignedNum(BfcmBftePos(2), 5, 4)
                            .BfcmBftePos_4 = QSSHPNET.VarToQDBISignedNum(BfcmBftePos(3), 5, 4)
                            .BfcmBftePos_5 = QSSHPNET.VarToQDBISignedNum(BfcmBftePos(4), 5, 4)
                            .BfcmBftePos_6 = QSSHPNET.VarToQDBISignedNum(BfcmBftePos(5), 5, 4)
                            .BfcmBftePos_7 = QSSHPNET.VarToQDBISignedNum(BfcmBftePos(6), 5, 4)
                            .BfcmBftePos_8 = QSSHPNET.VarToQDBISignedNum(BfcmBftePos(7), 5, 4)
                            .BfcmBftePos_9 = QSSHPNET.VarToQDBISignedNum(BfcmBftePos(8), 5, 4)
                            .BfcmBftePos_10 = QSSHPNET.VarToQDBISignedNum(BfcmBftePos(9), 5, 4)
                            .BfcmBftePos_11 = QSSHPNET.VarToQDBISignedNum(BfcmBftePos(10), 5, 4)
                            .BfcmBftePos_12 = QSSHPNET.VarToQDBISignedNum(BfcmBftePos(11), 5, 4)
                            .BfcmBftePos_13 = QSSHPNET.VarToQDBISignedNum(BfcmBftePos(12), 5, 4)
                            .BfcmBftePos_14 = QSSHPNET.VarToQDBISignedNum(BfcmBftePos(13), 5, 4)
                            .BfcmBftePos_15 = QSSHPNET.VarToQDBISignedNum(BfcmBftePos(14), 5, 4)
                            .BfcmBftePos_16 = QSSHPNET.VarToQDBISignedNum(BfcmBftePos(15), 5, 4)
                            .BfcmBftePos_17 = QSSHPNET.VarToQDBISignedNum(BfcmBftePos(16), 5, 4)
                            .BfcmBftePos_18 = QSSHPNET.VarToQDBISignedNum(BfcmBftePos(17), 5, 4)
                            .BfcmBftePos_19 = QSSHPNET.VarToQDBISignedNum(BfcmBftePos(18), 5, 4)
                            .BfcmBftePos_20 = QSSHPNET.VarToQDBISignedNum(BfcmBftePos(19), 5, 4)
                            .BfcmBftePos_21 = QSSHPNET.VarToQDBISignedNum(BfcmBftePos(20), 5, 4)
                            .BfcmBftePos_22 = QSSHPNET.VarToQDBISignedNum(BfcmBftePos(21), 5, 4)
                            .BfcmBftePos_23 = QSSHPNET.VarToQDBISignedNum(BfcmBftePos(22), 5, 4)
                            .BfcmBftePos_24 = QSSHPNET.VarToQDBISignedNum(BfcmBftePos(23), 5, 4)
                            .BfcmBftePos_25 = QSSHPNET.VarToQDBISignedNum(BfcmBftePos(24), 5, 4)
                            .BfcmBftePos_26 = QSSHPNET.VarToQDBISignedNum(BfcmBftePos(25), 5, 4)
                            .BfcmBftePos_27 = QSSHPNET.VarToQDBISignedNum(BfcmBftePos(26), 5, 4)
                            .BfcmBftePos_28 = QSSHPNET.VarToQDBISignedNum(BfcmBftePos(27), 5, 4)
                            .BfcmBftePos_29 = QSSHPNET.VarToQDBISignedNum(BfcmBftePos(28), 5, 4)
                            .BfcmBftePos_30 = QSSHPNET.VarToQDBISignedNum(BfcmBftePos(29), 5, 4)
                            ' Once this line completes, 67 fields of sQDBIInt have been assigned:
                            ' the five scalar fields plus two series of 31 each.
                            .BfcmBftePos_31 = QSSHPNET.VarToQDBISignedNum(BfcmBftePos(30), 5, 4)
                            ' BfcmBftePosAdj(0) through BfcmBftePosAdj(30) fill _1 through _31.
                            .BfcmBftePosAdj_1 = QSSHPNET.VarToQDBISignedNum(BfcmBftePosAdj(0), 5, 4)
                            ' The series are read in a fixed order: budget, position, position
                            ' adjustment, position release, assignment, then assignment
                            ' adjustment. The first array in that order that is missing or too
                            ' short stops the record, and the arrays after it are not read at all
                            ' during that call.
                            .BfcmBftePosAdj_2 = QSSHPNET.VarToQDBISignedNum(BfcmBftePosAdj(1), 5, 4)
                            .BfcmBftePosAdj_3 = QSSHPNET.VarToQDBISignedNum(BfcmBftePosAdj(2), 5, 4)
                            .BfcmBftePosAdj_4 = QSSHPNET.VarToQDBISignedNum(BfcmBftePosAdj(3), 5, 4)
                            .BfcmBftePosAdj_5 = QSSHPNET.VarToQDBISignedNum(BfcmBftePosAdj(4), 5, 4)
                            .BfcmBftePosAdj_6 = QSSHPNET.VarToQDBISignedNum(BfcmBftePosAdj(5), 5, 4)
                            .BfcmBftePosAdj_7 = QSSHPNET.VarToQDBISignedNum(BfcmBftePosAdj(6), 5, 4)
                            .BfcmBftePosAdj_8 = QSSHPNET.VarToQDBISignedNum(BfcmBftePosAdj(7), 5, 4)
                            .BfcmBftePosAdj_9 = QSSHPNET.VarToQDBISignedNum(BfcmBftePosAdj(8), 5, 4)
                            .BfcmBftePosAdj_10 = QSSHPNET.VarToQDBISignedNum(BfcmBftePosAdj(9), 5, 4)
                            .BfcmBftePosAdj_11 = QSSHPNET.VarToQDBISignedNum(BfcmBftePosAdj(10), 5, 4)
                            .BfcmBftePosAdj_12 = QSSHPNET.VarToQDBISignedNum(BfcmBftePosAdj(11), 5, 4)
                            .BfcmBftePosAdj_13 = QSSHPNET.VarToQDBISignedNum(BfcmBftePosAdj(12), 5, 4)
                            .BfcmBftePosAdj_14 = QSSHPNET.VarToQDBISignedNum(BfcmBftePosAdj(13), 5, 4)
                            .BfcmBftePosAdj_15 = QSSHPNET.VarToQDBISignedNum(BfcmBftePosAdj(14), 5, 4)
                            .BfcmBftePosAdj_16 = QSSHPNET.VarToQDBISignedNum(BfcmBftePosAdj(15), 5, 4)
                            .BfcmBftePosAdj_17 = QSSHPNET.VarToQDBISignedNum(BfcmBftePosAdj(16), 5, 4)
                            .BfcmBftePosAdj_18 = QSSHPNET.VarToQDBISignedNum(BfcmBftePosAdj(17), 5, 4)
                            .BfcmBftePosAdj_19 = QSSHPNET.VarToQDBISignedNum(BfcmBftePosAdj(18), 5, 4)
                            .BfcmBftePosAdj_20 = QSSHPNET.VarToQDBISignedNum(BfcmBftePosAdj(19), 5, 4)
                            .BfcmBftePosAdj_21 = QSSHPNET.VarToQDBISignedNum(BfcmBftePosAdj(20), 5, 4)
                            .BfcmBftePosAdj_22 = QSSHPNET.VarToQDBISignedNum(BfcmBftePosAdj(21), 5, 4)
                            .BfcmBftePosAdj_23 = QSSHPNET.VarToQDBISignedNum(BfcmBftePosAdj(22), 5, 4)
                            .BfcmBftePosAdj_24 = QSSHPNET.VarToQDBISignedNum(BfcmBftePosAdj(23), 5, 4)
                            .BfcmBftePosAdj_25 = QSSHPNET.VarToQDBISignedNum(BfcmBftePosAdj(24), 5, 4)
                            .BfcmBftePosAdj_26 = QSSHPNET.VarToQDBISignedNum(BfcmBftePosAdj(25), 5, 4)
                            .BfcmBftePosAdj_27 = QSSHPNET.VarToQDBISignedNum(BfcmBftePosAdj(26), 5, 4)
                            .BfcmBftePosAdj_28 = QSSHPNET.VarToQDBISignedNum(BfcmBftePosAdj(27), 5, 4)
                            .BfcmBftePosAdj_29 = QSSHPNET.VarToQDBISignedNum(BfcmBftePosAdj(28), 5, 4)
                            .BfcmBftePosAdj_30 = QSSHPNET.VarToQDBISignedNum(BfcmBftePosAdj(29), 5, 4)
                            ' At this point three series are done, and 98 fields of sQDBIInt have
                            ' been set: 5 scalar fields plus 3 times 31.
                            .BfcmBftePosAdj_31 = QSSHPNET.VarToQDBISignedNum(BfcmBftePosAdj(30), 5, 4)
                            ' BfcmBftePosRel(0) through BfcmBftePosRel(30) fill _1 through _31.
                            .BfcmBftePosRel_1 = QSSHPNET.VarToQDBISignedNum(BfcmBftePosRel(0), 5, 4)
                            ' Nothing in this method converts or checks the type of any element.
                            ' Each element is passed to VarToQDBISignedNum exactly as stored, so
                            ' an element the encoder cannot handle throws from that line and ends
                            ' the record in the same way an index failure does.
                            .BfcmBftePosRel_2 = QSSHPNET.VarToQDBISignedNum(BfcmBftePosRel(1), 5, 4)
                            .BfcmBftePosRel_3 = QSSHPNET.VarToQDBISignedNum(BfcmBftePosRel(2), 5, 4)
                            .BfcmBftePosRel_4 = QSSHPNET.VarToQDBISignedNum(BfcmBftePosRel(3), 5, 4)
                            .BfcmBftePosRel_5 = QSSHPNET.VarToQDBISignedNum(BfcmBftePosRel(4), 5, 4)
                            .BfcmBftePosRel_6 = QSSHPNET.VarToQDBISignedNum(BfcmBftePosRel(5), 5, 4)
                            .BfcmBftePosRel_7 = QSSHPNET.VarToQDBISignedNum(BfcmBftePosRel(6), 5, 4)
                            .BfcmBftePosRel_8 = QSSHPNET.VarToQDBISignedNum(BfcmBftePosRel(7), 5, 4)
                            .BfcmBftePosRel_9 = QSSHPNET.VarToQDBISignedNum(BfcmBftePosRel(8), 5, 4)
                            .BfcmBftePosRel_10 = QSSHPNET.VarToQDBISignedNum(BfcmBftePosRel(9), 5, 4)
                            .BfcmBftePosRel_11 = QSSHPNET.VarToQDBISignedNum(BfcmBftePosRel(10), 5, 4)
                            .BfcmBftePosRel_12 = QSSHPNET.VarToQDBISignedNum(BfcmBftePosRel(11), 5, 4)
                            .BfcmBftePosRel_13 = QSSHPNET.VarToQDBISignedNum(BfcmBftePosRel(12), 5, 4)
                            .BfcmBftePosRel_14 = QSSHPNET.VarToQDBISignedNum(BfcmBftePosRel(13), 5, 4)
                            .BfcmBftePosRel_15 = QSSHPNET.VarToQDBISignedNum(BfcmBftePosRel(14), 5, 4)
                            .BfcmBftePosRel_16 = QSSHPNET.VarToQDBISignedNum(BfcmBftePosRel(15), 5, 4)
                            .BfcmBftePosRel_17 = QSSHPNET.VarToQDBISignedNum(BfcmBftePosRel(16), 5, 4)
                            .BfcmBftePosRel_18 = QSSHPNET.VarToQDBISignedNum(BfcmBftePosRel(17), 5, 4)
                            .BfcmBftePosRel_19 = QSSHPNET.VarToQDBISignedNum(BfcmBftePosRel(18), 5, 4)
                            .BfcmBftePosRel_20 = QSSHPNET.VarToQDBISignedNum(BfcmBftePosRel(19), 5, 4)
                            .BfcmBftePosRel_21 = QSSHPNET.VarToQDBISignedNum(BfcmBftePosRel(20), 5, 4)
                            .BfcmBftePosRel_22 = QSSHPNET.VarToQDBISignedNum(BfcmBftePosRel(21), 5, 4)
                            .BfcmBftePosRel_23 = QSSHPNET.VarToQDBISignedNum(BfcmBftePosRel(22), 5, 4)
                            .BfcmBftePosRel_24 = QSSHPNET.VarToQDBISignedNum(BfcmBftePosRel(23), 5, 4)
                            .BfcmBftePosRel_25 = QSSHPNET.VarToQDBISignedNum(BfcmBftePosRel(24), 5, 4)
                            .BfcmBftePosRel_26 = QSSHPNET.VarToQDBISignedNum(BfcmBftePosRel(25), 5, 4)
                            .BfcmBftePosRel_27 = QSSHPNET.VarToQDBISignedNum(BfcmBftePosRel(26), 5, 4)
                            .BfcmBftePosRel_28 = QSSHPNET.VarToQDBISignedNum(BfcmBftePosRel(27), 5, 4)
                            .BfcmBftePosRel_29 = QSSHPNET.VarToQDBISignedNum(BfcmBftePosRel(28), 5, 4)
                            .BfcmBftePosRel_30 = QSSHPNET.VarToQDBISignedNum(BfcmBftePosRel(29), 5, 4)
                            ' With the fourth series finished, 129 fields of sQDBIInt have been
                            ' assigned: 5 plus 4 times 31.
                            .BfcmBftePosRel_31 = QSSHPNET.VarToQDBISignedNum(BfcmBftePosRel(30), 5, 4)
                            ' BfcmBfteAssign(0) through BfcmBfteAssign(30) fill _1 through _31.
                            .BfcmBfteAssign_1 = QSSHPNET.VarToQDBISignedNum(BfcmBfteAssign(0), 5, 4)
                            ' Each of the seven arrays is indexed on its own, so each needs an
                            ' upper bound of at least 30 in its own right. A full-length budget
                            ' array does nothing to protect a short assignment array, which still
                            ' fails when its first missing index is read.
                            .BfcmBfteAssign_2 = QSSHPNET.VarToQDBISignedNum(BfcmBfteAssign(1), 5, 4)
                            .BfcmBfteAssign_3 = QSSHPNET.VarToQDBISignedNum(BfcmBfteAssign(2), 5, 4)
                            .BfcmBfteAssign_4 = QSSHPNET.VarToQDBISignedNum(BfcmBfteAssign(3), 5, 4)
                            .BfcmBfteAssign_5 = QSSHPNET.VarToQDBISignedNum(BfcmBfteAssign(4), 5, 4)
                            .BfcmBfteAssign_6 = QSSHPNET.VarToQDBISignedNum(BfcmBfteAssign(5), 5, 4)
                            .BfcmBfteAssign_7 = QSSHPNET.VarToQDBISignedNum(BfcmBfteAssign(6), 5, 4)
                            .BfcmBfteAssign_8 = QSSHPNET.VarToQDBISignedNum(BfcmBfteAssign(7), 5, 4)
                            .BfcmBfteAssign_9 = QSSHPNET.VarToQDBISignedNum(BfcmBfteAssign(8), 5, 4)
                            .BfcmBfteAssign_10 = QSSHPNET.VarToQDBISignedNum(BfcmBfteAssign(9), 5, 4)
                            .BfcmBfteAssign_11 = QSSHPNET.VarToQDBISignedNum(BfcmBfteAssign(10), 5, 4)
                            .BfcmBfteAssign_12 = QSSHPNET.VarToQDBISignedNum(BfcmBfteAssign(11), 5, 4)
                            .BfcmBfteAssign_13 = QSSHPNET.VarToQDBISignedNum(BfcmBfteAssign(12), 5, 4)
                            .BfcmBfteAssign_14 = QSSHPNET.VarToQDBISignedNum(BfcmBfteAssign(13), 5, 4)
                            .BfcmBfteAssign_15 = QSSHPNET.VarToQDBISignedNum(BfcmBfteAssign(14), 5, 4)
                            .BfcmBfteAssign_16 = QSSHPNET.VarToQDBISignedNum(BfcmBfteAssign(15), 5, 4)
                            .BfcmBfteAssign_17 = QSSHPNET.VarToQDBISignedNum(BfcmBfteAssign(16), 5, 4)
                            .BfcmBfteAssign_18 = QSSHPNET.VarToQDBISignedNum(BfcmBfteAssign(17), 5, 4)
                            .BfcmBfteAssign_19 = QSSHPNET.VarToQDBISignedNum(BfcmBfteAssign(18), 5, 4)
                            .BfcmBfteAssign_20 = QSSHPNET.VarToQDBISignedNum(BfcmBfteAssign(19), 5, 4)
                            .BfcmBfteAssign_21 = QSSHPNET.VarToQDBISignedNum(BfcmBfteAssign(20), 5, 4)
                            .BfcmBfteAssign_22 = QSSHPNET.VarToQDBISignedNum(BfcmBfteAssign(21), 5, 4)
                            .BfcmBfteAssign_23 = QSSHPNET.VarToQDBISignedNum(BfcmBfteAssign(22), 5, 4)
                            .BfcmBfteAssign_24 = QSSHPNET.VarToQDBISignedNum(BfcmBfteAssign(23), 5, 4)
                            .BfcmBfteAssign_25 = QSSHPNET.VarToQDBISignedNum(BfcmBfteAssign(24), 5, 4)
                            .BfcmBfteAssign_26 = QSSHPNET.VarToQDBISignedNum(BfcmBfteAssign(25), 5, 4)
                            .BfcmBfteAssign_27 = QSSHPNET.VarToQDBISignedNum(BfcmBfteAssign(26), 5, 4)
                            .BfcmBfteAssign_28 = QSSHPNET.VarToQDBISignedNum(BfcmBfteAssign(27), 5, 4)
                            .BfcmBfteAssign_29 = QSSHPNET.VarToQDBISignedNum(BfcmBfteAssign(28), 5, 4)
                            .BfcmBfteAssign_30 = QSSHPNET.VarToQDBISignedNum(BfcmBfteAssign(29), 5, 4)
                            ' After the fifth series, 160 fields of sQDBIInt have been set: 5 plus
                            ' 5 times 31.
                            .BfcmBfteAssign_31 = QSSHPNET.VarToQDBISignedNum(BfcmBfteAssign(30), 5, 4)
                            ' This is the last of the seven series, with BfcmBfteAssignAdj(0)
                            ' through BfcmBfteAssignAdj(30) filling _1 through _31. A failure here
                            ' still discards the six series already encoded.
                            .BfcmBfteAssignAdj_1 = QSSHPNET.VarToQDBISignedNum(BfcmBfteAssignAdj(0), 5, 4)
                            .BfcmBfteAssignAdj_2 = QSSHPNET.VarToQDBISignedNum(BfcmBfteAssignAdj(1), 5, 4)
                            .BfcmBfteAssignAdj_3 = QSSHPNET.VarToQDBISignedNum(BfcmBfteAssignAdj(2), 5, 4)
                            .BfcmBfteAssignAdj_4 = QSSHPNET.VarToQDBISignedNum(BfcmBfteAssignAdj(3), 5, 4)
                            .BfcmBfteAssignAdj_5 = QSSHPNET.VarToQDBISignedNum(BfcmBfteAssignAdj(4), 5, 4)
                            .BfcmBfteAssignAdj_6 = QSSHPNET.VarToQDBISignedNum(BfcmBfteAssignAdj(5), 5, 4)
                            .BfcmBfteAssignAdj_7 = QSSHPNET.VarToQDBISignedNum(BfcmBfteAssignAdj(6), 5, 4)
                            .BfcmBfteAssignAdj_8 = QSSHPNET.VarToQDBISignedNum(BfcmBfteAssignAdj(7), 5, 4)
                            .BfcmBfteAssignAdj_9 = QSSHPNET.VarToQDBISignedNum(BfcmBfteAssignAdj(8), 5, 4)
                            .BfcmBfteAssignAdj_10 = QSSHPNET.VarToQDBISignedNum(BfcmBfteAssignAdj(9), 5, 4)
                            .BfcmBfteAssignAdj_11 = QSSHPNET.VarToQDBISignedNum(BfcmBfteAssignAdj(10), 5, 4)
                            .BfcmBfteAssignAdj_12 = QSSHPNET.VarToQDBISignedNum(BfcmBfteAssignAdj(11), 5, 4)
                            .BfcmBfteAssignAdj_13 = QSSHPNET.VarToQDBISignedNum(BfcmBfteAssignAdj(12), 5, 4)
                            .BfcmBfteAssignAdj_14 = QSSHPNET.VarToQDBISignedNum(BfcmBfteAssignAdj(13), 5, 4)
                            .BfcmBfteAssignAdj_15 = QSSHPNET.VarToQDBISignedNum(BfcmBfteAssignAdj(14), 5, 4)
                            .BfcmBfteAssignAdj_16 = QSSHPNET.VarToQDBISignedNum(BfcmBfteAssignAdj(15), 5, 4)
                            .BfcmBfteAssignAdj_17 = QSSHPNET.VarToQDBISignedNum(BfcmBfteAssignAdj(16), 5, 4)
                            .BfcmBfteAssignAdj_18 = QSSHPNET.VarToQDBISignedNum(BfcmBfteAssignAdj(17), 5, 4)
                            .BfcmBfteAssignAdj_19 = QSSHPNET.VarToQDBISignedNum(BfcmBfteAssignAdj(18), 5, 4)
                            .BfcmBfteAssignAdj_20 = QSSHPNET.VarToQDBISignedNum(BfcmBfteAssignAdj(19), 5, 4)
                            .BfcmBfteAssignAdj_21 = QSSHPNET.VarToQDBISignedNum(BfcmBfteAssignAdj(20), 5, 4)
                            .BfcmBfteAssignAdj_22 = QSSHPNET.VarToQDBISignedNum(BfcmBfteAssignAdj(21), 5, 4)
                            .BfcmBfteAssignAdj_23 = QSSHPNET.VarToQDBISignedNum(BfcmBfteAssignAdj(22), 5, 4)
                            .BfcmBfteAssignAdj_24 = QSSHPNET.VarToQDBISignedNum(BfcmBfteAssignAdj(23), 5, 4)
                            .BfcmBfteAssignAdj_25 = QSSHPNET.VarToQDBISignedNum(BfcmBfteAssignAdj(24), 5, 4)
                            .BfcmBfteAssignAdj_26 = QSSHPNET.VarToQDBISignedNum(BfcmBfteAssignAdj(25), 5, 4)
                            .BfcmBfteAssignAdj_27 = QSSHPNET.VarToQDBISignedNum(BfcmBfteAssignAdj(26), 5, 4)
                            .BfcmBfteAssignAdj_28 = QSSHPNET.VarToQDBISignedNum(BfcmBfteAssignAdj(27), 5, 4)
                            .BfcmBfteAssignAdj_29 = QSSHPNET.VarToQDBISignedNum(BfcmBfteAssignAdj(28), 5, 4)
                            .BfcmBfteAssignAdj_30 = QSSHPNET.VarToQDBISignedNum(BfcmBfteAssignAdj(29), 5, 4)
                            ' This is the last array element read in this layout. With it, 222
                            ' fields are set, and only the audit id, date and time remain before
                            ' the record can be returned.
                            .BfcmBfteAssignAdj_31 = QSSHPNET.VarToQDBISignedNum(BfcmBfteAssignAdj(30), 5, 4)
                            ' This uses the same null guard as the district number, so Nothing
                            ' becomes eight spaces. The audit id is 8 wide in this layout and 4
                            ' wide in the HP branch. An id longer than the width is not cut by
                            ' PadRight and reaches the helper at full length.
                            If BfcmAuditId IsNot Nothing Then
                                ' An id of "AB" becomes "AB" followed by six spaces before
                                ' VBStrToHPStr receives it with the width 8. This layout writes
                                ' the audit id with the same string helper the Case Else branch
                                ' uses for its audit id; only the width passed differs.
                                .BfcmAuditId = QSSHPNET.VBStrToHPStr(BfcmAuditId.PadRight(8), 8)
                            Else
                                ' An empty audit id also arrives as eight spaces, because
                                ' "".PadRight(8) gives the same text, so an empty id and a missing
                                ' one encode alike.
                                .BfcmAuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                            End If
                            ' The date goes through the unsigned-number date helper here but
                            ' through the COMP date helper in the HP branch, so the same date is
                            ' encoded differently in each layout.
                            .BfcmAuditDate = QSSHPNET.VBDateToHPUnsignedNum(BfcmAuditDate)
                            ' The time is 8 digits with no decimals in both layouts. Here it goes
                            ' through the unsigned-number helper, while the HP branch uses
                            ' VarToCOMP.
                            .BfcmAuditTime = QSSHPNET.VarToHPUnsignedNum(BfcmAuditTime, 8, 0)
                        End With
                        ' The record text is taken from sQDBIInt only after every field above has
                        ' been assigned. A throw at any earlier step skips this return and goes to
                        ' the Catch.
                        Return sQDBIInt.AsString
                    Catch ex As Exception
                        ' The message box is modal and comes first, so the exception reaches the
                        ' caller only after the dialog has been closed.
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>D_BFTE_CTL_MONTH.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                        ' The original exception survives only as text in the message, with its
                        ' message and stack trace joined into one string. It is not passed as
                        ' InnerException, so callers cannot catch on its type and receive
                        ' ApplicationException whichever field failed.
                        Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>D_BFTE_CTL_MONTH.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    End Try
                ' Case Else is used rather than a named case, so any code that does not trim and
                ' upper-case to QDBI is built in this layout.
                Case Else
                    ' This Try mirrors the QDBI one. It covers all field assignments and the
                    ' Return of this layout, and its Catch reports any failure with the same
                    ' wording.
                    Try
                        ' The targets here are members of sHPInt, a different member from the
                        ' sQDBIInt used by the QDBI branch. A QDBI call never assigns to sHPInt,
                        ' and a call that takes this branch never assigns to sQDBIInt, so each
                        ' call fills only the member its own branch names.
                        With sHPInt
                            ' A district number of "5" is padded to "5" plus one space. One of
                            ' "123" stays at three characters, because PadRight(2) cannot shorten
                            ' it, and is handed whole to a helper told to use the width 2.
                            If BfcmDiNo IsNot Nothing Then
                                ' Here the district number is a plain 2-character string with no
                                ' InflateString step, where the QDBI layout uses 3 characters. A
                                ' null value becomes two spaces. PadRight(2) never shortens, so a
                                ' longer value reaches the helper whole.
                                .BfcmDiNo = QSSHPNET.VBStrToHPStr(BfcmDiNo.PadRight(2), 2)
                            Else
                                ' Two spaces stand in for a missing district number. An empty
                                ' string reaches the helper in the same form, because PadRight(2)
                                ' turns it into two spaces.
                                .BfcmDiNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' A year of "2024" passes through PadRight(2) unchanged and reaches
                            ' VBStrToHPStr as four characters with the width 2. The QDBI branch
                            ' hands the same "2024" to its year converter instead, so the same
                            ' source year produces different text in the two layouts.
                            If BfcmYrNo IsNot Nothing Then
                                ' The year is a plain 2-character string here, with no year
                                ' converter as in the QDBI layout. A null year becomes two spaces.
                                .BfcmYrNo = QSSHPNET.VBStrToHPStr(BfcmYrNo.PadRight(2), 2)
                            Else
                                ' A missing year and an empty one both become two spaces, so the
                                ' two cases give the same output.
                                .BfcmYrNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' These three numeric fields are the only ones that use the same
                            ' helper and the same width in both layouts. Every other field differs
                            ' between the branches in its encoder, its width or both.
                            .BfcmIdNo = QSSHPNET.VarToHPUnsignedNum(BfcmIdNo, 8, 0)
                            .BfcmMonth = QSSHPNET.VarToHPUnsignedNum(BfcmMonth, 2, 0)
                            ' The day count gets the same arguments, 2 and 0, as in the QDBI
                            ' branch. After this line the five scalar fields of sHPInt are set,
                            ' and the series follow.
                            .BfcmDays = QSSHPNET.VarToHPUnsignedNum(BfcmDays, 2, 0)
                            ' Each value goes through VarToCOMP with the same 5 and 4 used with
                            ' VarToQDBISignedNum in the QDBI branch. Only the encoder differs, so
                            ' the same input yields different text in each layout. The mapping is
                            ' unchanged: _n reads element n - 1, from index 0 up to index 30.
                            .BfcmBfteBudget_1 = QSSHPNET.VarToCOMP(BfcmBfteBudget(0), 5, 4)
                            ' As in the other branch, each element is passed as stored, with no
                            ' type check or conversion in this method. A Nothing array throws on
                            ' its first index, here at element 0, and the Catch below handles it.
                            .BfcmBfteBudget_2 = QSSHPNET.VarToCOMP(BfcmBfteBudget(1), 5, 4)
                            .BfcmBfteBudget_3 = QSSHPNET.VarToCOMP(BfcmBfteBudget(2), 5, 4)
                            .BfcmBfteBudget_4 = QSSHPNET.VarToCOMP(BfcmBfteBudget(3), 5, 4)
                            .BfcmBfteBudget_5 = QSSHPNET.VarToCOMP(BfcmBfteBudget(4), 5, 4)
                            .BfcmBfteBudget_6 = QSSHPNET.VarToCOMP(BfcmBfteBudget(5), 5, 4)
                            .BfcmBfteBudget_7 = QSSHPNET.VarToCOMP(BfcmBfteBudget(6), 5, 4)
                            .BfcmBfteBudget_8 = QSSHPNET.VarToCOMP(BfcmBfteBudget(7), 5, 4)
                            .BfcmBfteBudget_9 = QSSHPNET.VarToCOMP(BfcmBfteBudget(8), 5, 4)
                            .BfcmBfteBudget_10 = QSSHPNET.VarToCOMP(BfcmBfteBudget(9), 5, 4)
                            .BfcmBfteBudget_11 = QSSHPNET.VarToCOMP(BfcmBfteBudget(10), 5, 4)
                            .BfcmBfteBudget_12 = QSSHPNET.VarToCOMP(BfcmBfteBudget(11), 5, 4)
                            .BfcmBfteBudget_13 = QSSHPNET.VarToCOMP(BfcmBfteBudget(12), 5, 4)
                            .BfcmBfteBudget_14 = QSSHPNET.VarToCOMP(BfcmBfteBudget(13), 5, 4)
                            .BfcmBfteBudget_15 = QSSHPNET.VarToCOMP(BfcmBfteBudget(14), 5, 4)
                            .BfcmBfteBudget_16 = QSSHPNET.VarToCOMP(BfcmBfteBudget(15), 5, 4)
                            .BfcmBfteBudget_17 = QSSHPNET.VarToCOMP(BfcmBfteBudget(16), 5, 4)
                            .BfcmBfteBudget_18 = QSSHPNET.VarToCOMP(BfcmBfteBudget(17), 5, 4)
                            .BfcmBfteBudget_19 = QSSHPNET.VarToCOMP(BfcmBfteBudget(18), 5, 4)
                            .BfcmBfteBudget_20 = QSSHPNET.VarToCOMP(BfcmBfteBudget(19), 5, 4)
                            .BfcmBfteBudget_21 = QSSHPNET.VarToCOMP(BfcmBfteBudget(20), 5, 4)
                            .BfcmBfteBudget_22 = QSSHPNET.VarToCOMP(BfcmBfteBudget(21), 5, 4)
                            .BfcmBfteBudget_23 = QSSHPNET.VarToCOMP(BfcmBfteBudget(22), 5, 4)
                            .BfcmBfteBudget_24 = QSSHPNET.VarToCOMP(BfcmBfteBudget(23), 5, 4)
                            .BfcmBfteBudget_25 = QSSHPNET.VarToCOMP(BfcmBfteBudget(24), 5, 4)
                            .BfcmBfteBudget_26 = QSSHPNET.VarToCOMP(BfcmBfteBudget(25), 5, 4)
                            .BfcmBfteBudget_27 = QSSHPNET.VarToCOMP(BfcmBfteBudget(26), 5, 4)
                            .BfcmBfteBudget_28 = QSSHPNET.VarToCOMP(BfcmBfteBudget(27), 5, 4)
                            .BfcmBfteBudget_29 = QSSHPNET.VarToCOMP(BfcmBfteBudget(28), 5, 4)
                            .BfcmBfteBudget_30 = QSSHPNET.VarToCOMP(BfcmBfteBudget(29), 5, 4)
                            ' This reads index 30, the top of the budget series. An array with a
                            ' smaller upper bound fails here, after 35 fields of sHPInt have
                            ' already been set.
                            .BfcmBfteBudget_31 = QSSHPNET.VarToCOMP(BfcmBfteBudget(30), 5, 4)
                            ' The mapping is as in the QDBI branch: BfcmBftePos(0) fills _1 and
                            ' BfcmBftePos(30) fills _31.
                            .BfcmBftePos_1 = QSSHPNET.VarToCOMP(BfcmBftePos(0), 5, 4)
                            ' Both branches read the arrays in the same order and at the same
                            ' indices. A given missing or short array therefore stops the record
                            ' at the same field whichever layout is requested.
                            .BfcmBftePos_2 = QSSHPNET.VarToCOMP(BfcmBftePos(1), 5, 4)
                            .BfcmBftePos_3 = QSSHPNET.VarToCOMP(BfcmBftePos(2), 5, 4)
                            .BfcmBftePos_4 = QSSHPNET.VarToCOMP(BfcmBftePos(3), 5, 4)
                            .BfcmBftePos_5 = QSSHPNET.VarToCOMP(BfcmBftePos(4), 5, 4)
                            .BfcmBftePos_6 = QSSHPNET.VarToCOMP(BfcmBftePos(5), 5, 4)
                            .BfcmBftePos_7 = QSSHPNET.VarToCOMP(BfcmBftePos(6), 5, 4)
                            .BfcmBftePos_8 = QSSHPNET.VarToCOMP(BfcmBftePos(7), 5, 4)
                            .BfcmBftePos_9 = QSSHPNET.VarToCOMP(BfcmBftePos(8), 5, 4)
                            .BfcmBftePos_10 = QSSHPNET.VarToCOMP(BfcmBftePos(9), 5, 4)
                            .BfcmBftePos_11 = QSSHPNET.VarToCOMP(BfcmBftePos(10), 5, 4)
                            .BfcmBftePos_12 = QSSHPNET.VarToCOMP(BfcmBftePos(11), 5, 4)
                            .BfcmBftePos_13 = QSSHPNET.VarToCOMP(BfcmBftePos(12), 5, 4)
                            .BfcmBftePos_14 = QSSHPNET.VarToCOMP(BfcmBftePos(13), 5, 4)
                            .BfcmBftePos_15 = QSSHPNET.VarToCOMP(BfcmBftePos(14), 5, 4)
                            .BfcmBftePos_16 = QSSHPNET.VarToCOMP(BfcmBftePos(15), 5, 4)
                            .BfcmBftePos_17 = QSSHPNET.VarToCOMP(BfcmBftePos(16), 5, 4)
                            .BfcmBftePos_18 = QSSHPNET.VarToCOMP(BfcmBftePos(17), 5, 4)
                            .BfcmBftePos_19 = QSSHPNET.VarToCOMP(BfcmBftePos(18), 5, 4)
                            .BfcmBftePos_20 = QSSHPNET.VarToCOMP(BfcmBftePos(19), 5, 4)
                            .BfcmBftePos_21 = QSSHPNET.VarToCOMP(BfcmBftePos(20), 5, 4)
                            .BfcmBftePos_22 = QSSHPNET.VarToCOMP(BfcmBftePos(21), 5, 4)
                            .BfcmBftePos_23 = QSSHPNET.VarToCOMP(BfcmBftePos(22), 5, 4)
                            .BfcmBftePos_24 = QSSHPNET.VarToCOMP(BfcmBftePos(23), 5, 4)
                            .BfcmBftePos_25 = QSSHPNET.VarToCOMP(BfcmBftePos(24), 5, 4)
                            .BfcmBftePos_26 = QSSHPNET.VarToCOMP(BfcmBftePos(25), 5, 4)
                            .BfcmBftePos_27 = QSSHPNET.VarToCOMP(BfcmBftePos(26), 5, 4)
                            .BfcmBftePos_28 = QSSHPNET.VarToCOMP(BfcmBftePos(27), 5, 4)
                            .BfcmBftePos_29 = QSSHPNET.VarToCOMP(BfcmBftePos(28), 5, 4)
                            .BfcmBftePos_30 = QSSHPNET.VarToCOMP(BfcmBftePos(29), 5, 4)
                            .BfcmBftePos_31 = QSSHPNET.VarToCOMP(BfcmBftePos(30), 5, 4)
                            ' The position adjustment series follows the same pattern with
                            ' VarToCOMP and the arguments 5 and 4, with BfcmBftePosAdj(0) filling
                            ' _1 and BfcmBftePosAdj(30) filling _31. Before this line, 67 fields
                            ' of sHPInt have been set.
                            .BfcmBftePosAdj_1 = QSSHPNET.VarToCOMP(BfcmBftePosAdj(0), 5, 4)
                            .BfcmBftePosAdj_2 = QSSHPNET.VarToCOMP(BfcmBftePosAdj(1), 5, 4)
                            .BfcmBftePosAdj_3 = QSSHPNET.VarToCOMP(BfcmBftePosAdj(2), 5, 4)
                            .BfcmBftePosAdj_4 = QSSHPNET.VarToCOMP(BfcmBftePosAdj(3), 5, 4)
                            .BfcmBftePosAdj_5 = QSSHPNET.VarToCOMP(BfcmBftePosAdj(4), 5, 4)
                            .BfcmBftePosAdj_6 = QSSHPNET.VarToCOMP(BfcmBftePosAdj(5), 5, 4)
                            .BfcmBftePosAdj_7 = QSSHPNET.VarToCOMP(BfcmBftePosAdj(6), 5, 4)
                            .BfcmBftePosAdj_8 = QSSHPNET.VarToCOMP(BfcmBftePosAdj(7), 5, 4)
                            .BfcmBftePosAdj_9 = QSSHPNET.VarToCOMP(BfcmBftePosAdj(8), 5, 4)
                            .BfcmBftePosAdj_10 = QSSHPNET.VarToCOMP(BfcmBftePosAdj(9), 5, 4)
                            .BfcmBftePosAdj_11 = QSSHPNET.VarToCOMP(BfcmBftePosAdj(10), 5, 4)
                            .BfcmBftePosAdj_12 = QSSHPNET.VarToCOMP(BfcmBftePosAdj(11), 5, 4)
                            .BfcmBftePosAdj_13 = QSSHPNET.VarToCOMP(BfcmBftePosAdj(12), 5, 4)
                            .BfcmBftePosAdj_14 = QSSHPNET.VarToCOMP(BfcmBftePosAdj(13), 5, 4)
                            .BfcmBftePosAdj_15 = QSSHPNET.VarToCOMP(BfcmBftePosAdj(14), 5, 4)
                            ' Midway through the series, _16 reads BfcmBftePosAdj(15). Editing any
                            ' line here means keeping the suffix and the index one apart, as on
                            ' every other line of both branches.
                            .BfcmBftePosAdj_16 = QSSHPNET.VarToCOMP(BfcmBftePosAdj(15), 5, 4)
                            .BfcmBftePosAdj_17 = QSSHPNET.VarToCOMP(BfcmBftePosAdj(16), 5, 4)
                            .BfcmBftePosAdj_18 = QSSHPNET.VarToCOMP(BfcmBftePosAdj(17), 5, 4)
                            .BfcmBftePosAdj_19 = QSSHPNET.VarToCOMP(BfcmBftePosAdj(18), 5, 4)
                            .BfcmBftePosAdj_20 = QSSHPNET.VarToCOMP(BfcmBftePosAdj(19), 5, 4)
                            .BfcmBftePosAdj_21 = QSSHPNET.VarToCOMP(BfcmBftePosAdj(20), 5, 4)
                            .BfcmBftePosAdj_22 = QSSHPNET.VarToCOMP(BfcmBftePosAdj(21), 5, 4)
                            .BfcmBftePosAdj_23 = QSSHPNET.VarToCOMP(BfcmBftePosAdj(22), 5, 4)
                            .BfcmBftePosAdj_24 = QSSHPNET.VarToCOMP(BfcmBftePosAdj(23), 5, 4)
                            .BfcmBftePosAdj_25 = QSSHPNET.VarToCOMP(BfcmBftePosAdj(24), 5, 4)
                            .BfcmBftePosAdj_26 = QSSHPNET.VarToCOMP(BfcmBftePosAdj(25), 5, 4)
                            .BfcmBftePosAdj_27 = QSSHPNET.VarToCOMP(BfcmBftePosAdj(26), 5, 4)
                            .BfcmBftePosAdj_28 = QSSHPNET.VarToCOMP(BfcmBftePosAdj(27), 5, 4)
                            .BfcmBftePosAdj_29 = QSSHPNET.VarToCOMP(BfcmBftePosAdj(28), 5, 4)
                            .BfcmBftePosAdj_30 = QSSHPNET.VarToCOMP(BfcmBftePosAdj(29), 5, 4)
                            .BfcmBftePosAdj_31 = QSSHPNET.VarToCOMP(BfcmBftePosAdj(30), 5, 4)
                            ' The position release series starts with BfcmBftePosRel(0) filling _1
                            ' and runs through BfcmBftePosRel(30) into _31. It is reached only if
                            ' the three arrays before it were all long enough and non-null.
                            .BfcmBftePosRel_1 = QSSHPNET.VarToCOMP(BfcmBftePosRel(0), 5, 4)
                            .BfcmBftePosRel_2 = QSSHPNET.VarToCOMP(BfcmBftePosRel(1), 5, 4)
                            .BfcmBftePosRel_3 = QSSHPNET.VarToCOMP(BfcmBftePosRel(2), 5, 4)
                            .BfcmBftePosRel_4 = QSSHPNET.VarToCOMP(BfcmBftePosRel(3), 5, 4)
                            .BfcmBftePosRel_5 = QSSHPNET.VarToCOMP(BfcmBftePosRel(4), 5, 4)
                            .BfcmBftePosRel_6 = QSSHPNET.VarToCOMP(BfcmBftePosRel(5), 5, 4)
                            .BfcmBftePosRel_7 = QSSHPNET.VarToCOMP(BfcmBftePosRel(6), 5, 4)
                            .BfcmBftePosRel_8 = QSSHPNET.VarToCOMP(BfcmBftePosRel(7), 5, 4)
                            .BfcmBftePosRel_9 = QSSHPNET.VarToCOMP(BfcmBftePosRel(8), 5, 4)
                            .BfcmBftePosRel_10 = QSSHPNET.VarToCOMP(BfcmBftePosRel(9), 5, 4)
                            .BfcmBftePosRel_11 = QSSHPNET.VarToCOMP(BfcmBftePosRel(10), 5, 4)
                            .BfcmBftePosRel_12 = QSSHPNET.VarToCOMP(BfcmBftePosRel(11), 5, 4)
                            .BfcmBftePosRel_13 = QSSHPNET.VarToCOMP(BfcmBftePosRel(12), 5, 4)
                            .BfcmBftePosRel_14 = QSSHPNET.VarToCOMP(BfcmBftePosRel(13), 5, 4)
                            .BfcmBftePosRel_15 = QSSHPNET.VarToCOMP(BfcmBftePosRel(14), 5, 4)
                            .BfcmBftePosRel_16 = QSSHPNET.VarToCOMP(BfcmBftePosRel(15), 5, 4)
                            .BfcmBftePosRel_17 = QSSHPNET.VarToCOMP(BfcmBftePosRel(16), 5, 4)
                            .BfcmBftePosRel_18 = QSSHPNET.VarToCOMP(BfcmBftePosRel(17), 5, 4)
                            .BfcmBftePosRel_19 = QSSHPNET.VarToCOMP(BfcmBftePosRel(18), 5, 4)
                            .BfcmBftePosRel_20 = QSSHPNET.VarToCOMP(BfcmBftePosRel(19), 5, 4)
                            .BfcmBftePosRel_21 = QSSHPNET.VarToCOMP(BfcmBftePosRel(20), 5, 4)
                            .BfcmBftePosRel_22 = QSSHPNET.VarToCOMP(BfcmBftePosRel(21), 5, 4)
                            .BfcmBftePosRel_23 = QSSHPNET.VarToCOMP(BfcmBftePosRel(22), 5, 4)
                            .BfcmBftePosRel_24 = QSSHPNET.VarToCOMP(BfcmBftePosRel(23), 5, 4)
                            .BfcmBftePosRel_25 = QSSHPNET.VarToCOMP(BfcmBftePosRel(24), 5, 4)
                            .BfcmBftePosRel_26 = QSSHPNET.VarToCOMP(BfcmBftePosRel(25), 5, 4)
                            .BfcmBftePosRel_27 = QSSHPNET.VarToCOMP(BfcmBftePosRel(26), 5, 4)
                            .BfcmBftePosRel_28 = QSSHPNET.VarToCOMP(BfcmBftePosRel(27), 5, 4)
                            .BfcmBftePosRel_29 = QSSHPNET.VarToCOMP(BfcmBftePosRel(28), 5, 4)
                            .BfcmBftePosRel_30 = QSSHPNET.VarToCOMP(BfcmBftePosRel(29), 5, 4)
                            ' After this line, 129 fields of sHPInt are set: 5 scalar fields plus
                            ' four series of 31.
                            .BfcmBftePosRel_31 = QSSHPNET.VarToCOMP(BfcmBftePosRel(30), 5, 4)
                            ' The assignment series is next, with BfcmBfteAssign(0) through
                            ' BfcmBfteAssign(30) filling _1 through _31. It uses the same
                            ' VarToCOMP call and the same 5 and 4 as the series above.
                            .BfcmBfteAssign_1 = QSSHPNET.VarToCOMP(BfcmBfteAssign(0), 5, 4)
                            .BfcmBfteAssign_2 = QSSHPNET.VarToCOMP(BfcmBfteAssign(1), 5, 4)
                            .BfcmBfteAssign_3 = QSSHPNET.VarToCOMP(BfcmBfteAssign(2), 5, 4)
                            .BfcmBfteAssign_4 = QSSHPNET.VarToCOMP(BfcmBfteAssign(3), 5, 4)
                            .BfcmBfteAssign_5 = QSSHPNET.VarToCOMP(BfcmBfteAssign(4), 5, 4)
                            .BfcmBfteAssign_6 = QSSHPNET.VarToCOMP(BfcmBfteAssign(5), 5, 4)
                            .BfcmBfteAssign_7 = QSSHPNET.VarToCOMP(BfcmBfteAssign(6), 5, 4)
                            .BfcmBfteAssign_8 = QSSHPNET.VarToCOMP(BfcmBfteAssign(7), 5, 4)
                            .BfcmBfteAssign_9 = QSSHPNET.VarToCOMP(BfcmBfteAssign(8), 5, 4)
                            .BfcmBfteAssign_10 = QSSHPNET.VarToCOMP(BfcmBfteAssign(9), 5, 4)
                            .BfcmBfteAssign_11 = QSSHPNET.VarToCOMP(BfcmBfteAssign(10), 5, 4)
                            .BfcmBfteAssign_12 = QSSHPNET.VarToCOMP(BfcmBfteAssign(11), 5, 4)
                            .BfcmBfteAssign_13 = QSSHPNET.VarToCOMP(BfcmBfteAssign(12), 5, 4)
                            .BfcmBfteAssign_14 = QSSHPNET.VarToCOMP(BfcmBfteAssign(13), 5, 4)
                            .BfcmBfteAssign_15 = QSSHPNET.VarToCOMP(BfcmBfteAssign(14), 5, 4)
                            .BfcmBfteAssign_16 = QSSHPNET.VarToCOMP(BfcmBfteAssign(15), 5, 4)
                            .BfcmBfteAssign_17 = QSSHPNET.VarToCOMP(BfcmBfteAssign(16), 5, 4)
                            .BfcmBfteAssign_18 = QSSHPNET.VarToCOMP(BfcmBfteAssign(17), 5, 4)
                            .BfcmBfteAssign_19 = QSSHPNET.VarToCOMP(BfcmBfteAssign(18), 5, 4)
                            .BfcmBfteAssign_20 = QSSHPNET.VarToCOMP(BfcmBfteAssign(19), 5, 4)
                            .BfcmBfteAssign_21 = QSSHPNET.VarToCOMP(BfcmBfteAssign(20), 5, 4)
                            .BfcmBfteAssign_22 = QSSHPNET.VarToCOMP(BfcmBfteAssign(21), 5, 4)
                            .BfcmBfteAssign_23 = QSSHPNET.VarToCOMP(BfcmBfteAssign(22), 5, 4)
                            .BfcmBfteAssign_24 = QSSHPNET.VarToCOMP(BfcmBfteAssign(23), 5, 4)
                            .BfcmBfteAssign_25 = QSSHPNET.VarToCOMP(BfcmBfteAssign(24), 5, 4)
                            .BfcmBfteAssign_26 = QSSHPNET.VarToCOMP(BfcmBfteAssign(25), 5, 4)
                            .BfcmBfteAssign_27 = QSSHPNET.VarToCOMP(BfcmBfteAssign(26), 5, 4)
                            .BfcmBfteAssign_28 = QSSHPNET.VarToCOMP(BfcmBfteAssign(27), 5, 4)
                            .BfcmBfteAssign_29 = QSSHPNET.VarToCOMP(BfcmBfteAssign(28), 5, 4)
                            .BfcmBfteAssign_30 = QSSHPNET.VarToCOMP(BfcmBfteAssign(29), 5, 4)
                            ' The assignment series ends at index 30. At this point 160 fields are
                            ' set, and only one more series and the three audit fields remain.
                            .BfcmBfteAssign_31 = QSSHPNET.VarToCOMP(BfcmBfteAssign(30), 5, 4)
                            ' This is the last series in this layout. Together with the six before
                            ' it, it makes 217 values, all encoded with 5 and 4.
                            .BfcmBfteAssignAdj_1 = QSSHPNET.VarToCOMP(BfcmBfteAssignAdj(0), 5, 4)
                            .BfcmBfteAssignAdj_2 = QSSHPNET.VarToCOMP(BfcmBfteAssignAdj(1), 5, 4)
                            .BfcmBfteAssignAdj_3 = QSSHPNET.VarToCOMP(BfcmBfteAssignAdj(2), 5, 4)
                            .BfcmBfteAssignAdj_4 = QSSHPNET.VarToCOMP(BfcmBfteAssignAdj(3), 5, 4)
                            .BfcmBfteAssignAdj_5 = QSSHPNET.VarToCOMP(BfcmBfteAssignAdj(4), 5, 4)
                            .BfcmBfteAssignAdj_6 = QSSHPNET.VarToCOMP(BfcmBfteAssignAdj(5), 5, 4)
                            .BfcmBfteAssignAdj_7 = QSSHPNET.VarToCOMP(BfcmBfteAssignAdj(6), 5, 4)
                            .BfcmBfteAssignAdj_8 = QSSHPNET.VarToCOMP(BfcmBfteAssignAdj(7), 5, 4)
                            .BfcmBfteAssignAdj_9 = QSSHPNET.VarToCOMP(BfcmBfteAssignAdj(8), 5, 4)
                            .BfcmBfteAssignAdj_10 = QSSHPNET.VarToCOMP(BfcmBfteAssignAdj(9), 5, 4)
                            .BfcmBfteAssignAdj_11 = QSSHPNET.VarToCOMP(BfcmBfteAssignAdj(10), 5, 4)
                            .BfcmBfteAssignAdj_12 = QSSHPNET.VarToCOMP(BfcmBfteAssignAdj(11), 5, 4)
                            .BfcmBfteAssignAdj_13 = QSSHPNET.VarToCOMP(BfcmBfteAssignAdj(12), 5, 4)
                            .BfcmBfteAssignAdj_14 = QSSHPNET.VarToCOMP(BfcmBfteAssignAdj(13), 5, 4)
                            .BfcmBfteAssignAdj_15 = QSSHPNET.VarToCOMP(BfcmBfteAssignAdj(14), 5, 4)
                            .BfcmBfteAssignAdj_16 = QSSHPNET.VarToCOMP(BfcmBfteAssignAdj(15), 5, 4)
                            .BfcmBfteAssignAdj_17 = QSSHPNET.VarToCOMP(BfcmBfteAssignAdj(16), 5, 4)
                            .BfcmBfteAssignAdj_18 = QSSHPNET.VarToCOMP(BfcmBfteAssignAdj(17), 5, 4)
                            .BfcmBfteAssignAdj_19 = QSSHPNET.VarToCOMP(BfcmBfteAssignAdj(18), 5, 4)
                            .BfcmBfteAssignAdj_20 = QSSHPNET.VarToCOMP(BfcmBfteAssignAdj(19), 5, 4)
                            .BfcmBfteAssignAdj_21 = QSSHPNET.VarToCOMP(BfcmBfteAssignAdj(20), 5, 4)
                            .BfcmBfteAssignAdj_22 = QSSHPNET.VarToCOMP(BfcmBfteAssignAdj(21), 5, 4)
                            .BfcmBfteAssignAdj_23 = QSSHPNET.VarToCOMP(BfcmBfteAssignAdj(22), 5, 4)
                            .BfcmBfteAssignAdj_24 = QSSHPNET.VarToCOMP(BfcmBfteAssignAdj(23), 5, 4)
                            .BfcmBfteAssignAdj_25 = QSSHPNET.VarToCOMP(BfcmBfteAssignAdj(24), 5, 4)
                            .BfcmBfteAssignAdj_26 = QSSHPNET.VarToCOMP(BfcmBfteAssignAdj(25), 5, 4)
                            .BfcmBfteAssignAdj_27 = QSSHPNET.VarToCOMP(BfcmBfteAssignAdj(26), 5, 4)
                            .BfcmBfteAssignAdj_28 = QSSHPNET.VarToCOMP(BfcmBfteAssignAdj(27), 5, 4)
                            .BfcmBfteAssignAdj_29 = QSSHPNET.VarToCOMP(BfcmBfteAssignAdj(28), 5, 4)
                            .BfcmBfteAssignAdj_30 = QSSHPNET.VarToCOMP(BfcmBfteAssignAdj(29), 5, 4)
                            ' This is the final array element read in this layout. After it, 222
                            ' of the 225 fields of sHPInt are set; the audit id, date and time
                            ' complete the record.
                            .BfcmBfteAssignAdj_31 = QSSHPNET.VarToCOMP(BfcmBfteAssignAdj(30), 5, 4)
                            ' An id such as "AB12X" is longer than the width 4 and keeps all five
                            ' characters through PadRight(4), so the helper receives it whole. The
                            ' QDBI layout pads the same id to eight characters instead.
                            If BfcmAuditId IsNot Nothing Then
                                ' The audit id is 4 wide here, against 8 in the QDBI layout. A
                                ' null id is written as four spaces, and PadRight(4) leaves a
                                ' longer id untouched.
                                .BfcmAuditId = QSSHPNET.VBStrToHPStr(BfcmAuditId.PadRight(4), 4)
                            Else
                                ' A missing audit id and an empty one both reach the helper as
                                ' four spaces, so they are indistinguishable in the output.
                                .BfcmAuditId = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If
                            ' This uses the COMP date helper, unlike the unsigned-number date
                            ' helper of the QDBI branch.
                            .BfcmAuditDate = QSSHPNET.VBDateToCOMP(BfcmAuditDate)
                            ' The arguments 8 and 0 match the QDBI branch; only the encoder is
                            ' different.
                            .BfcmAuditTime = QSSHPNET.VarToCOMP(BfcmAuditTime, 8, 0)
                        End With
                        ' This is reached only when every field of sHPInt has been assigned
                        ' without error. Otherwise the Catch below reports the failure and raises.
                        Return sHPInt.AsString
                    Catch ex As Exception
                        ' The same message string is built twice, once for the dialog and once for
                        ' the exception, and again in the QDBI branch. Any change to its wording
                        ' must be made in all four places if the dialog and the exception text are
                        ' to keep matching across both layouts.
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>D_BFTE_CTL_MONTH.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                        ' The text is identical to the QDBI branch's, so neither the dialog nor
                        ' the raised exception shows which layout was being built when the failure
                        ' happened.
                        Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>D_BFTE_CTL_MONTH.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    End Try
            End Select
        End Function

    End Structure
End Class
