' Converts one fixed-layout record string into a D_BUD_WARN value. The DataFormatString argument
' chooses between two source layouts. The string is first passed to a layout member's own
' FromString: sQDBIInt for "QDBI", sHPInt for anything else. That member's character-array fields
' are then copied one by one into a new value through QSSHPNET conversion helpers. Both layouts
' fill the same members: DiNo, EffThruDate, SeqNo, and 24 entries each of BegObNo, EndObNo,
' WarnLvl1, WarnLvl2 and WarnLvl3. Text and date fields use the same helpers in both layouts
' except DiNo, while the warning levels use a different numeric converter per layout, and any
' failure is shown in a message box and rethrown as an ApplicationException.
Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase
Partial Public Class GLDSYS

	Partial Public Structure D_BUD_WARN
		Implements IMasterfileRetriever
        ''' <summary>
        ''' Parses str according to DataFormatString and returns a new D_BUD_WARN built in tmp. None
        ''' of the D_BUD_WARN fields of the instance it is called on are written here, though the
        ''' layout member used for parsing is overwritten. A failure never yields a partially filled
        ''' result, because the only Return sits at the end of the Try and the Catch always throws.
        ''' </summary>
        Public Function FromString(str As String, DataFormatString As String) As D_BUD_WARN

            ' The Try covers the layout parse and every field conversion. A failure in the layout
            ' FromString, in any QSSHPNET helper, in CDbl or in an array index therefore ends in
            ' the same Catch handler.
            Try
                ' tmp starts from the one-argument constructor, here passed Nothing. The indexed
                ' assignments below need that constructor to have allocated BegObNo, EndObNo and
                ' the three WarnLvl arrays with at least 24 slots each (indices 0 to 23). An array
                ' left as Nothing or shorter would raise inside the Try and end in the Catch.
                Dim tmp As New D_BUD_WARN(Nothing)

                ' UCase then Trim normalise the selector, so " qdbi" and "QDBI " both match the
                ' first case. Nothing or an empty string can never equal "QDBI", so it falls to
                ' Case Else and the record is read with the sHPInt layout.
                Select Case Trim(UCase(DataFormatString))
                    ' QDBI layout: the record is split by sQDBIInt's fields, and its warning
                    ' levels go through QDBISignedNumToVar plus CDbl rather than COMPToVar.
                    Case "QDBI"
                        ' The parse result is assigned back to sQDBIInt, which is not a local, so
                        ' the split record stays in that member after the call and is replaced on
                        ' the next QDBI call. Every read below takes its field from this freshly
                        ' assigned value, so this line must run before all of them.
                        sQDBIInt = sQDBIInt.FromString(str)
                        ' Each layout field is a character array that New String turns into a
                        ' String before conversion. DiNo is the one text field handled differently
                        ' between layouts: here it goes through DeflateString with the arguments
                        ' 2, "0" and True. The other layout, and all other text fields in this
                        ' branch, use HPStrToVBStr.
                        tmp.DiNo = QSSHPNET.DeflateString(New String(sQDBIInt.DiNo), 2, "0", True)
                        ' EffThruDate is converted by HPStrToVBDate in both layouts, so date
                        ' handling does not depend on the selected format.
                        tmp.EffThruDate = QSSHPNET.HPStrToVBDate(New String(sQDBIInt.EffThruDate))
                        ' SeqNo stays text through HPStrToVBStr, exactly as in the other layout.
                        tmp.SeqNo = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.SeqNo))
                        ' The layout exposes 24 separately named fields per group, numbered from
                        ' 1, while the arrays are indexed from 0. Field _n therefore lands in
                        ' index n - 1: BegObNo_1 goes to BegObNo(0) and BegObNo_24 to BegObNo(23).
                        ' Keeping that offset of one is what lets both layouts fill the same
                        ' slots.
                        tmp.BegObNo(0) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BegObNo_1))
                        tmp.BegObNo(1) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BegObNo_2))
                        tmp.BegObNo(2) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BegObNo_3))
                        tmp.BegObNo(3) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BegObNo_4))
                        tmp.BegObNo(4) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BegObNo_5))
                        tmp.BegObNo(5) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BegObNo_6))
                        tmp.BegObNo(6) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BegObNo_7))
                        tmp.BegObNo(7) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BegObNo_8))
                        tmp.BegObNo(8) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BegObNo_9))
                        ' Fields numbered ten and above follow the same rule, so BegObNo_10 fills
                        ' index 9. Each of the 24 BegObNo indices is written exactly once in this
                        ' branch.
                        tmp.BegObNo(9) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BegObNo_10))
                        tmp.BegObNo(10) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BegObNo_11))
                        tmp.BegObNo(11) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BegObNo_12))
                        tmp.BegObNo(12) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BegObNo_13))
                        tmp.BegObNo(13) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BegObNo_14))
                        tmp.BegObNo(14) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BegObNo_15))
                        tmp.BegObNo(15) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BegObNo_16))
                        tmp.BegObNo(16) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BegObNo_17))
                        tmp.BegObNo(17) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BegObNo_18))
                        tmp.BegObNo(18) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BegObNo_19))
                        tmp.BegObNo(19) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BegObNo_20))
                        tmp.BegObNo(20) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BegObNo_21))
                        tmp.BegObNo(21) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BegObNo_22))
                        tmp.BegObNo(22) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BegObNo_23))
                        tmp.BegObNo(23) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BegObNo_24))
                        ' EndObNo lines up with BegObNo slot for slot: EndObNo_n fills EndObNo(n -
                        ' 1), so BegObNo(k) and EndObNo(k) come from fields with the same number.
                        ' Both stay strings, and nothing here compares a beginning value with its
                        ' end value.
                        tmp.EndObNo(0) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EndObNo_1))
                        tmp.EndObNo(1) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EndObNo_2))
                        tmp.EndObNo(2) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EndObNo_3))
                        tmp.EndObNo(3) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EndObNo_4))
                        tmp.EndObNo(4) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EndObNo_5))
                        tmp.EndObNo(5) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EndObNo_6))
                        tmp.EndObNo(6) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EndObNo_7))
                        tmp.EndObNo(7) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EndObNo_8))
                        tmp.EndObNo(8) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EndObNo_9))
                        tmp.EndObNo(9) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EndObNo_10))
                        tmp.EndObNo(10) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EndObNo_11))
                        tmp.EndObNo(11) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EndObNo_12))
                        tmp.EndObNo(12) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EndObNo_13))
                        tmp.EndObNo(13) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EndObNo_14))
                        tmp.EndObNo(14) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EndObNo_15))
                        tmp.EndObNo(15) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EndObNo_16))
                        tmp.EndObNo(16) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EndObNo_17))
                        tmp.EndObNo(17) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EndObNo_18))
                        tmp.EndObNo(18) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EndObNo_19))
                        tmp.EndObNo(19) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EndObNo_20))
                        tmp.EndObNo(20) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EndObNo_21))
                        tmp.EndObNo(21) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EndObNo_22))
                        tmp.EndObNo(22) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EndObNo_23))
                        tmp.EndObNo(23) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EndObNo_24))
                        ' QDBISignedNumToVar receives the field text and 2, and CDbl converts its
                        ' result, so WarnLvl1(k) holds a Double. A result CDbl cannot convert
                        ' raises InvalidCastException, which the Catch reports. WarnLvl1_1 through
                        ' WarnLvl1_24 fill indices 0 through 23.
                        tmp.WarnLvl1(0) = CDbl(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.WarnLvl1_1), 2))
                        tmp.WarnLvl1(1) = CDbl(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.WarnLvl1_2), 2))
                        tmp.WarnLvl1(2) = CDbl(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.WarnLvl1_3), 2))
                        tmp.WarnLvl1(3) = CDbl(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.WarnLvl1_4), 2))
                        tmp.WarnLvl1(4) = CDbl(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.WarnLvl1_5), 2))
                        tmp.WarnLvl1(5) = CDbl(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.WarnLvl1_6), 2))
                        tmp.WarnLvl1(6) = CDbl(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.WarnLvl1_7), 2))
                        tmp.WarnLvl1(7) = CDbl(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.WarnLvl1_8), 2))
                        tmp.WarnLvl1(8) = CDbl(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.WarnLvl1_9), 2))
                        tmp.WarnLvl1(9) = CDbl(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.WarnLvl1_10), 2))
                        tmp.WarnLvl1(10) = CDbl(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.WarnLvl1_11), 2))
                        tmp.WarnLvl1(11) = CDbl(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.WarnLvl1_12), 2))
                        tmp.WarnLvl1(12) = CDbl(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.WarnLvl1_13), 2))
                        tmp.WarnLvl1(13) = CDbl(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.WarnLvl1_14), 2))
                        tmp.WarnLvl1(14) = CDbl(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.WarnLvl1_15), 2))
                        tmp.WarnLvl1(15) = CDbl(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.WarnLvl1_16), 2))
                        tmp.WarnLvl1(16) = CDbl(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.WarnLvl1_17), 2))
                        tmp.WarnLvl1(17) = CDbl(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.WarnLvl1_18), 2))
                        tmp.WarnLvl1(18) = CDbl(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.WarnLvl1_19), 2))
                        tmp.WarnLvl1(19) = CDbl(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.WarnLvl1_20), 2))
                        tmp.WarnLvl1(20) = CDbl(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.WarnLvl1_21), 2))
                        tmp.WarnLvl1(21) = CDbl(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.WarnLvl1_22), 2))
                        tmp.WarnLvl1(22) = CDbl(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.WarnLvl1_23), 2))
                        tmp.WarnLvl1(23) = CDbl(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.WarnLvl1_24), 2))
                        ' WarnLvl2 repeats the WarnLvl1 pattern with the same converter and the
                        ' same second argument of 2, mapping WarnLvl2_n to WarnLvl2(n - 1).
                        tmp.WarnLvl2(0) = CDbl(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.WarnLvl2_1), 2))
                        tmp.WarnLvl2(1) = CDbl(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.WarnLvl2_2), 2))
                        tmp.WarnLvl2(2) = CDbl(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.WarnLvl2_3), 2))
                        tmp.WarnLvl2(3) = CDbl(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.WarnLvl2_4), 2))
                        tmp.WarnLvl2(4) = CDbl(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.WarnLvl2_5), 2))
                        tmp.WarnLvl2(5) = CDbl(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.WarnLvl2_6), 2))
                        tmp.WarnLvl2(6) = CDbl(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.WarnLvl2_7), 2))
                        tmp.WarnLvl2(7) = CDbl(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.WarnLvl2_8), 2))
                        tmp.WarnLvl2(8) = CDbl(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.WarnLvl2_9), 2))
                        tmp.WarnLvl2(9) = CDbl(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.WarnLvl2_10), 2))
                        tmp.WarnLvl2(10) = CDbl(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.WarnLvl2_11), 2))
                        tmp.WarnLvl2(11) = CDbl(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.WarnLvl2_12), 2))
                        tmp.WarnLvl2(12) = CDbl(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.WarnLvl2_13), 2))
                        tmp.WarnLvl2(13) = CDbl(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.WarnLvl2_14), 2))
                        tmp.WarnLvl2(14) = CDbl(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.WarnLvl2_15), 2))
                        tmp.WarnLvl2(15) = CDbl(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.WarnLvl2_16), 2))
                        tmp.WarnLvl2(16) = CDbl(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.WarnLvl2_17), 2))
                        tmp.WarnLvl2(17) = CDbl(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.WarnLvl2_18), 2))
                        tmp.WarnLvl2(18) = CDbl(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.WarnLvl2_19), 2))
                        tmp.WarnLvl2(19) = CDbl(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.WarnLvl2_20), 2))
                        tmp.WarnLvl2(20) = CDbl(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.WarnLvl2_21), 2))
                        tmp.WarnLvl2(21) = CDbl(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.WarnLvl2_22), 2))
                        tmp.WarnLvl2(22) = CDbl(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.WarnLvl2_23), 2))
                        tmp.WarnLvl2(23) = CDbl(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.WarnLvl2_24), 2))
                        ' WarnLvl3 is the last group of this branch. After WarnLvl3(23) every
                        ' member this case sets has been filled, and control leaves the Select to
                        ' return tmp.
                        tmp.WarnLvl3(0) = CDbl(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.WarnLvl3_1), 2))
                        tmp.WarnLvl3(1) = CDbl(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.WarnLvl3_2), 2))
                        tmp.WarnLvl3(2) = CDbl(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.WarnLvl3_3), 2))
                        tmp.WarnLvl3(3) = CDbl(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.WarnLvl3_4), 2))
                        tmp.WarnLvl3(4) = CDbl(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.WarnLvl3_5), 2))
                        tmp.WarnLvl3(5) = CDbl(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.WarnLvl3_6), 2))
                        tmp.WarnLvl3(6) = CDbl(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.WarnLvl3_7), 2))
                        tmp.WarnLvl3(7) = CDbl(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.WarnLvl3_8), 2))
                        tmp.WarnLvl3(8) = CDbl(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.WarnLvl3_9), 2))
                        tmp.WarnLvl3(9) = CDbl(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.WarnLvl3_10), 2))
                        tmp.WarnLvl3(10) = CDbl(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.WarnLvl3_11), 2))
                        tmp.WarnLvl3(11) = CDbl(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.WarnLvl3_12), 2))
                        tmp.WarnLvl3(12) = CDbl(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.WarnLvl3_13), 2))
                        tmp.WarnLvl3(13) = CDbl(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.WarnLvl3_14), 2))
                        tmp.WarnLvl3(14) = CDbl(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.WarnLvl3_15), 2))
                        tmp.WarnLvl3(15) = CDbl(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.WarnLvl3_16), 2))
                        tmp.WarnLvl3(16) = CDbl(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.WarnLvl3_17), 2))
                        tmp.WarnLvl3(17) = CDbl(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.WarnLvl3_18), 2))
                        tmp.WarnLvl3(18) = CDbl(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.WarnLvl3_19), 2))
                        tmp.WarnLvl3(19) = CDbl(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.WarnLvl3_20), 2))
                        tmp.WarnLvl3(20) = CDbl(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.WarnLvl3_21), 2))
                        tmp.WarnLvl3(21) = CDbl(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.WarnLvl3_22), 2))
                        tmp.WarnLvl3(22) = CDbl(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.WarnLvl3_23), 2))
                        tmp.WarnLvl3(23) = CDbl(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.WarnLvl3_24), 2))
                    ' Case Else is reached for every selector except QDBI. A misspelled or unknown
                    ' format name is therefore not rejected; the record is simply parsed with the
                    ' sHPInt layout.
                    Case Else
                        ' As with sQDBIInt above, the parse result is stored back into sHPInt,
                        ' outside the method's locals, and replaced on each non-QDBI call; the
                        ' reads below must follow this assignment. The two layout members are
                        ' separate, so a QDBI call leaves sHPInt untouched and the reverse.
                        sHPInt = sHPInt.FromString(str)
                        ' Here DiNo uses plain HPStrToVBStr, like SeqNo, without the DeflateString
                        ' call and its 2, "0", True arguments that the QDBI branch applies.
                        tmp.DiNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.DiNo))
                        ' EffThruDate and SeqNo use the same helpers as in the QDBI branch, so
                        ' only DiNo and the warning levels differ between layouts.
                        tmp.EffThruDate = QSSHPNET.HPStrToVBDate(New String(sHPInt.EffThruDate))
                        tmp.SeqNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.SeqNo))
                        ' The index mapping matches the QDBI branch exactly. Code reading
                        ' BegObNo(k) therefore sees the same slot whichever layout supplied it.
                        tmp.BegObNo(0) = QSSHPNET.HPStrToVBStr(New String(sHPInt.BegObNo_1))
                        tmp.BegObNo(1) = QSSHPNET.HPStrToVBStr(New String(sHPInt.BegObNo_2))
                        tmp.BegObNo(2) = QSSHPNET.HPStrToVBStr(New String(sHPInt.BegObNo_3))
                        tmp.BegObNo(3) = QSSHPNET.HPStrToVBStr(New String(sHPInt.BegObNo_4))
                        tmp.BegObNo(4) = QSSHPNET.HPStrToVBStr(New String(sHPInt.BegObNo_5))
                        tmp.BegObNo(5) = QSSHPNET.HPStrToVBStr(New String(sHPInt.BegObNo_6))
                        tmp.BegObNo(6) = QSSHPNET.HPStrToVBStr(New String(sHPInt.BegObNo_7))
                        tmp.BegObNo(7) = QSSHPNET.HPStrToVBStr(New String(sHPInt.BegObNo_8))
                        tmp.BegObNo(8) = QSSHPNET.HPStrToVBStr(New String(sHPInt.BegObNo_9))
                        tmp.BegObNo(9) = QSSHPNET.HPStrToVBStr(New String(sHPInt.BegObNo_10))
                        tmp.BegObNo(10) = QSSHPNET.HPStrToVBStr(New String(sHPInt.BegObNo_11))
                        tmp.BegObNo(11) = QSSHPNET.HPStrToVBStr(New String(sHPInt.BegObNo_12))
                        tmp.BegObNo(12) = QSSHPNET.HPStrToVBStr(New String(sHPInt.BegObNo_13))
                        tmp.BegObNo(13) = QSSHPNET.HPStrToVBStr(New String(sHPInt.BegObNo_14))
                        tmp.BegObNo(14) = QSSHPNET.HPStrToVBStr(New String(sHPInt.BegObNo_15))
                        tmp.BegObNo(15) = QSSHPNET.HPStrToVBStr(New String(sHPInt.BegObNo_16))
                        tmp.BegObNo(16) = QSSHPNET.HPStrToVBStr(New String(sHPInt.BegObNo_17))
                        tmp.BegObNo(17) = QSSHPNET.HPStrToVBStr(New String(sHPInt.BegObNo_18))
                        tmp.BegObNo(18) = QSSHPNET.HPStrToVBStr(New String(sHPInt.BegObNo_19))
                        tmp.BegObNo(19) = QSSHPNET.HPStrToVBStr(New String(sHPInt.BegObNo_20))
                        tmp.BegObNo(20) = QSSHPNET.HPStrToVBStr(New String(sHPInt.BegObNo_21))
                        tmp.BegObNo(21) = QSSHPNET.HPStrToVBStr(New String(sHPInt.BegObNo_22))
                        tmp.BegObNo(22) = QSSHPNET.HPStrToVBStr(New String(sHPInt.BegObNo_23))
                        tmp.BegObNo(23) = QSSHPNET.HPStrToVBStr(New String(sHPInt.BegObNo_24))
                        ' EndObNo likewise fills indices 0 through 23 from EndObNo_1 through
                        ' EndObNo_24 and stays text.
                        tmp.EndObNo(0) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EndObNo_1))
                        tmp.EndObNo(1) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EndObNo_2))
                        tmp.EndObNo(2) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EndObNo_3))
                        tmp.EndObNo(3) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EndObNo_4))
                        tmp.EndObNo(4) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EndObNo_5))
                        tmp.EndObNo(5) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EndObNo_6))
                        tmp.EndObNo(6) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EndObNo_7))
                        tmp.EndObNo(7) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EndObNo_8))
                        tmp.EndObNo(8) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EndObNo_9))
                        tmp.EndObNo(9) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EndObNo_10))
                        tmp.EndObNo(10) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EndObNo_11))
                        tmp.EndObNo(11) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EndObNo_12))
                        tmp.EndObNo(12) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EndObNo_13))
                        tmp.EndObNo(13) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EndObNo_14))
                        tmp.EndObNo(14) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EndObNo_15))
                        tmp.EndObNo(15) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EndObNo_16))
                        tmp.EndObNo(16) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EndObNo_17))
                        tmp.EndObNo(17) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EndObNo_18))
                        tmp.EndObNo(18) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EndObNo_19))
                        tmp.EndObNo(19) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EndObNo_20))
                        tmp.EndObNo(20) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EndObNo_21))
                        tmp.EndObNo(21) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EndObNo_22))
                        tmp.EndObNo(22) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EndObNo_23))
                        tmp.EndObNo(23) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EndObNo_24))
                        ' This layout converts warning levels with COMPToVar, passing 2 as the
                        ' other branch does, but assigns the result without CDbl. Option Strict
                        ' Off, set at the top of the file, lets these assignments compile and
                        ' leaves any conversion to the array's element type to run time. A value
                        ' that cannot be converted then raises inside the Try.
                        tmp.WarnLvl1(0) = QSSHPNET.COMPToVar(New String(sHPInt.WarnLvl1_1), 2)
                        tmp.WarnLvl1(1) = QSSHPNET.COMPToVar(New String(sHPInt.WarnLvl1_2), 2)
                        tmp.WarnLvl1(2) = QSSHPNET.COMPToVar(New String(sHPInt.WarnLvl1_3), 2)
                        tmp.WarnLvl1(3) = QSSHPNET.COMPToVar(New String(sHPInt.WarnLvl1_4), 2)
                        tmp.WarnLvl1(4) = QSSHPNET.COMPToVar(New String(sHPInt.WarnLvl1_5), 2)
                        tmp.WarnLvl1(5) = QSSHPNET.COMPToVar(New String(sHPInt.WarnLvl1_6), 2)
                        tmp.WarnLvl1(6) = QSSHPNET.COMPToVar(New String(sHPInt.WarnLvl1_7), 2)
                        tmp.WarnLvl1(7) = QSSHPNET.COMPToVar(New String(sHPInt.WarnLvl1_8), 2)
                        tmp.WarnLvl1(8) = QSSHPNET.COMPToVar(New String(sHPInt.WarnLvl1_9), 2)
                        tmp.WarnLvl1(9) = QSSHPNET.COMPToVar(New String(sHPInt.WarnLvl1_10), 2)
                        tmp.WarnLvl1(10) = QSSHPNET.COMPToVar(New String(sHPInt.WarnLvl1_11), 2)
                        tmp.WarnLvl1(11) = QSSHPNET.COMPToVar(New String(sHPInt.WarnLvl1_12), 2)
                        tmp.WarnLvl1(12) = QSSHPNET.COMPToVar(New String(sHPInt.WarnLvl1_13), 2)
                        tmp.WarnLvl1(13) = QSSHPNET.COMPToVar(New String(sHPInt.WarnLvl1_14), 2)
                        tmp.WarnLvl1(14) = QSSHPNET.COMPToVar(New String(sHPInt.WarnLvl1_15), 2)
                        tmp.WarnLvl1(15) = QSSHPNET.COMPToVar(New String(sHPInt.WarnLvl1_16), 2)
                        tmp.WarnLvl1(16) = QSSHPNET.COMPToVar(New String(sHPInt.WarnLvl1_17), 2)
                        tmp.WarnLvl1(17) = QSSHPNET.COMPToVar(New String(sHPInt.WarnLvl1_18), 2)
                        tmp.WarnLvl1(18) = QSSHPNET.COMPToVar(New String(sHPInt.WarnLvl1_19), 2)
                        tmp.WarnLvl1(19) = QSSHPNET.COMPToVar(New String(sHPInt.WarnLvl1_20), 2)
                        tmp.WarnLvl1(20) = QSSHPNET.COMPToVar(New String(sHPInt.WarnLvl1_21), 2)
                        tmp.WarnLvl1(21) = QSSHPNET.COMPToVar(New String(sHPInt.WarnLvl1_22), 2)
                        tmp.WarnLvl1(22) = QSSHPNET.COMPToVar(New String(sHPInt.WarnLvl1_23), 2)
                        tmp.WarnLvl1(23) = QSSHPNET.COMPToVar(New String(sHPInt.WarnLvl1_24), 2)
                        ' WarnLvl2 follows the same COMPToVar pattern, mapping WarnLvl2_n to
                        ' WarnLvl2(n - 1).
                        tmp.WarnLvl2(0) = QSSHPNET.COMPToVar(New String(sHPInt.WarnLvl2_1), 2)
                        tmp.WarnLvl2(1) = QSSHPNET.COMPToVar(New String(sHPInt.WarnLvl2_2), 2)
                        tmp.WarnLvl2(2) = QSSHPNET.COMPToVar(New String(sHPInt.WarnLvl2_3), 2)
                        tmp.WarnLvl2(3) = QSSHPNET.COMPToVar(New String(sHPInt.WarnLvl2_4), 2)
                        tmp.WarnLvl2(4) = QSSHPNET.COMPToVar(New String(sHPInt.WarnLvl2_5), 2)
                        tmp.WarnLvl2(5) = QSSHPNET.COMPToVar(New String(sHPInt.WarnLvl2_6), 2)
                        tmp.WarnLvl2(6) = QSSHPNET.COMPToVar(New String(sHPInt.WarnLvl2_7), 2)
                        tmp.WarnLvl2(7) = QSSHPNET.COMPToVar(New String(sHPInt.WarnLvl2_8), 2)
                        tmp.WarnLvl2(8) = QSSHPNET.COMPToVar(New String(sHPInt.WarnLvl2_9), 2)
                        tmp.WarnLvl2(9) = QSSHPNET.COMPToVar(New String(sHPInt.WarnLvl2_10), 2)
                        tmp.WarnLvl2(10) = QSSHPNET.COMPToVar(New String(sHPInt.WarnLvl2_11), 2)
                        tmp.WarnLvl2(11) = QSSHPNET.COMPToVar(New String(sHPInt.WarnLvl2_12), 2)
                        tmp.WarnLvl2(12) = QSSHPNET.COMPToVar(New String(sHPInt.WarnLvl2_13), 2)
                        tmp.WarnLvl2(13) = QSSHPNET.COMPToVar(New String(sHPInt.WarnLvl2_14), 2)
                        tmp.WarnLvl2(14) = QSSHPNET.COMPToVar(New String(sHPInt.WarnLvl2_15), 2)
                        tmp.WarnLvl2(15) = QSSHPNET.COMPToVar(New String(sHPInt.WarnLvl2_16), 2)
                        tmp.WarnLvl2(16) = QSSHPNET.COMPToVar(New String(sHPInt.WarnLvl2_17), 2)
                        tmp.WarnLvl2(17) = QSSHPNET.COMPToVar(New String(sHPInt.WarnLvl2_18), 2)
                        tmp.WarnLvl2(18) = QSSHPNET.COMPToVar(New String(sHPInt.WarnLvl2_19), 2)
                        tmp.WarnLvl2(19) = QSSHPNET.COMPToVar(New String(sHPInt.WarnLvl2_20), 2)
                        tmp.WarnLvl2(20) = QSSHPNET.COMPToVar(New String(sHPInt.WarnLvl2_21), 2)
                        tmp.WarnLvl2(21) = QSSHPNET.COMPToVar(New String(sHPInt.WarnLvl2_22), 2)
                        tmp.WarnLvl2(22) = QSSHPNET.COMPToVar(New String(sHPInt.WarnLvl2_23), 2)
                        tmp.WarnLvl2(23) = QSSHPNET.COMPToVar(New String(sHPInt.WarnLvl2_24), 2)
                        ' WarnLvl3 completes this layout's levels. Both branches write the same 72
                        ' array elements (24 BegObNo, 24 EndObNo and 3 times 24 levels) plus DiNo,
                        ' EffThruDate and SeqNo, so the returned value has the same shape for
                        ' either format.
                        tmp.WarnLvl3(0) = QSSHPNET.COMPToVar(New String(sHPInt.WarnLvl3_1), 2)
                        tmp.WarnLvl3(1) = QSSHPNET.COMPToVar(New String(sHPInt.WarnLvl3_2), 2)
                        tmp.WarnLvl3(2) = QSSHPNET.COMPToVar(New String(sHPInt.WarnLvl3_3), 2)
                        tmp.WarnLvl3(3) = QSSHPNET.COMPToVar(New String(sHPInt.WarnLvl3_4), 2)
                        tmp.WarnLvl3(4) = QSSHPNET.COMPToVar(New String(sHPInt.WarnLvl3_5), 2)
                        tmp.WarnLvl3(5) = QSSHPNET.COMPToVar(New String(sHPInt.WarnLvl3_6), 2)
                        tmp.WarnLvl3(6) = QSSHPNET.COMPToVar(New String(sHPInt.WarnLvl3_7), 2)
                        tmp.WarnLvl3(7) = QSSHPNET.COMPToVar(New String(sHPInt.WarnLvl3_8), 2)
                        tmp.WarnLvl3(8) = QSSHPNET.COMPToVar(New String(sHPInt.WarnLvl3_9), 2)
                        tmp.WarnLvl3(9) = QSSHPNET.COMPToVar(New String(sHPInt.WarnLvl3_10), 2)
                        tmp.WarnLvl3(10) = QSSHPNET.COMPToVar(New String(sHPInt.WarnLvl3_11), 2)
                        tmp.WarnLvl3(11) = QSSHPNET.COMPToVar(New String(sHPInt.WarnLvl3_12), 2)
                        tmp.WarnLvl3(12) = QSSHPNET.COMPToVar(New String(sHPInt.WarnLvl3_13), 2)
                        tmp.WarnLvl3(13) = QSSHPNET.COMPToVar(New String(sHPInt.WarnLvl3_14), 2)
                        tmp.WarnLvl3(14) = QSSHPNET.COMPToVar(New String(sHPInt.WarnLvl3_15), 2)
                        tmp.WarnLvl3(15) = QSSHPNET.COMPToVar(New String(sHPInt.WarnLvl3_16), 2)
                        tmp.WarnLvl3(16) = QSSHPNET.COMPToVar(New String(sHPInt.WarnLvl3_17), 2)
                        tmp.WarnLvl3(17) = QSSHPNET.COMPToVar(New String(sHPInt.WarnLvl3_18), 2)
                        tmp.WarnLvl3(18) = QSSHPNET.COMPToVar(New String(sHPInt.WarnLvl3_19), 2)
                        tmp.WarnLvl3(19) = QSSHPNET.COMPToVar(New String(sHPInt.WarnLvl3_20), 2)
                        tmp.WarnLvl3(20) = QSSHPNET.COMPToVar(New String(sHPInt.WarnLvl3_21), 2)
                        tmp.WarnLvl3(21) = QSSHPNET.COMPToVar(New String(sHPInt.WarnLvl3_22), 2)
                        tmp.WarnLvl3(22) = QSSHPNET.COMPToVar(New String(sHPInt.WarnLvl3_23), 2)
                        ' This is the last assignment of the Case Else branch. As in the QDBI
                        ' branch, no check on the converted values runs between the Select and the
                        ' Return.
                        tmp.WarnLvl3(23) = QSSHPNET.COMPToVar(New String(sHPInt.WarnLvl3_24), 2)
                End Select

                ' Reached only when parsing and every conversion succeeded. On any failure control
                ' is already in the Catch, and nothing is returned.
                Return tmp
            Catch ex As Exception
                ' The message text names the class and the structure and carries the original
                ' message and stack trace. The box is shown before the rethrow, so the exception
                ' reaches the caller only after MsgBox returns.
                MsgBox("Error in Public FromString.  Class>" & "GLDSYS" & " and structure>" & "D_BUD_WARN" & ".  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                ' The ApplicationException repeats the same text, so callers get the original
                ' message and trace only as text. The original exception is not attached as
                ' InnerException, and its type is replaced. A caller catching a specific type,
                ' such as InvalidCastException from CDbl, receives an ApplicationException
                ' instead.
                Throw New ApplicationException("Error in Public FromString.  Class>" & "GLDSYS" & " and structure>" & "D_BUD_WARN" & ".  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try

        End Function

    End Structure

End Class
