' Flattens one M_ABT_LV_GROUP record into a fixed-width string in one of two layouts, chosen by
' the format key passed to AsString. The key is upper-cased and trimmed. Only "QDBI" selects the
' sQDBIInt record; every other key, including "HP", "COMP" and "MF", fills sHPInt instead. Each
' structure field is padded to its width, passed through a TELTANORNetBase.QSSHPNET converter and
' stored in the matching member of the chosen record, with array elements spread over numbered
' members (index 0 into _1, and so on). The record's own AsString then builds the returned text.
' Any exception during the conversion shows a message box and is rethrown as an
' ApplicationException that carries the original message and stack trace.
Partial Public Class PERPAY
    Partial Public Structure M_ABT_LV_GROUP
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever
        ''' <summary>
        ''' Returns the structure's contents as one string built by either the QDBI record or the HP
        ''' record. The key comparison ignores case and surrounding spaces, so "qdbi", " QDBI " and
        ''' "Qdbi" all take the first branch. "HP", "COMP", "MF", an empty key or any misspelling
        ''' all take the second branch without complaint. No input is validated up front: a bad
        ''' array or a failed conversion fails inside the Try and surfaces as an
        ''' ApplicationException.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString

            'Return the contents of the structure as a formatted string.
            'A parameter specifies what data format (HP, COMP, MF, or QDBI)
            ' the returned string will be in.


            Dim KeyName As String

            ' Holds the upper-cased, trimmed key, which is the only value the branch below tests.
            Dim TrimmedKey As String

            ' KeyName is a plain copy of the parameter; the parameter itself is never changed.
            KeyName = DataFormatString

            ' UCase runs before Trim, but the order has no effect on the result: for " qdbi " both
            ' orders give "QDBI". A key that reduces to an empty string cannot equal "QDBI", so it
            ' falls through to the HP branch.
            TrimmedKey = Trim(UCase(KeyName))

            ' Only an exact match after normalising picks the QDBI layout. There is no separate
            ' test for the other format names, so they all share the Else branch.
            If (TrimmedKey = "QDBI") Then
                ' The whole QDBI conversion sits in one Try, so a failure on any single field
                ' abandons the remaining fields and no partial string is returned.
                Try

                    ' Every assignment in this block targets a member of sQDBIInt. The left side
                    ' names the record member, and the right side reads the structure's own field
                    ' of the same name.
                    With sQDBIInt
                        ' LvgDiNo is the one string field whose handling differs in kind between
                        ' the two layouts. Here it is padded to 3 characters and passed to
                        ' InflateString with a width of 3, the fill "0" and False; the HP branch
                        ' pads it to 2 and uses VBStrToHPStr. For example, "7" is sent here as "7"
                        ' followed by two spaces. PadRight only lengthens, so a value already
                        ' longer than 3 reaches the converter at full length and only the width
                        ' argument bounds it.
                        If Not LvgDiNo Is Nothing Then .LvgDiNo = TELTANORNetBase.QSSHPNET.InflateString(LvgDiNo.PadRight(3), 3, "0", False) Else .LvgDiNo = TELTANORNetBase.QSSHPNET.InflateString(Space(3), 3, "0", False)
                        ' This line shows the pattern for string fields: a value is padded on the
                        ' right with spaces to the field width, and Nothing is replaced by that
                        ' many spaces. Because PadRight also turns "" into spaces, an empty string
                        ' and Nothing give the converter identical input. For this 2-wide field,
                        ' "A" becomes "A ".
                        If Not LvgCode Is Nothing Then .LvgCode = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgCode.PadRight(2), 2) Else .LvgCode = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        ' The name field is 30 wide, so a 12-character name gets 18 trailing
                        ' spaces before conversion.
                        If Not LvgName Is Nothing Then .LvgName = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgName.PadRight(30), 30) Else .LvgName = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(30), 30)
                        ' The abbreviated name is 8 wide and follows the same Nothing-to-spaces
                        ' rule.
                        If Not LvgAbbrName Is Nothing Then .LvgAbbrName = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgAbbrName.PadRight(8), 8) Else .LvgAbbrName = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                        ' Numeric fields get no Nothing check. The value goes straight to
                        ' VarToQDBISignedNum with the arguments 2 and 2, so how an empty or
                        ' out-of-range value is treated rests with that converter. The HP branch
                        ' sends the same field to VarToCOMP with the same 2 and 2.
                        .LvgHrsPerDay = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(LvgHrsPerDay, 2, 2)
                        ' This 2-wide flag string is padded like the other text fields.
                        If Not LvgHrsDysFlag Is Nothing Then .LvgHrsDysFlag = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgHrsDysFlag.PadRight(2), 2) Else .LvgHrsDysFlag = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        ' The bucket name array is read at indexes 0 through 9 and stored in
                        ' LvgBucketName_1 through _10, so element i lands in member i+1. The array
                        ' itself must exist and hold at least ten elements. A Nothing array raises
                        ' NullReferenceException and a shorter one raises
                        ' IndexOutOfRangeException; both are caught below and rethrown as
                        ' ApplicationException. Individual Nothing elements are fine and become 30
                        ' spaces.
                        If Not LvgBucketName(0) Is Nothing Then .LvgBucketName_1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgBucketName(0).PadRight(30), 30) Else .LvgBucketName_1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(30), 30)
                        If Not LvgBucketName(1) Is Nothing Then .LvgBucketName_2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgBucketName(1).PadRight(30), 30) Else .LvgBucketName_2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(30), 30)
                        If Not LvgBucketName(2) Is Nothing Then .LvgBucketName_3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgBucketName(2).PadRight(30), 30) Else .LvgBucketName_3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(30), 30)
                        If Not LvgBucketName(3) Is Nothing Then .LvgBucketName_4 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgBucketName(3).PadRight(30), 30) Else .LvgBucketName_4 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(30), 30)
                        If Not LvgBucketName(4) Is Nothing Then .LvgBucketName_5 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgBucketName(4).PadRight(30), 30) Else .LvgBucketName_5 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(30), 30)
                        ' Index 5 feeds member _6, keeping the one-off numbering through the
                        ' middle of the ten-element run.
                        If Not LvgBucketName(5) Is Nothing Then .LvgBucketName_6 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgBucketName(5).PadRight(30), 30) Else .LvgBucketName_6 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(30), 30)
                        If Not LvgBucketName(6) Is Nothing Then .LvgBucketName_7 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgBucketName(6).PadRight(30), 30) Else .LvgBucketName_7 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(30), 30)
                        If Not LvgBucketName(7) Is Nothing Then .LvgBucketName_8 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgBucketName(7).PadRight(30), 30) Else .LvgBucketName_8 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(30), 30)
                        If Not LvgBucketName(8) Is Nothing Then .LvgBucketName_9 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgBucketName(8).PadRight(30), 30) Else .LvgBucketName_9 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(30), 30)
                        ' Index 9 is the last bucket name read; any element past it is ignored by
                        ' this method.
                        If Not LvgBucketName(9) Is Nothing Then .LvgBucketName_10 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgBucketName(9).PadRight(30), 30) Else .LvgBucketName_10 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(30), 30)
                        ' Abbreviated bucket names follow the same ten-element, index-plus-one
                        ' mapping as the full names, at a width of 8. A Nothing element becomes
                        ' eight spaces.
                        If Not LvgAbbrBcktName(0) Is Nothing Then .LvgAbbrBcktName_1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgAbbrBcktName(0).PadRight(8), 8) Else .LvgAbbrBcktName_1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                        If Not LvgAbbrBcktName(1) Is Nothing Then .LvgAbbrBcktName_2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgAbbrBcktName(1).PadRight(8), 8) Else .LvgAbbrBcktName_2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                        If Not LvgAbbrBcktName(2) Is Nothing Then .LvgAbbrBcktName_3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgAbbrBcktName(2).PadRight(8), 8) Else .LvgAbbrBcktName_3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                        If Not LvgAbbrBcktName(3) Is Nothing Then .LvgAbbrBcktName_4 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgAbbrBcktName(3).PadRight(8), 8) Else .LvgAbbrBcktName_4 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                        If Not LvgAbbrBcktName(4) Is Nothing Then .LvgAbbrBcktName_5 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgAbbrBcktName(4).PadRight(8), 8) Else .LvgAbbrBcktName_5 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                        If Not LvgAbbrBcktName(5) Is Nothing Then .LvgAbbrBcktName_6 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgAbbrBcktName(5).PadRight(8), 8) Else .LvgAbbrBcktName_6 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                        If Not LvgAbbrBcktName(6) Is Nothing Then .LvgAbbrBcktName_7 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgAbbrBcktName(6).PadRight(8), 8) Else .LvgAbbrBcktName_7 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                        If Not LvgAbbrBcktName(7) Is Nothing Then .LvgAbbrBcktName_8 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgAbbrBcktName(7).PadRight(8), 8) Else .LvgAbbrBcktName_8 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                        If Not LvgAbbrBcktName(8) Is Nothing Then .LvgAbbrBcktName_9 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgAbbrBcktName(8).PadRight(8), 8) Else .LvgAbbrBcktName_9 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                        ' This is the last abbreviated bucket name, index 9 into _10.
                        If Not LvgAbbrBcktName(9) Is Nothing Then .LvgAbbrBcktName_10 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgAbbrBcktName(9).PadRight(8), 8) Else .LvgAbbrBcktName_10 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                        ' The LvgSyFrom array is read at twelve indexes, 0 through 11, unlike the
                        ' ten-element groups, so it must hold at least twelve entries. Each
                        ' element goes through VarToHPUnsignedNum with 2 and 0. This branch still
                        ' uses the HP unsigned converter here; the QDBI-specific converter appears
                        ' only for the signed fields LvgHrsPerDay and LvgPayRate.
                        .LvgSyFrom_1 = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(LvgSyFrom(0), 2, 0)
                        .LvgSyFrom_2 = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(LvgSyFrom(1), 2, 0)
                        .LvgSyFrom_3 = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(LvgSyFrom(2), 2, 0)
                        .LvgSyFrom_4 = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(LvgSyFrom(3), 2, 0)
                        .LvgSyFrom_5 = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(LvgSyFrom(4), 2, 0)
                        .LvgSyFrom_6 = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(LvgSyFrom(5), 2, 0)
                        .LvgSyFrom_7 = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(LvgSyFrom(6), 2, 0)
                        .LvgSyFrom_8 = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(LvgSyFrom(7), 2, 0)
                        .LvgSyFrom_9 = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(LvgSyFrom(8), 2, 0)
                        ' Index 9 does not end this group: LvgSyFrom continues to _11 and _12.
                        .LvgSyFrom_10 = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(LvgSyFrom(9), 2, 0)
                        .LvgSyFrom_11 = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(LvgSyFrom(10), 2, 0)
                        ' Index 11 into _12 is the final LvgSyFrom element read.
                        .LvgSyFrom_12 = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(LvgSyFrom(11), 2, 0)
                        ' LvgSyTo mirrors LvgSyFrom: twelve elements, the same converter and
                        ' arguments, and the same index-to-member numbering. The pair at index n
                        ' therefore ends up in LvgSyFrom_(n+1) and LvgSyTo_(n+1).
                        .LvgSyTo_1 = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(LvgSyTo(0), 2, 0)
                        .LvgSyTo_2 = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(LvgSyTo(1), 2, 0)
                        .LvgSyTo_3 = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(LvgSyTo(2), 2, 0)
                        .LvgSyTo_4 = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(LvgSyTo(3), 2, 0)
                        .LvgSyTo_5 = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(LvgSyTo(4), 2, 0)
                        .LvgSyTo_6 = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(LvgSyTo(5), 2, 0)
                        .LvgSyTo_7 = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(LvgSyTo(6), 2, 0)
                        .LvgSyTo_8 = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(LvgSyTo(7), 2, 0)
                        .LvgSyTo_9 = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(LvgSyTo(8), 2, 0)
                        .LvgSyTo_10 = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(LvgSyTo(9), 2, 0)
                        .LvgSyTo_11 = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(LvgSyTo(10), 2, 0)
                        ' This is the final LvgSyTo element; a shorter array fails before this
                        ' line with IndexOutOfRangeException.
                        .LvgSyTo_12 = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(LvgSyTo(11), 2, 0)
                        ' LvgSyCode is the third twelve-element group, stored as 2-wide strings.
                        ' Each Nothing element becomes two spaces rather than an error.
                        If Not LvgSyCode(0) Is Nothing Then .LvgSyCode_1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgSyCode(0).PadRight(2), 2) Else .LvgSyCode_1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Not LvgSyCode(1) Is Nothing Then .LvgSyCode_2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgSyCode(1).PadRight(2), 2) Else .LvgSyCode_2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Not LvgSyCode(2) Is Nothing Then .LvgSyCode_3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgSyCode(2).PadRight(2), 2) Else .LvgSyCode_3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Not LvgSyCode(3) Is Nothing Then .LvgSyCode_4 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgSyCode(3).PadRight(2), 2) Else .LvgSyCode_4 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Not LvgSyCode(4) Is Nothing Then .LvgSyCode_5 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgSyCode(4).PadRight(2), 2) Else .LvgSyCode_5 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Not LvgSyCode(5) Is Nothing Then .LvgSyCode_6 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgSyCode(5).PadRight(2), 2) Else .LvgSyCode_6 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Not LvgSyCode(6) Is Nothing Then .LvgSyCode_7 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgSyCode(6).PadRight(2), 2) Else .LvgSyCode_7 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Not LvgSyCode(7) Is Nothing Then .LvgSyCode_8 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgSyCode(7).PadRight(2), 2) Else .LvgSyCode_8 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Not LvgSyCode(8) Is Nothing Then .LvgSyCode_9 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgSyCode(8).PadRight(2), 2) Else .LvgSyCode_9 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Not LvgSyCode(9) Is Nothing Then .LvgSyCode_10 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgSyCode(9).PadRight(2), 2) Else .LvgSyCode_10 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Not LvgSyCode(10) Is Nothing Then .LvgSyCode_11 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgSyCode(10).PadRight(2), 2) Else .LvgSyCode_11 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        ' Index 11 into _12 closes the twelve-element LvgSyCode run.
                        If Not LvgSyCode(11) Is Nothing Then .LvgSyCode_12 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgSyCode(11).PadRight(2), 2) Else .LvgSyCode_12 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        ' LvgPaystubMap goes back to ten elements, 0 through 9. Each is converted
                        ' as an unsigned number with 2 and 0, the same converter and arguments as
                        ' LvgSyFrom.
                        .LvgPaystubMap_1 = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(LvgPaystubMap(0), 2, 0)
                        .LvgPaystubMap_2 = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(LvgPaystubMap(1), 2, 0)
                        .LvgPaystubMap_3 = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(LvgPaystubMap(2), 2, 0)
                        .LvgPaystubMap_4 = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(LvgPaystubMap(3), 2, 0)
                        .LvgPaystubMap_5 = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(LvgPaystubMap(4), 2, 0)
                        .LvgPaystubMap_6 = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(LvgPaystubMap(5), 2, 0)
                        .LvgPaystubMap_7 = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(LvgPaystubMap(6), 2, 0)
                        .LvgPaystubMap_8 = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(LvgPaystubMap(7), 2, 0)
                        .LvgPaystubMap_9 = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(LvgPaystubMap(8), 2, 0)
                        ' This is the last paystub map entry; indexes above 9 are not read.
                        .LvgPaystubMap_10 = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(LvgPaystubMap(9), 2, 0)
                        ' The pay rate is the second signed numeric field. It is converted with
                        ' VarToQDBISignedNum and the arguments 5 and 2, while the HP branch uses
                        ' VarToCOMP3 with the same 5 and 2. Like LvgHrsPerDay, it is passed
                        ' without a Nothing check.
                        .LvgPayRate = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(LvgPayRate, 5, 2)
                        ' Five ten-element groups of 2-wide strings follow: LvgRcAcr, LvgRcRes,
                        ' LvgRcBal, LvgNegativeFlag and, later, LvgRcOvr. Each maps index 0 into
                        ' member _1 through index 9 into _10, and each array must hold at least
                        ' ten elements.
                        If Not LvgRcAcr(0) Is Nothing Then .LvgRcAcr_1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgRcAcr(0).PadRight(2), 2) Else .LvgRcAcr_1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Not LvgRcAcr(1) Is Nothing Then .LvgRcAcr_2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgRcAcr(1).PadRight(2), 2) Else .LvgRcAcr_2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Not LvgRcAcr(2) Is Nothing Then .LvgRcAcr_3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgRcAcr(2).PadRight(2), 2) Else .LvgRcAcr_3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Not LvgRcAcr(3) Is Nothing Then .LvgRcAcr_4 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgRcAcr(3).PadRight(2), 2) Else .LvgRcAcr_4 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Not LvgRcAcr(4) Is Nothing Then .LvgRcAcr_5 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgRcAcr(4).PadRight(2), 2) Else .LvgRcAcr_5 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Not LvgRcAcr(5) Is Nothing Then .LvgRcAcr_6 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgRcAcr(5).PadRight(2), 2) Else .LvgRcAcr_6 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Not LvgRcAcr(6) Is Nothing Then .LvgRcAcr_7 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgRcAcr(6).PadRight(2), 2) Else .LvgRcAcr_7 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Not LvgRcAcr(7) Is Nothing Then .LvgRcAcr_8 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgRcAcr(7).PadRight(2), 2) Else .LvgRcAcr_8 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Not LvgRcAcr(8) Is Nothing Then .LvgRcAcr_9 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgRcAcr(8).PadRight(2), 2) Else .LvgRcAcr_9 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        ' LvgRcAcr ends at index 9.
                        If Not LvgRcAcr(9) Is Nothing Then .LvgRcAcr_10 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgRcAcr(9).PadRight(2), 2) Else .LvgRcAcr_10 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        ' LvgRcRes holds ten 2-wide strings and follows the same rules as
                        ' LvgRcAcr.
                        If Not LvgRcRes(0) Is Nothing Then .LvgRcRes_1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgRcRes(0).PadRight(2), 2) Else .LvgRcRes_1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Not LvgRcRes(1) Is Nothing Then .LvgRcRes_2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgRcRes(1).PadRight(2), 2) Else .LvgRcRes_2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Not LvgRcRes(2) Is Nothing Then .LvgRcRes_3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgRcRes(2).PadRight(2), 2) Else .LvgRcRes_3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Not LvgRcRes(3) Is Nothing Then .LvgRcRes_4 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgRcRes(3).PadRight(2), 2) Else .LvgRcRes_4 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Not LvgRcRes(4) Is Nothing Then .LvgRcRes_5 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgRcRes(4).PadRight(2), 2) Else .LvgRcRes_5 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Not LvgRcRes(5) Is Nothing Then .LvgRcRes_6 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgRcRes(5).PadRight(2), 2) Else .LvgRcRes_6 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Not LvgRcRes(6) Is Nothing Then .LvgRcRes_7 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgRcRes(6).PadRight(2), 2) Else .LvgRcRes_7 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Not LvgRcRes(7) Is Nothing Then .LvgRcRes_8 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgRcRes(7).PadRight(2), 2) Else .LvgRcRes_8 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Not LvgRcRes(8) Is Nothing Then .LvgRcRes_9 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgRcRes(8).PadRight(2), 2) Else .LvgRcRes_9 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Not LvgRcRes(9) Is Nothing Then .LvgRcRes_10 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgRcRes(9).PadRight(2), 2) Else .LvgRcRes_10 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        ' LvgRcBal holds ten 2-wide strings; Nothing elements become two spaces.
                        If Not LvgRcBal(0) Is Nothing Then .LvgRcBal_1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgRcBal(0).PadRight(2), 2) Else .LvgRcBal_1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Not LvgRcBal(1) Is Nothing Then .LvgRcBal_2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgRcBal(1).PadRight(2), 2) Else .LvgRcBal_2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Not LvgRcBal(2) Is Nothing Then .LvgRcBal_3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgRcBal(2).PadRight(2), 2) Else .LvgRcBal_3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Not LvgRcBal(3) Is Nothing Then .LvgRcBal_4 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgRcBal(3).PadRight(2), 2) Else .LvgRcBal_4 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Not LvgRcBal(4) Is Nothing Then .LvgRcBal_5 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgRcBal(4).PadRight(2), 2) Else .LvgRcBal_5 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Not LvgRcBal(5) Is Nothing Then .LvgRcBal_6 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgRcBal(5).PadRight(2), 2) Else .LvgRcBal_6 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Not LvgRcBal(6) Is Nothing Then .LvgRcBal_7 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgRcBal(6).PadRight(2), 2) Else .LvgRcBal_7 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Not LvgRcBal(7) Is Nothing Then .LvgRcBal_8 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgRcBal(7).PadRight(2), 2) Else .LvgRcBal_8 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Not LvgRcBal(8) Is Nothing Then .LvgRcBal_9 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgRcBal(8).PadRight(2), 2) Else .LvgRcBal_9 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Not LvgRcBal(9) Is Nothing Then .LvgRcBal_10 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgRcBal(9).PadRight(2), 2) Else .LvgRcBal_10 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        ' LvgNegativeFlag holds ten 2-wide strings, stored the same way as the
                        ' codes above it.
                        If Not LvgNegativeFlag(0) Is Nothing Then .LvgNegativeFlag_1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgNegativeFlag(0).PadRight(2), 2) Else .LvgNegativeFlag_1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Not LvgNegativeFlag(1) Is Nothing Then .LvgNegativeFlag_2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgNegativeFlag(1).PadRight(2), 2) Else .LvgNegativeFlag_2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Not LvgNegativeFlag(2) Is Nothing Then .LvgNegativeFlag_3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgNegativeFlag(2).PadRight(2), 2) Else .LvgNegativeFlag_3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Not LvgNegativeFlag(3) Is Nothing Then .LvgNegativeFlag_4 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgNegativeFlag(3).PadRight(2), 2) Else .LvgNegativeFlag_4 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Not LvgNegativeFlag(4) Is Nothing Then .LvgNegativeFlag_5 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgNegativeFlag(4).PadRight(2), 2) Else .LvgNegativeFlag_5 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Not LvgNegativeFlag(5) Is Nothing Then .LvgNegativeFlag_6 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgNegativeFlag(5).PadRight(2), 2) Else .LvgNegativeFlag_6 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Not LvgNegativeFlag(6) Is Nothing Then .LvgNegativeFlag_7 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgNegativeFlag(6).PadRight(2), 2) Else .LvgNegativeFlag_7 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Not LvgNegativeFlag(7) Is Nothing Then .LvgNegativeFlag_8 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgNegativeFlag(7).PadRight(2), 2) Else .LvgNegativeFlag_8 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Not LvgNegativeFlag(8) Is Nothing Then .LvgNegativeFlag_9 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgNegativeFlag(8).PadRight(2), 2) Else .LvgNegativeFlag_9 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Not LvgNegativeFlag(9) Is Nothing Then .LvgNegativeFlag_10 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgNegativeFlag(9).PadRight(2), 2) Else .LvgNegativeFlag_10 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        ' The audit id is 8 wide in this layout but only 4 wide in the HP branch,
                        ' so the same value is padded differently depending on the key. "AB"
                        ' becomes "AB" plus six spaces here and "AB" plus two spaces there.
                        If Not LvgAuditId Is Nothing Then .LvgAuditId = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgAuditId.PadRight(8), 8) Else .LvgAuditId = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                        ' The audit date goes through VBDateToHPUnsignedNum with no width
                        ' arguments. The HP branch uses VBDateToCOMP instead, so the date is
                        ' converted by a different call in each output.
                        .LvgAuditDate = TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(LvgAuditDate)
                        ' Audit time is converted as an unsigned number with the arguments 8 and 0
                        ' here, and by VarToCOMP with 8 and 0 in the HP branch.
                        .LvgAuditTime = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(LvgAuditTime, 8, 0)
                        ' This is a one-character flag. Any longer value passes through PadRight
                        ' unchanged, since a width of 1 never shortens it.
                        If Not LvgAutoDockFlag Is Nothing Then .LvgAutoDockFlag = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgAutoDockFlag.PadRight(1), 1) Else .LvgAutoDockFlag = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        ' LvgRfu is also one wide and follows the same Nothing-to-space rule.
                        If Not LvgRfu Is Nothing Then .LvgRfu = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgRfu.PadRight(1), 1) Else .LvgRfu = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        ' LvgRcOvr, the last ten-element group, is assigned after the audit and
                        ' flag fields. It follows the same 2-wide, index-plus-one rules as
                        ' LvgRcAcr.
                        If Not LvgRcOvr(0) Is Nothing Then .LvgRcOvr_1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgRcOvr(0).PadRight(2), 2) Else .LvgRcOvr_1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Not LvgRcOvr(1) Is Nothing Then .LvgRcOvr_2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgRcOvr(1).PadRight(2), 2) Else .LvgRcOvr_2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Not LvgRcOvr(2) Is Nothing Then .LvgRcOvr_3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgRcOvr(2).PadRight(2), 2) Else .LvgRcOvr_3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Not LvgRcOvr(3) Is Nothing Then .LvgRcOvr_4 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgRcOvr(3).PadRight(2), 2) Else .LvgRcOvr_4 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Not LvgRcOvr(4) Is Nothing Then .LvgRcOvr_5 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgRcOvr(4).PadRight(2), 2) Else .LvgRcOvr_5 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Not LvgRcOvr(5) Is Nothing Then .LvgRcOvr_6 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgRcOvr(5).PadRight(2), 2) Else .LvgRcOvr_6 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Not LvgRcOvr(6) Is Nothing Then .LvgRcOvr_7 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgRcOvr(6).PadRight(2), 2) Else .LvgRcOvr_7 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Not LvgRcOvr(7) Is Nothing Then .LvgRcOvr_8 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgRcOvr(7).PadRight(2), 2) Else .LvgRcOvr_8 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Not LvgRcOvr(8) Is Nothing Then .LvgRcOvr_9 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgRcOvr(8).PadRight(2), 2) Else .LvgRcOvr_9 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        ' Index 9 into _10 is the last assignment before the record is turned into
                        ' text.
                        If Not LvgRcOvr(9) Is Nothing Then .LvgRcOvr_10 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgRcOvr(9).PadRight(2), 2) Else .LvgRcOvr_10 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                    End With
                    ' The returned string is whatever sQDBIInt's own AsString builds from the
                    ' members just assigned; this method does not concatenate the fields itself.
                    Return sQDBIInt.AsString
                Catch e As Exception
                    ' On any failure, a message box showing the original message and stack trace
                    ' appears first. Because MsgBox is modal, the exception below is raised only
                    ' after the box is dismissed.
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>M_ABT_LV_GROUP.  message>" &
                    e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    ' The caller receives an ApplicationException whose message holds the same
                    ' text as the box. The original exception is carried only as text, not
                    ' attached as InnerException, so its type is not available to the caller.
                    Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>M_ABT_LV_GROUP.  message>" &
                    e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            Else
                ' The second branch handles every key that is not "QDBI", wrapped in its own Try
                ' with the same error handling.
                Try
                    ' All members written in this block belong to sHPInt; this branch does not
                    ' touch sQDBIInt.
                    With sHPInt
                        ' Here LvgDiNo is a plain 2-wide string passed through VBStrToHPStr, not
                        ' the 3-wide InflateString call of the QDBI branch. "12" is passed as is,
                        ' "5" as "5 ", and Nothing as two spaces.
                        If Not LvgDiNo Is Nothing Then .LvgDiNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgDiNo.PadRight(2), 2) Else .LvgDiNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        ' This 2-wide code is handled exactly as in the QDBI branch. The text
                        ' fields are converted identically in both layouts apart from LvgDiNo and
                        ' LvgAuditId.
                        If Not LvgCode Is Nothing Then .LvgCode = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgCode.PadRight(2), 2) Else .LvgCode = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        ' The 30-wide name is converted exactly as in the QDBI branch.
                        If Not LvgName Is Nothing Then .LvgName = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgName.PadRight(30), 30) Else .LvgName = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(30), 30)
                        If Not LvgAbbrName Is Nothing Then .LvgAbbrName = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgAbbrName.PadRight(8), 8) Else .LvgAbbrName = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                        ' The hours value goes to VarToCOMP with 2 and 2, where the QDBI branch
                        ' uses VarToQDBISignedNum. It is one of four numeric conversions that
                        ' differ between the branches; the others are pay rate, audit date and
                        ' audit time.
                        .LvgHrsPerDay = TELTANORNetBase.QSSHPNET.VarToCOMP(LvgHrsPerDay, 2, 2)
                        ' This 2-wide flag is handled the same as in the QDBI branch.
                        If Not LvgHrsDysFlag Is Nothing Then .LvgHrsDysFlag = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgHrsDysFlag.PadRight(2), 2) Else .LvgHrsDysFlag = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        ' Bucket names are ten elements, index 0 into _1, 30 wide. The array must
                        ' exist and hold ten entries, or the Catch below handles the resulting
                        ' exception.
                        If Not LvgBucketName(0) Is Nothing Then .LvgBucketName_1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgBucketName(0).PadRight(30), 30) Else .LvgBucketName_1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(30), 30)
                        If Not LvgBucketName(1) Is Nothing Then .LvgBucketName_2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgBucketName(1).PadRight(30), 30) Else .LvgBucketName_2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(30), 30)
                        If Not LvgBucketName(2) Is Nothing Then .LvgBucketName_3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgBucketName(2).PadRight(30), 30) Else .LvgBucketName_3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(30), 30)
                        If Not LvgBucketName(3) Is Nothing Then .LvgBucketName_4 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgBucketName(3).PadRight(30), 30) Else .LvgBucketName_4 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(30), 30)
                        If Not LvgBucketName(4) Is Nothing Then .LvgBucketName_5 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgBucketName(4).PadRight(30), 30) Else .LvgBucketName_5 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(30), 30)
                        If Not LvgBucketName(5) Is Nothing Then .LvgBucketName_6 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgBucketName(5).PadRight(30), 30) Else .LvgBucketName_6 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(30), 30)
                        If Not LvgBucketName(6) Is Nothing Then .LvgBucketName_7 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgBucketName(6).PadRight(30), 30) Else .LvgBucketName_7 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(30), 30)
                        If Not LvgBucketName(7) Is Nothing Then .LvgBucketName_8 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgBucketName(7).PadRight(30), 30) Else .LvgBucketName_8 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(30), 30)
                        If Not LvgBucketName(8) Is Nothing Then .LvgBucketName_9 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgBucketName(8).PadRight(30), 30) Else .LvgBucketName_9 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(30), 30)
                        ' Index 9 is the last bucket name written in this layout too.
                        If Not LvgBucketName(9) Is Nothing Then .LvgBucketName_10 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgBucketName(9).PadRight(30), 30) Else .LvgBucketName_10 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(30), 30)
                        ' Ten abbreviated bucket names are stored 8 wide, each numbered one above
                        ' its array index.
                        If Not LvgAbbrBcktName(0) Is Nothing Then .LvgAbbrBcktName_1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgAbbrBcktName(0).PadRight(8), 8) Else .LvgAbbrBcktName_1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                        If Not LvgAbbrBcktName(1) Is Nothing Then .LvgAbbrBcktName_2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgAbbrBcktName(1).PadRight(8), 8) Else .LvgAbbrBcktName_2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                        If Not LvgAbbrBcktName(2) Is Nothing Then .LvgAbbrBcktName_3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgAbbrBcktName(2).PadRight(8), 8) Else .LvgAbbrBcktName_3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                        If Not LvgAbbrBcktName(3) Is Nothing Then .LvgAbbrBcktName_4 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgAbbrBcktName(3).PadRight(8), 8) Else .LvgAbbrBcktName_4 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                        If Not LvgAbbrBcktName(4) Is Nothing Then .LvgAbbrBcktName_5 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgAbbrBcktName(4).PadRight(8), 8) Else .LvgAbbrBcktName_5 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                        If Not LvgAbbrBcktName(5) Is Nothing Then .LvgAbbrBcktName_6 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgAbbrBcktName(5).PadRight(8), 8) Else .LvgAbbrBcktName_6 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                        If Not LvgAbbrBcktName(6) Is Nothing Then .LvgAbbrBcktName_7 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgAbbrBcktName(6).PadRight(8), 8) Else .LvgAbbrBcktName_7 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                        If Not LvgAbbrBcktName(7) Is Nothing Then .LvgAbbrBcktName_8 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgAbbrBcktName(7).PadRight(8), 8) Else .LvgAbbrBcktName_8 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                        If Not LvgAbbrBcktName(8) Is Nothing Then .LvgAbbrBcktName_9 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgAbbrBcktName(8).PadRight(8), 8) Else .LvgAbbrBcktName_9 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                        If Not LvgAbbrBcktName(9) Is Nothing Then .LvgAbbrBcktName_10 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgAbbrBcktName(9).PadRight(8), 8) Else .LvgAbbrBcktName_10 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                        ' The unsigned numeric groups LvgSyFrom, LvgSyTo and LvgPaystubMap use
                        ' VarToHPUnsignedNum with 2 and 0 in both branches, so they go through the
                        ' same call with the same arguments whichever key is given.
                        .LvgSyFrom_1 = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(LvgSyFrom(0), 2, 0)
                        .LvgSyFrom_2 = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(LvgSyFrom(1), 2, 0)
                        .LvgSyFrom_3 = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(LvgSyFrom(2), 2, 0)
                        .LvgSyFrom_4 = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(LvgSyFrom(3), 2, 0)
                        .LvgSyFrom_5 = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(LvgSyFrom(4), 2, 0)
                        .LvgSyFrom_6 = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(LvgSyFrom(5), 2, 0)
                        .LvgSyFrom_7 = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(LvgSyFrom(6), 2, 0)
                        .LvgSyFrom_8 = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(LvgSyFrom(7), 2, 0)
                        .LvgSyFrom_9 = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(LvgSyFrom(8), 2, 0)
                        .LvgSyFrom_10 = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(LvgSyFrom(9), 2, 0)
                        .LvgSyFrom_11 = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(LvgSyFrom(10), 2, 0)
                        ' This is the twelfth LvgSyFrom element, index 11.
                        .LvgSyFrom_12 = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(LvgSyFrom(11), 2, 0)
                        ' LvgSyTo holds twelve elements, paired by index with LvgSyFrom.
                        .LvgSyTo_1 = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(LvgSyTo(0), 2, 0)
                        .LvgSyTo_2 = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(LvgSyTo(1), 2, 0)
                        .LvgSyTo_3 = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(LvgSyTo(2), 2, 0)
                        .LvgSyTo_4 = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(LvgSyTo(3), 2, 0)
                        .LvgSyTo_5 = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(LvgSyTo(4), 2, 0)
                        .LvgSyTo_6 = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(LvgSyTo(5), 2, 0)
                        .LvgSyTo_7 = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(LvgSyTo(6), 2, 0)
                        .LvgSyTo_8 = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(LvgSyTo(7), 2, 0)
                        .LvgSyTo_9 = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(LvgSyTo(8), 2, 0)
                        .LvgSyTo_10 = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(LvgSyTo(9), 2, 0)
                        .LvgSyTo_11 = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(LvgSyTo(10), 2, 0)
                        ' Index 11 completes LvgSyTo; arrays shorter than twelve fail before this
                        ' line.
                        .LvgSyTo_12 = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(LvgSyTo(11), 2, 0)
                        ' LvgSyCode holds twelve 2-wide strings, with Nothing elements becoming
                        ' spaces.
                        If Not LvgSyCode(0) Is Nothing Then .LvgSyCode_1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgSyCode(0).PadRight(2), 2) Else .LvgSyCode_1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Not LvgSyCode(1) Is Nothing Then .LvgSyCode_2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgSyCode(1).PadRight(2), 2) Else .LvgSyCode_2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Not LvgSyCode(2) Is Nothing Then .LvgSyCode_3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgSyCode(2).PadRight(2), 2) Else .LvgSyCode_3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Not LvgSyCode(3) Is Nothing Then .LvgSyCode_4 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgSyCode(3).PadRight(2), 2) Else .LvgSyCode_4 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Not LvgSyCode(4) Is Nothing Then .LvgSyCode_5 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgSyCode(4).PadRight(2), 2) Else .LvgSyCode_5 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Not LvgSyCode(5) Is Nothing Then .LvgSyCode_6 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgSyCode(5).PadRight(2), 2) Else .LvgSyCode_6 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Not LvgSyCode(6) Is Nothing Then .LvgSyCode_7 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgSyCode(6).PadRight(2), 2) Else .LvgSyCode_7 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Not LvgSyCode(7) Is Nothing Then .LvgSyCode_8 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgSyCode(7).PadRight(2), 2) Else .LvgSyCode_8 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Not LvgSyCode(8) Is Nothing Then .LvgSyCode_9 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgSyCode(8).PadRight(2), 2) Else .LvgSyCode_9 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Not LvgSyCode(9) Is Nothing Then .LvgSyCode_10 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgSyCode(9).PadRight(2), 2) Else .LvgSyCode_10 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Not LvgSyCode(10) Is Nothing Then .LvgSyCode_11 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgSyCode(10).PadRight(2), 2) Else .LvgSyCode_11 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        ' This is the last LvgSyCode element.
                        If Not LvgSyCode(11) Is Nothing Then .LvgSyCode_12 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgSyCode(11).PadRight(2), 2) Else .LvgSyCode_12 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        ' The paystub map holds ten entries, each converted as unsigned with 2 and
                        ' 0.
                        .LvgPaystubMap_1 = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(LvgPaystubMap(0), 2, 0)
                        .LvgPaystubMap_2 = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(LvgPaystubMap(1), 2, 0)
                        .LvgPaystubMap_3 = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(LvgPaystubMap(2), 2, 0)
                        .LvgPaystubMap_4 = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(LvgPaystubMap(3), 2, 0)
                        .LvgPaystubMap_5 = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(LvgPaystubMap(4), 2, 0)
                        .LvgPaystubMap_6 = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(LvgPaystubMap(5), 2, 0)
                        .LvgPaystubMap_7 = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(LvgPaystubMap(6), 2, 0)
                        .LvgPaystubMap_8 = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(LvgPaystubMap(7), 2, 0)
                        .LvgPaystubMap_9 = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(LvgPaystubMap(8), 2, 0)
                        ' Index 9 into _10 ends the paystub map.
                        .LvgPaystubMap_10 = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(LvgPaystubMap(9), 2, 0)
                        ' Pay rate goes through VarToCOMP3 with 5 and 2 in this layout, instead of
                        ' VarToQDBISignedNum as in the QDBI branch. No Nothing check precedes it.
                        .LvgPayRate = TELTANORNetBase.QSSHPNET.VarToCOMP3(LvgPayRate, 5, 2)
                        ' LvgRcAcr holds ten 2-wide strings. This group and the four that follow
                        ' match the QDBI branch field for field.
                        If Not LvgRcAcr(0) Is Nothing Then .LvgRcAcr_1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgRcAcr(0).PadRight(2), 2) Else .LvgRcAcr_1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Not LvgRcAcr(1) Is Nothing Then .LvgRcAcr_2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgRcAcr(1).PadRight(2), 2) Else .LvgRcAcr_2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Not LvgRcAcr(2) Is Nothing Then .LvgRcAcr_3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgRcAcr(2).PadRight(2), 2) Else .LvgRcAcr_3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Not LvgRcAcr(3) Is Nothing Then .LvgRcAcr_4 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgRcAcr(3).PadRight(2), 2) Else .LvgRcAcr_4 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Not LvgRcAcr(4) Is Nothing Then .LvgRcAcr_5 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgRcAcr(4).PadRight(2), 2) Else .LvgRcAcr_5 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Not LvgRcAcr(5) Is Nothing Then .LvgRcAcr_6 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgRcAcr(5).PadRight(2), 2) Else .LvgRcAcr_6 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Not LvgRcAcr(6) Is Nothing Then .LvgRcAcr_7 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgRcAcr(6).PadRight(2), 2) Else .LvgRcAcr_7 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Not LvgRcAcr(7) Is Nothing Then .LvgRcAcr_8 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgRcAcr(7).PadRight(2), 2) Else .LvgRcAcr_8 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Not LvgRcAcr(8) Is Nothing Then .LvgRcAcr_9 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgRcAcr(8).PadRight(2), 2) Else .LvgRcAcr_9 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Not LvgRcAcr(9) Is Nothing Then .LvgRcAcr_10 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgRcAcr(9).PadRight(2), 2) Else .LvgRcAcr_10 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        ' LvgRcRes holds ten 2-wide strings.
                        If Not LvgRcRes(0) Is Nothing Then .LvgRcRes_1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgRcRes(0).PadRight(2), 2) Else .LvgRcRes_1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Not LvgRcRes(1) Is Nothing Then .LvgRcRes_2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgRcRes(1).PadRight(2), 2) Else .LvgRcRes_2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Not LvgRcRes(2) Is Nothing Then .LvgRcRes_3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgRcRes(2).PadRight(2), 2) Else .LvgRcRes_3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Not LvgRcRes(3) Is Nothing Then .LvgRcRes_4 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgRcRes(3).PadRight(2), 2) Else .LvgRcRes_4 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Not LvgRcRes(4) Is Nothing Then .LvgRcRes_5 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgRcRes(4).PadRight(2), 2) Else .LvgRcRes_5 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Not LvgRcRes(5) Is Nothing Then .LvgRcRes_6 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgRcRes(5).PadRight(2), 2) Else .LvgRcRes_6 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Not LvgRcRes(6) Is Nothing Then .LvgRcRes_7 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgRcRes(6).PadRight(2), 2) Else .LvgRcRes_7 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Not LvgRcRes(7) Is Nothing Then .LvgRcRes_8 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgRcRes(7).PadRight(2), 2) Else .LvgRcRes_8 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Not LvgRcRes(8) Is Nothing Then .LvgRcRes_9 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgRcRes(8).PadRight(2), 2) Else .LvgRcRes_9 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Not LvgRcRes(9) Is Nothing Then .LvgRcRes_10 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgRcRes(9).PadRight(2), 2) Else .LvgRcRes_10 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        ' LvgRcBal holds ten 2-wide strings.
                        If Not LvgRcBal(0) Is Nothing Then .LvgRcBal_1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgRcBal(0).PadRight(2), 2) Else .LvgRcBal_1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Not LvgRcBal(1) Is Nothing Then .LvgRcBal_2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgRcBal(1).PadRight(2), 2) Else .LvgRcBal_2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Not LvgRcBal(2) Is Nothing Then .LvgRcBal_3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgRcBal(2).PadRight(2), 2) Else .LvgRcBal_3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Not LvgRcBal(3) Is Nothing Then .LvgRcBal_4 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgRcBal(3).PadRight(2), 2) Else .LvgRcBal_4 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Not LvgRcBal(4) Is Nothing Then .LvgRcBal_5 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgRcBal(4).PadRight(2), 2) Else .LvgRcBal_5 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Not LvgRcBal(5) Is Nothing Then .LvgRcBal_6 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgRcBal(5).PadRight(2), 2) Else .LvgRcBal_6 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Not LvgRcBal(6) Is Nothing Then .LvgRcBal_7 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgRcBal(6).PadRight(2), 2) Else .LvgRcBal_7 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Not LvgRcBal(7) Is Nothing Then .LvgRcBal_8 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgRcBal(7).PadRight(2), 2) Else .LvgRcBal_8 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Not LvgRcBal(8) Is Nothing Then .LvgRcBal_9 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgRcBal(8).PadRight(2), 2) Else .LvgRcBal_9 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Not LvgRcBal(9) Is Nothing Then .LvgRcBal_10 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgRcBal(9).PadRight(2), 2) Else .LvgRcBal_10 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        ' LvgNegativeFlag holds ten 2-wide strings.
                        If Not LvgNegativeFlag(0) Is Nothing Then .LvgNegativeFlag_1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgNegativeFlag(0).PadRight(2), 2) Else .LvgNegativeFlag_1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Not LvgNegativeFlag(1) Is Nothing Then .LvgNegativeFlag_2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgNegativeFlag(1).PadRight(2), 2) Else .LvgNegativeFlag_2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Not LvgNegativeFlag(2) Is Nothing Then .LvgNegativeFlag_3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgNegativeFlag(2).PadRight(2), 2) Else .LvgNegativeFlag_3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Not LvgNegativeFlag(3) Is Nothing Then .LvgNegativeFlag_4 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgNegativeFlag(3).PadRight(2), 2) Else .LvgNegativeFlag_4 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Not LvgNegativeFlag(4) Is Nothing Then .LvgNegativeFlag_5 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgNegativeFlag(4).PadRight(2), 2) Else .LvgNegativeFlag_5 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Not LvgNegativeFlag(5) Is Nothing Then .LvgNegativeFlag_6 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgNegativeFlag(5).PadRight(2), 2) Else .LvgNegativeFlag_6 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Not LvgNegativeFlag(6) Is Nothing Then .LvgNegativeFlag_7 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgNegativeFlag(6).PadRight(2), 2) Else .LvgNegativeFlag_7 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Not LvgNegativeFlag(7) Is Nothing Then .LvgNegativeFlag_8 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgNegativeFlag(7).PadRight(2), 2) Else .LvgNegativeFlag_8 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Not LvgNegativeFlag(8) Is Nothing Then .LvgNegativeFlag_9 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgNegativeFlag(8).PadRight(2), 2) Else .LvgNegativeFlag_9 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Not LvgNegativeFlag(9) Is Nothing Then .LvgNegativeFlag_10 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgNegativeFlag(9).PadRight(2), 2) Else .LvgNegativeFlag_10 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        ' The audit id is given a 4-wide field in this layout, half of the 8 used
                        ' for QDBI. Since PadRight never shortens, a 6-character id reaches
                        ' VBStrToHPStr at 6 characters with a width argument of 4.
                        If Not LvgAuditId Is Nothing Then .LvgAuditId = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgAuditId.PadRight(4), 4) Else .LvgAuditId = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                        ' VBDateToCOMP converts the audit date for this layout in place of
                        ' VBDateToHPUnsignedNum.
                        .LvgAuditDate = TELTANORNetBase.QSSHPNET.VBDateToCOMP(LvgAuditDate)
                        ' Audit time is converted with VarToCOMP and the arguments 8 and 0.
                        .LvgAuditTime = TELTANORNetBase.QSSHPNET.VarToCOMP(LvgAuditTime, 8, 0)
                        ' This 1-wide flag becomes a single space when it is Nothing or empty.
                        If Not LvgAutoDockFlag Is Nothing Then .LvgAutoDockFlag = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgAutoDockFlag.PadRight(1), 1) Else .LvgAutoDockFlag = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        ' LvgRfu is 1 wide and follows the same rule.
                        If Not LvgRfu Is Nothing Then .LvgRfu = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgRfu.PadRight(1), 1) Else .LvgRfu = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        ' LvgRcOvr, the last ten-element 2-wide group, again comes after the audit
                        ' fields.
                        If Not LvgRcOvr(0) Is Nothing Then .LvgRcOvr_1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgRcOvr(0).PadRight(2), 2) Else .LvgRcOvr_1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Not LvgRcOvr(1) Is Nothing Then .LvgRcOvr_2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgRcOvr(1).PadRight(2), 2) Else .LvgRcOvr_2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Not LvgRcOvr(2) Is Nothing Then .LvgRcOvr_3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgRcOvr(2).PadRight(2), 2) Else .LvgRcOvr_3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Not LvgRcOvr(3) Is Nothing Then .LvgRcOvr_4 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgRcOvr(3).PadRight(2), 2) Else .LvgRcOvr_4 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Not LvgRcOvr(4) Is Nothing Then .LvgRcOvr_5 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgRcOvr(4).PadRight(2), 2) Else .LvgRcOvr_5 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Not LvgRcOvr(5) Is Nothing Then .LvgRcOvr_6 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgRcOvr(5).PadRight(2), 2) Else .LvgRcOvr_6 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Not LvgRcOvr(6) Is Nothing Then .LvgRcOvr_7 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgRcOvr(6).PadRight(2), 2) Else .LvgRcOvr_7 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Not LvgRcOvr(7) Is Nothing Then .LvgRcOvr_8 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgRcOvr(7).PadRight(2), 2) Else .LvgRcOvr_8 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Not LvgRcOvr(8) Is Nothing Then .LvgRcOvr_9 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgRcOvr(8).PadRight(2), 2) Else .LvgRcOvr_9 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        ' This is the final member assignment in the HP layout.
                        If Not LvgRcOvr(9) Is Nothing Then .LvgRcOvr_10 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LvgRcOvr(9).PadRight(2), 2) Else .LvgRcOvr_10 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                    End With
                    ' The text returned comes from sHPInt's own AsString over the members set
                    ' above.
                    Return sHPInt.AsString
                Catch e As Exception
                    ' This is the same message box as in the QDBI branch. Its text names the class
                    ' and structure but not which branch or field failed.
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>M_ABT_LV_GROUP.  message>" &
                    e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    ' The exception is rethrown as ApplicationException with the message and stack
                    ' trace folded into the message text, so callers of either branch see the same
                    ' exception type.
                    Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>M_ABT_LV_GROUP.  message>" &
                    e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End If

        End Function

    End Structure
End Class
