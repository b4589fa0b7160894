' Packs one M_PC_BONUS_CODE record into a fixed-width string in one of two layouts, chosen by a
' format argument. "QDBI" fills the sQDBIInt buffer, and any other value fills sHPInt. Each member
' is converted by a QSSHPNET helper to a character array of a set width and stored in the matching
' buffer field. The buffer's own AsString then produces the result. The two layouts use different
' helpers for the numbers, and different widths for MpbDiNo, MpbYrNo and MpbAuditId; only the
' sHPInt path writes MpbRfu. Any failure shows a message box and is rethrown as an
' ApplicationException.
Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetShared

Partial Public Class PERPAY

    Partial Public Structure M_PC_BONUS_CODE
		Implements IMasterfileRetriever

#Region "   Subroutine - AsString"

        ''' <summary>
        ''' Implements IMasterfileRetriever.AsString, so callers that hold the record only through
        ''' that interface get this packing. The result depends only on the member values at call
        ''' time. Every buffer field that the chosen branch sets is overwritten on each call, so
        ''' those fields reflect the latest call and never accumulate data across calls.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.AsString
            ' Stays unassigned until the chosen buffer's AsString succeeds. Every failure path
            ' leaves by Throw, so the Return at the end is reached only after an assignment.
            Dim returnValue As String
            ' Normalizes the selector so that case and surrounding blanks don't matter. " qdbi "
            ' and "QDBI" both pick the first branch, while "QDB", an empty string or any other
            ' text falls through to the second layout.
            Dim DataFormatUCase As String = Trim(UCase(DataFormatString))
            ' Exact comparison against the normalized selector. No other format name is
            ' recognized, so the Else branch serves as the default layout.
            If DataFormatUCase = "QDBI" Then
                ' The Try covers the whole packing, so an exception from any helper or array index
                ' aborts the call before returnValue is set. No partial string is ever returned.
                Try
                    ' With targets sQDBIInt directly, so each .Field assignment writes into that
                    ' buffer in place. The unqualified names on the right side are this
                    ' structure's own member values.
                    With sQDBIInt
                        ' MpbDiNo goes to width 3 here, not 2 as in the other layout, and passes
                        ' through InflateString with "0" and False instead of VBStrToHPStr.
                        ' Nothing is replaced by three spaces, and an empty string pads to the
                        ' same three spaces, so both reach the helper identically. For example,
                        ' "7" becomes "7  " before InflateString sees it.
                        If Not MpbDiNo Is Nothing Then .MpbDiNo = QSSHPNET.InflateString(MpbDiNo.PadRight(3), 3, "0", False).ToCharArray Else .MpbDiNo = QSSHPNET.InflateString(Space(3), 3, "0", False).ToCharArray
                        ' MpbYrNo is padded to 4 and converted by VBStrToQDBIYear with "XXXX" as
                        ' its second argument. The other layout instead treats the same member as
                        ' a plain 2-character string. Nothing becomes four spaces here.
                        If Not MpbYrNo Is Nothing Then .MpbYrNo = QSSHPNET.VBStrToQDBIYear(MpbYrNo.PadRight(4), "XXXX").ToCharArray Else .MpbYrNo = QSSHPNET.VBStrToQDBIYear(Space(4), "XXXX").ToCharArray
                        ' This is the pattern for text members in both layouts: PadRight to the
                        ' field width (or Space of that width when the member is Nothing), then
                        ' VBStrToHPStr with the same width. PadRight only lengthens, so "AB"
                        ' becomes "AB    ". A value longer than 6 reaches the helper at full
                        ' length, and fitting it to 6 is left to VBStrToHPStr.
                        If Not MpbCode Is Nothing Then .MpbCode = QSSHPNET.VBStrToHPStr(MpbCode.PadRight(6), 6).ToCharArray Else .MpbCode = QSSHPNET.VBStrToHPStr(Space(6), 6).ToCharArray
                        ' The date has no Nothing check, unlike the string members, and goes
                        ' straight to VBDateToHPUnsignedNum. The other layout sends the same value
                        ' to VBDateToCOMP instead, so the two outputs for this field are built by
                        ' different helpers.
                        .MpbAuditDate = QSSHPNET.VBDateToHPUnsignedNum(MpbAuditDate).ToCharArray
                        ' MpbAuditTime is passed with the arguments 8 and 0. The other branch
                        ' passes the same pair to VarToCOMP, so the two layouts agree on these
                        ' arguments and differ only in the helper.
                        .MpbAuditTime = QSSHPNET.VarToHPUnsignedNum(MpbAuditTime, 8, 0).ToCharArray
                        ' MpbAuditId is 8 characters in this layout but 4 in the other. A
                        ' 6-character id is padded with two spaces here, while in the other branch
                        ' it passes at full length to a width-4 conversion.
                        If Not MpbAuditId Is Nothing Then .MpbAuditId = QSSHPNET.VBStrToHPStr(MpbAuditId.PadRight(8), 8).ToCharArray Else .MpbAuditId = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                        ' MpbName keeps width 30 in both layouts. A name that is Nothing becomes
                        ' 30 spaces, so the field is never left holding text from an earlier call.
                        If Not MpbName Is Nothing Then .MpbName = QSSHPNET.VBStrToHPStr(MpbName.PadRight(30), 30).ToCharArray Else .MpbName = QSSHPNET.VBStrToHPStr(Space(30), 30).ToCharArray
                        ' MpbAbbr uses width 8 in both layouts, with the same Nothing-to-spaces
                        ' substitution.
                        If Not MpbAbbr Is Nothing Then .MpbAbbr = QSSHPNET.VBStrToHPStr(MpbAbbr.PadRight(8), 8).ToCharArray Else .MpbAbbr = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                        ' MpbType and MpbRule on the next line are both 4-character text fields
                        ' with identical handling in the two branches.
                        If Not MpbType Is Nothing Then .MpbType = QSSHPNET.VBStrToHPStr(MpbType.PadRight(4), 4).ToCharArray Else .MpbType = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                        If Not MpbRule Is Nothing Then .MpbRule = QSSHPNET.VBStrToHPStr(MpbRule.PadRight(4), 4).ToCharArray Else .MpbRule = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                        ' The twenty amounts are unrolled by index: element n goes to
                        ' .MpbAmount_(n+1), so MpbAmount(0) lands in .MpbAmount_1 and
                        ' MpbAmount(19) in .MpbAmount_20. Each uses VarToQDBISignedNum with 5 and
                        ' 2, matching the 5 and 2 given to VarToCOMP3 in the other branch. There
                        ' is no Nothing check. If MpbAmount is Nothing or has fewer than 20
                        ' elements, the indexing throws and the Catch below reports it.
                        .MpbAmount_1 = QSSHPNET.VarToQDBISignedNum(MpbAmount(0), 5, 2).ToCharArray
                        .MpbAmount_2 = QSSHPNET.VarToQDBISignedNum(MpbAmount(1), 5, 2).ToCharArray
                        .MpbAmount_3 = QSSHPNET.VarToQDBISignedNum(MpbAmount(2), 5, 2).ToCharArray
                        .MpbAmount_4 = QSSHPNET.VarToQDBISignedNum(MpbAmount(3), 5, 2).ToCharArray
                        .MpbAmount_5 = QSSHPNET.VarToQDBISignedNum(MpbAmount(4), 5, 2).ToCharArray
                        .MpbAmount_6 = QSSHPNET.VarToQDBISignedNum(MpbAmount(5), 5, 2).ToCharArray
                        .MpbAmount_7 = QSSHPNET.VarToQDBISignedNum(MpbAmount(6), 5, 2).ToCharArray
                        .MpbAmount_8 = QSSHPNET.VarToQDBISignedNum(MpbAmount(7), 5, 2).ToCharArray
                        .MpbAmount_9 = QSSHPNET.VarToQDBISignedNum(MpbAmount(8), 5, 2).ToCharArray
                        .MpbAmount_10 = QSSHPNET.VarToQDBISignedNum(MpbAmount(9), 5, 2).ToCharArray
                        .MpbAmount_11 = QSSHPNET.VarToQDBISignedNum(MpbAmount(10), 5, 2).ToCharArray
                        .MpbAmount_12 = QSSHPNET.VarToQDBISignedNum(MpbAmount(11), 5, 2).ToCharArray
                        .MpbAmount_13 = QSSHPNET.VarToQDBISignedNum(MpbAmount(12), 5, 2).ToCharArray
                        .MpbAmount_14 = QSSHPNET.VarToQDBISignedNum(MpbAmount(13), 5, 2).ToCharArray
                        .MpbAmount_15 = QSSHPNET.VarToQDBISignedNum(MpbAmount(14), 5, 2).ToCharArray
                        .MpbAmount_16 = QSSHPNET.VarToQDBISignedNum(MpbAmount(15), 5, 2).ToCharArray
                        .MpbAmount_17 = QSSHPNET.VarToQDBISignedNum(MpbAmount(16), 5, 2).ToCharArray
                        .MpbAmount_18 = QSSHPNET.VarToQDBISignedNum(MpbAmount(17), 5, 2).ToCharArray
                        .MpbAmount_19 = QSSHPNET.VarToQDBISignedNum(MpbAmount(18), 5, 2).ToCharArray
                        .MpbAmount_20 = QSSHPNET.VarToQDBISignedNum(MpbAmount(19), 5, 2).ToCharArray
                        ' Level codes follow the same offset-by-one mapping as the amounts
                        ' (MpbLevel(0) to .MpbLevel_1). Because they are strings, each element is
                        ' checked for Nothing on its own: a missing element becomes four spaces
                        ' while its neighbours keep their values. The array itself must still
                        ' reach index 19.
                        If Not MpbLevel(0) Is Nothing Then .MpbLevel_1 = QSSHPNET.VBStrToHPStr(MpbLevel(0).PadRight(4), 4).ToCharArray Else .MpbLevel_1 = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                        If Not MpbLevel(1) Is Nothing Then .MpbLevel_2 = QSSHPNET.VBStrToHPStr(MpbLevel(1).PadRight(4), 4).ToCharArray Else .MpbLevel_2 = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                        If Not MpbLevel(2) Is Nothing Then .MpbLevel_3 = QSSHPNET.VBStrToHPStr(MpbLevel(2).PadRight(4), 4).ToCharArray Else .MpbLevel_3 = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                        If Not MpbLevel(3) Is Nothing Then .MpbLevel_4 = QSSHPNET.VBStrToHPStr(MpbLevel(3).PadRight(4), 4).ToCharArray Else .MpbLevel_4 = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                        If Not MpbLevel(4) Is Nothing Then .MpbLevel_5 = QSSHPNET.VBStrToHPStr(MpbLevel(4).PadRight(4), 4).ToCharArray Else .MpbLevel_5 = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                        If Not MpbLevel(5) Is Nothing Then .MpbLevel_6 = QSSHPNET.VBStrToHPStr(MpbLevel(5).PadRight(4), 4).ToCharArray Else .MpbLevel_6 = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                        If Not MpbLevel(6) Is Nothing Then .MpbLevel_7 = QSSHPNET.VBStrToHPStr(MpbLevel(6).PadRight(4), 4).ToCharArray Else .MpbLevel_7 = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                        If Not MpbLevel(7) Is Nothing Then .MpbLevel_8 = QSSHPNET.VBStrToHPStr(MpbLevel(7).PadRight(4), 4).ToCharArray Else .MpbLevel_8 = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                        If Not MpbLevel(8) Is Nothing Then .MpbLevel_9 = QSSHPNET.VBStrToHPStr(MpbLevel(8).PadRight(4), 4).ToCharArray Else .MpbLevel_9 = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                        If Not MpbLevel(9) Is Nothing Then .MpbLevel_10 = QSSHPNET.VBStrToHPStr(MpbLevel(9).PadRight(4), 4).ToCharArray Else .MpbLevel_10 = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                        If Not MpbLevel(10) Is Nothing Then .MpbLevel_11 = QSSHPNET.VBStrToHPStr(MpbLevel(10).PadRight(4), 4).ToCharArray Else .MpbLevel_11 = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                        If Not MpbLevel(11) Is Nothing Then .MpbLevel_12 = QSSHPNET.VBStrToHPStr(MpbLevel(11).PadRight(4), 4).ToCharArray Else .MpbLevel_12 = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                        If Not MpbLevel(12) Is Nothing Then .MpbLevel_13 = QSSHPNET.VBStrToHPStr(MpbLevel(12).PadRight(4), 4).ToCharArray Else .MpbLevel_13 = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                        If Not MpbLevel(13) Is Nothing Then .MpbLevel_14 = QSSHPNET.VBStrToHPStr(MpbLevel(13).PadRight(4), 4).ToCharArray Else .MpbLevel_14 = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                        If Not MpbLevel(14) Is Nothing Then .MpbLevel_15 = QSSHPNET.VBStrToHPStr(MpbLevel(14).PadRight(4), 4).ToCharArray Else .MpbLevel_15 = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                        If Not MpbLevel(15) Is Nothing Then .MpbLevel_16 = QSSHPNET.VBStrToHPStr(MpbLevel(15).PadRight(4), 4).ToCharArray Else .MpbLevel_16 = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                        If Not MpbLevel(16) Is Nothing Then .MpbLevel_17 = QSSHPNET.VBStrToHPStr(MpbLevel(16).PadRight(4), 4).ToCharArray Else .MpbLevel_17 = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                        If Not MpbLevel(17) Is Nothing Then .MpbLevel_18 = QSSHPNET.VBStrToHPStr(MpbLevel(17).PadRight(4), 4).ToCharArray Else .MpbLevel_18 = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                        If Not MpbLevel(18) Is Nothing Then .MpbLevel_19 = QSSHPNET.VBStrToHPStr(MpbLevel(18).PadRight(4), 4).ToCharArray Else .MpbLevel_19 = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                        If Not MpbLevel(19) Is Nothing Then .MpbLevel_20 = QSSHPNET.VBStrToHPStr(MpbLevel(19).PadRight(4), 4).ToCharArray Else .MpbLevel_20 = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                        ' Twenty 6-character level bonus codes, with the same index mapping and
                        ' per-element Nothing handling as MpbLevel. The width 6 matches that of
                        ' MpbCode and MpbDefPayBonusCode.
                        If Not MpbLevelBonusCode(0) Is Nothing Then .MpbLevelBonusCode_1 = QSSHPNET.VBStrToHPStr(MpbLevelBonusCode(0).PadRight(6), 6).ToCharArray Else .MpbLevelBonusCode_1 = QSSHPNET.VBStrToHPStr(Space(6), 6).ToCharArray
                        If Not MpbLevelBonusCode(1) Is Nothing Then .MpbLevelBonusCode_2 = QSSHPNET.VBStrToHPStr(MpbLevelBonusCode(1).PadRight(6), 6).ToCharArray Else .MpbLevelBonusCode_2 = QSSHPNET.VBStrToHPStr(Space(6), 6).ToCharArray
                        If Not MpbLevelBonusCode(2) Is Nothing Then .MpbLevelBonusCode_3 = QSSHPNET.VBStrToHPStr(MpbLevelBonusCode(2).PadRight(6), 6).ToCharArray Else .MpbLevelBonusCode_3 = QSSHPNET.VBStrToHPStr(Space(6), 6).ToCharArray
                        If Not MpbLevelBonusCode(3) Is Nothing Then .MpbLevelBonusCode_4 = QSSHPNET.VBStrToHPStr(MpbLevelBonusCode(3).PadRight(6), 6).ToCharArray Else .MpbLevelBonusCode_4 = QSSHPNET.VBStrToHPStr(Space(6), 6).ToCharArray
                        If Not MpbLevelBonusCode(4) Is Nothing Then .MpbLevelBonusCode_5 = QSSHPNET.VBStrToHPStr(MpbLevelBonusCode(4).PadRight(6), 6).ToCharArray Else .MpbLevelBonusCode_5 = QSSHPNET.VBStrToHPStr(Space(6), 6).ToCharArray
                        If Not MpbLevelBonusCode(5) Is Nothing Then .MpbLevelBonusCode_6 = QSSHPNET.VBStrToHPStr(MpbLevelBonusCode(5).PadRight(6), 6).ToCharArray Else .MpbLevelBonusCode_6 = QSSHPNET.VBStrToHPStr(Space(6), 6).ToCharArray
                        If Not MpbLevelBonusCode(6) Is Nothing Then .MpbLevelBonusCode_7 = QSSHPNET.VBStrToHPStr(MpbLevelBonusCode(6).PadRight(6), 6).ToCharArray Else .MpbLevelBonusCode_7 = QSSHPNET.VBStrToHPStr(Space(6), 6).ToCharArray
                        If Not MpbLevelBonusCode(7) Is Nothing Then .MpbLevelBonusCode_8 = QSSHPNET.VBStrToHPStr(MpbLevelBonusCode(7).PadRight(6), 6).ToCharArray Else .MpbLevelBonusCode_8 = QSSHPNET.VBStrToHPStr(Space(6), 6).ToCharArray
                        If Not MpbLevelBonusCode(8) Is Nothing Then .MpbLevelBonusCode_9 = QSSHPNET.VBStrToHPStr(MpbLevelBonusCode(8).PadRight(6), 6).ToCharArray Else .MpbLevelBonusCode_9 = QSSHPNET.VBStrToHPStr(Space(6), 6).ToCharArray
                        If Not MpbLevelBonusCode(9) Is Nothing Then .MpbLevelBonusCode_10 = QSSHPNET.VBStrToHPStr(MpbLevelBonusCode(9).PadRight(6), 6).ToCharArray Else .MpbLevelBonusCode_10 = QSSHPNET.VBStrToHPStr(Space(6), 6).ToCharArray
                        If Not MpbLevelBonusCode(10) Is Nothing Then .MpbLevelBonusCode_11 = QSSHPNET.VBStrToHPStr(MpbLevelBonusCode(10).PadRight(6), 6).ToCharArray Else .MpbLevelBonusCode_11 = QSSHPNET.VBStrToHPStr(Space(6), 6).ToCharArray
                        If Not MpbLevelBonusCode(11) Is Nothing Then .MpbLevelBonusCode_12 = QSSHPNET.VBStrToHPStr(MpbLevelBonusCode(11).PadRight(6), 6).ToCharArray Else .MpbLevelBonusCode_12 = QSSHPNET.VBStrToHPStr(Space(6), 6).ToCharArray
                        If Not MpbLevelBonusCode(12) Is Nothing Then .MpbLevelBonusCode_13 = QSSHPNET.VBStrToHPStr(MpbLevelBonusCode(12).PadRight(6), 6).ToCharArray Else .MpbLevelBonusCode_13 = QSSHPNET.VBStrToHPStr(Space(6), 6).ToCharArray
                        If Not MpbLevelBonusCode(13) Is Nothing Then .MpbLevelBonusCode_14 = QSSHPNET.VBStrToHPStr(MpbLevelBonusCode(13).PadRight(6), 6).ToCharArray Else .MpbLevelBonusCode_14 = QSSHPNET.VBStrToHPStr(Space(6), 6).ToCharArray
                        If Not MpbLevelBonusCode(14) Is Nothing Then .MpbLevelBonusCode_15 = QSSHPNET.VBStrToHPStr(MpbLevelBonusCode(14).PadRight(6), 6).ToCharArray Else .MpbLevelBonusCode_15 = QSSHPNET.VBStrToHPStr(Space(6), 6).ToCharArray
                        If Not MpbLevelBonusCode(15) Is Nothing Then .MpbLevelBonusCode_16 = QSSHPNET.VBStrToHPStr(MpbLevelBonusCode(15).PadRight(6), 6).ToCharArray Else .MpbLevelBonusCode_16 = QSSHPNET.VBStrToHPStr(Space(6), 6).ToCharArray
                        If Not MpbLevelBonusCode(16) Is Nothing Then .MpbLevelBonusCode_17 = QSSHPNET.VBStrToHPStr(MpbLevelBonusCode(16).PadRight(6), 6).ToCharArray Else .MpbLevelBonusCode_17 = QSSHPNET.VBStrToHPStr(Space(6), 6).ToCharArray
                        If Not MpbLevelBonusCode(17) Is Nothing Then .MpbLevelBonusCode_18 = QSSHPNET.VBStrToHPStr(MpbLevelBonusCode(17).PadRight(6), 6).ToCharArray Else .MpbLevelBonusCode_18 = QSSHPNET.VBStrToHPStr(Space(6), 6).ToCharArray
                        If Not MpbLevelBonusCode(18) Is Nothing Then .MpbLevelBonusCode_19 = QSSHPNET.VBStrToHPStr(MpbLevelBonusCode(18).PadRight(6), 6).ToCharArray Else .MpbLevelBonusCode_19 = QSSHPNET.VBStrToHPStr(Space(6), 6).ToCharArray
                        If Not MpbLevelBonusCode(19) Is Nothing Then .MpbLevelBonusCode_20 = QSSHPNET.VBStrToHPStr(MpbLevelBonusCode(19).PadRight(6), 6).ToCharArray Else .MpbLevelBonusCode_20 = QSSHPNET.VBStrToHPStr(Space(6), 6).ToCharArray
                        ' The single-character flags pad to width 1. Nothing or "" becomes one
                        ' space and "Y" stays "Y", but a longer value such as "YES" reaches
                        ' VBStrToHPStr unchanged, with width 1.
                        If Not MpbProrateFlag Is Nothing Then .MpbProrateFlag = QSSHPNET.VBStrToHPStr(MpbProrateFlag.PadRight(1), 1).ToCharArray Else .MpbProrateFlag = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        If Not MpbUseFteFlag Is Nothing Then .MpbUseFteFlag = QSSHPNET.VBStrToHPStr(MpbUseFteFlag.PadRight(1), 1).ToCharArray Else .MpbUseFteFlag = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        If Not MpbPayrollLoadFlag Is Nothing Then .MpbPayrollLoadFlag = QSSHPNET.VBStrToHPStr(MpbPayrollLoadFlag.PadRight(1), 1).ToCharArray Else .MpbPayrollLoadFlag = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        If Not MpbDPFlag Is Nothing Then .MpbDPFlag = QSSHPNET.VBStrToHPStr(MpbDPFlag.PadRight(1), 1).ToCharArray Else .MpbDPFlag = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        If Not MpbClassFlag Is Nothing Then .MpbClassFlag = QSSHPNET.VBStrToHPStr(MpbClassFlag.PadRight(1), 1).ToCharArray Else .MpbClassFlag = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        If Not MpbInclInHistFlag Is Nothing Then .MpbInclInHistFlag = QSSHPNET.VBStrToHPStr(MpbInclInHistFlag.PadRight(1), 1).ToCharArray Else .MpbInclInHistFlag = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        ' MpbFlagsRfu is a 4-character text field, handled like the other strings
                        ' in both layouts.
                        If Not MpbFlagsRfu Is Nothing Then .MpbFlagsRfu = QSSHPNET.VBStrToHPStr(MpbFlagsRfu.PadRight(4), 4).ToCharArray Else .MpbFlagsRfu = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                        ' MpbDefPayBonusCode is 6 characters wide in both layouts, so a code
                        ' copied between it and MpbCode or a level bonus code keeps the same
                        ' padding.
                        If Not MpbDefPayBonusCode Is Nothing Then .MpbDefPayBonusCode = QSSHPNET.VBStrToHPStr(MpbDefPayBonusCode.PadRight(6), 6).ToCharArray Else .MpbDefPayBonusCode = QSSHPNET.VBStrToHPStr(Space(6), 6).ToCharArray
                        ' Last member written in this layout. The QDBI path has no counterpart to
                        ' the MpbRfu assignment made in the other branch.
                        If Not MpbLoadPayType Is Nothing Then .MpbLoadPayType = QSSHPNET.VBStrToHPStr(MpbLoadPayType.PadRight(4), 4).ToCharArray Else .MpbLoadPayType = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                        ' The buffer is rendered only after every field has been written.
                        ' sQDBIInt.AsString decides the final concatenation and length of the
                        ' returned string.
                        returnValue = sQDBIInt.AsString
                    End With
                Catch ex As Exception
                    ' MsgBox shows the failure text, with the exception message and stack trace,
                    ' before the Throw. The caller's exception therefore arrives only after the
                    ' dialog is dismissed.
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>M_PC_BONUS_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    ' The rethrow wraps the details in a new ApplicationException built only from
                    ' text. The original exception object is not passed as InnerException, so
                    ' callers see its message and stack trace inside one string rather than as the
                    ' original type. The text is identical to the one in the other branch, so it
                    ' does not name the layout being built.
                    Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>M_PC_BONUS_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                ' Default layout: every selector other than "QDBI" lands here. It has its own Try
                ' so that its errors are reported the same way as in the first branch.
                Try
                    ' Writes into sHPInt, a buffer separate from sQDBIInt. A call that takes this
                    ' branch leaves sQDBIInt as it was.
                    With sHPInt
                        ' MpbDiNo is a plain 2-character string here. A 3-character value such as
                        ' "123" is not cut by PadRight and goes to VBStrToHPStr with width 2,
                        ' whereas the QDBI path would take it at width 3.
                        If Not MpbDiNo Is Nothing Then .MpbDiNo = QSSHPNET.VBStrToHPStr(MpbDiNo.PadRight(2), 2).ToCharArray Else .MpbDiNo = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                        ' MpbYrNo gets only width 2 and no year conversion in this layout, so the
                        ' same member is encoded differently than in the QDBI branch. A value like
                        ' "ABCD" reaches VBStrToHPStr at full length with width 2.
                        If Not MpbYrNo Is Nothing Then .MpbYrNo = QSSHPNET.VBStrToHPStr(MpbYrNo.PadRight(2), 2).ToCharArray Else .MpbYrNo = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                        If Not MpbCode Is Nothing Then .MpbCode = QSSHPNET.VBStrToHPStr(MpbCode.PadRight(6), 6).ToCharArray Else .MpbCode = QSSHPNET.VBStrToHPStr(Space(6), 6).ToCharArray
                        ' The date goes through VBDateToCOMP rather than VBDateToHPUnsignedNum. As
                        ' in the QDBI branch it is not checked beforehand, so any error from the
                        ' helper is caught below.
                        .MpbAuditDate = QSSHPNET.VBDateToCOMP(MpbAuditDate).ToCharArray
                        ' Same 8 and 0 arguments as the QDBI branch's VarToHPUnsignedNum call, but
                        ' with VarToCOMP as the helper.
                        .MpbAuditTime = QSSHPNET.VarToCOMP(MpbAuditTime, 8, 0).ToCharArray
                        ' MpbAuditId is width 4 in this layout against 8 in the other. A
                        ' 4-character id such as "ABCD" fits exactly and needs no padding.
                        If Not MpbAuditId Is Nothing Then .MpbAuditId = QSSHPNET.VBStrToHPStr(MpbAuditId.PadRight(4), 4).ToCharArray Else .MpbAuditId = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                        If Not MpbName Is Nothing Then .MpbName = QSSHPNET.VBStrToHPStr(MpbName.PadRight(30), 30).ToCharArray Else .MpbName = QSSHPNET.VBStrToHPStr(Space(30), 30).ToCharArray
                        If Not MpbAbbr Is Nothing Then .MpbAbbr = QSSHPNET.VBStrToHPStr(MpbAbbr.PadRight(8), 8).ToCharArray Else .MpbAbbr = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                        If Not MpbType Is Nothing Then .MpbType = QSSHPNET.VBStrToHPStr(MpbType.PadRight(4), 4).ToCharArray Else .MpbType = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                        If Not MpbRule Is Nothing Then .MpbRule = QSSHPNET.VBStrToHPStr(MpbRule.PadRight(4), 4).ToCharArray Else .MpbRule = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                        ' Amounts use VarToCOMP3 with 5 and 2, mapping element n to
                        ' .MpbAmount_(n+1) as before. The array must have at least 20 elements, or
                        ' the indexing throws into the Catch.
                        .MpbAmount_1 = QSSHPNET.VarToCOMP3(MpbAmount(0), 5, 2).ToCharArray
                        .MpbAmount_2 = QSSHPNET.VarToCOMP3(MpbAmount(1), 5, 2).ToCharArray
                        .MpbAmount_3 = QSSHPNET.VarToCOMP3(MpbAmount(2), 5, 2).ToCharArray
                        .MpbAmount_4 = QSSHPNET.VarToCOMP3(MpbAmount(3), 5, 2).ToCharArray
                        .MpbAmount_5 = QSSHPNET.VarToCOMP3(MpbAmount(4), 5, 2).ToCharArray
                        .MpbAmount_6 = QSSHPNET.VarToCOMP3(MpbAmount(5), 5, 2).ToCharArray
                        .MpbAmount_7 = QSSHPNET.VarToCOMP3(MpbAmount(6), 5, 2).ToCharArray
                        .MpbAmount_8 = QSSHPNET.VarToCOMP3(MpbAmount(7), 5, 2).ToCharArray
                        .MpbAmount_9 = QSSHPNET.VarToCOMP3(MpbAmount(8), 5, 2).ToCharArray
                        .MpbAmount_10 = QSSHPNET.VarToCOMP3(MpbAmount(9), 5, 2).ToCharArray
                        .MpbAmount_11 = QSSHPNET.VarToCOMP3(MpbAmount(10), 5, 2).ToCharArray
                        .MpbAmount_12 = QSSHPNET.VarToCOMP3(MpbAmount(11), 5, 2).ToCharArray
                        .MpbAmount_13 = QSSHPNET.VarToCOMP3(MpbAmount(12), 5, 2).ToCharArray
                        .MpbAmount_14 = QSSHPNET.VarToCOMP3(MpbAmount(13), 5, 2).ToCharArray
                        .MpbAmount_15 = QSSHPNET.VarToCOMP3(MpbAmount(14), 5, 2).ToCharArray
                        .MpbAmount_16 = QSSHPNET.VarToCOMP3(MpbAmount(15), 5, 2).ToCharArray
                        .MpbAmount_17 = QSSHPNET.VarToCOMP3(MpbAmount(16), 5, 2).ToCharArray
                        .MpbAmount_18 = QSSHPNET.VarToCOMP3(MpbAmount(17), 5, 2).ToCharArray
                        .MpbAmount_19 = QSSHPNET.VarToCOMP3(MpbAmount(18), 5, 2).ToCharArray
                        .MpbAmount_20 = QSSHPNET.VarToCOMP3(MpbAmount(19), 5, 2).ToCharArray
                        ' The level block matches the QDBI branch, with the same width 4 and
                        ' per-element Nothing substitution. Both layouts therefore carry the
                        ' twenty level codes identically.
                        If Not MpbLevel(0) Is Nothing Then .MpbLevel_1 = QSSHPNET.VBStrToHPStr(MpbLevel(0).PadRight(4), 4).ToCharArray Else .MpbLevel_1 = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                        If Not MpbLevel(1) Is Nothing Then .MpbLevel_2 = QSSHPNET.VBStrToHPStr(MpbLevel(1).PadRight(4), 4).ToCharArray Else .MpbLevel_2 = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                        If Not MpbLevel(2) Is Nothing Then .MpbLevel_3 = QSSHPNET.VBStrToHPStr(MpbLevel(2).PadRight(4), 4).ToCharArray Else .MpbLevel_3 = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                        If Not MpbLevel(3) Is Nothing Then .MpbLevel_4 = QSSHPNET.VBStrToHPStr(MpbLevel(3).PadRight(4), 4).ToCharArray Else .MpbLevel_4 = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                        If Not MpbLevel(4) Is Nothing Then .MpbLevel_5 = QSSHPNET.VBStrToHPStr(MpbLevel(4).PadRight(4), 4).ToCharArray Else .MpbLevel_5 = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                        If Not MpbLevel(5) Is Nothing Then .MpbLevel_6 = QSSHPNET.VBStrToHPStr(MpbLevel(5).PadRight(4), 4).ToCharArray Else .MpbLevel_6 = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                        If Not MpbLevel(6) Is Nothing Then .MpbLevel_7 = QSSHPNET.VBStrToHPStr(MpbLevel(6).PadRight(4), 4).ToCharArray Else .MpbLevel_7 = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                        If Not MpbLevel(7) Is Nothing Then .MpbLevel_8 = QSSHPNET.VBStrToHPStr(MpbLevel(7).PadRight(4), 4).ToCharArray Else .MpbLevel_8 = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                        If Not MpbLevel(8) Is Nothing Then .MpbLevel_9 = QSSHPNET.VBStrToHPStr(MpbLevel(8).PadRight(4), 4).ToCharArray Else .MpbLevel_9 = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                        If Not MpbLevel(9) Is Nothing Then .MpbLevel_10 = QSSHPNET.VBStrToHPStr(MpbLevel(9).PadRight(4), 4).ToCharArray Else .MpbLevel_10 = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                        If Not MpbLevel(10) Is Nothing Then .MpbLevel_11 = QSSHPNET.VBStrToHPStr(MpbLevel(10).PadRight(4), 4).ToCharArray Else .MpbLevel_11 = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                        If Not MpbLevel(11) Is Nothing Then .MpbLevel_12 = QSSHPNET.VBStrToHPStr(MpbLevel(11).PadRight(4), 4).ToCharArray Else .MpbLevel_12 = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                        If Not MpbLevel(12) Is Nothing Then .MpbLevel_13 = QSSHPNET.VBStrToHPStr(MpbLevel(12).PadRight(4), 4).ToCharArray Else .MpbLevel_13 = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                        If Not MpbLevel(13) Is Nothing Then .MpbLevel_14 = QSSHPNET.VBStrToHPStr(MpbLevel(13).PadRight(4), 4).ToCharArray Else .MpbLevel_14 = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                        If Not MpbLevel(14) Is Nothing Then .MpbLevel_15 = QSSHPNET.VBStrToHPStr(MpbLevel(14).PadRight(4), 4).ToCharArray Else .MpbLevel_15 = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                        If Not MpbLevel(15) Is Nothing Then .MpbLevel_16 = QSSHPNET.VBStrToHPStr(MpbLevel(15).PadRight(4), 4).ToCharArray Else .MpbLevel_16 = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                        If Not MpbLevel(16) Is Nothing Then .MpbLevel_17 = QSSHPNET.VBStrToHPStr(MpbLevel(16).PadRight(4), 4).ToCharArray Else .MpbLevel_17 = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                        If Not MpbLevel(17) Is Nothing Then .MpbLevel_18 = QSSHPNET.VBStrToHPStr(MpbLevel(17).PadRight(4), 4).ToCharArray Else .MpbLevel_18 = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                        If Not MpbLevel(18) Is Nothing Then .MpbLevel_19 = QSSHPNET.VBStrToHPStr(MpbLevel(18).PadRight(4), 4).ToCharArray Else .MpbLevel_19 = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                        If Not MpbLevel(19) Is Nothing Then .MpbLevel_20 = QSSHPNET.VBStrToHPStr(MpbLevel(19).PadRight(4), 4).ToCharArray Else .MpbLevel_20 = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                        ' Bonus codes use width 6, with MpbLevelBonusCode(k) going into
                        ' .MpbLevelBonusCode_(k+1). A Nothing element becomes six spaces, exactly
                        ' as in the QDBI branch.
                        If Not MpbLevelBonusCode(0) Is Nothing Then .MpbLevelBonusCode_1 = QSSHPNET.VBStrToHPStr(MpbLevelBonusCode(0).PadRight(6), 6).ToCharArray Else .MpbLevelBonusCode_1 = QSSHPNET.VBStrToHPStr(Space(6), 6).ToCharArray
                        If Not MpbLevelBonusCode(1) Is Nothing Then .MpbLevelBonusCode_2 = QSSHPNET.VBStrToHPStr(MpbLevelBonusCode(1).PadRight(6), 6).ToCharArray Else .MpbLevelBonusCode_2 = QSSHPNET.VBStrToHPStr(Space(6), 6).ToCharArray
                        If Not MpbLevelBonusCode(2) Is Nothing Then .MpbLevelBonusCode_3 = QSSHPNET.VBStrToHPStr(MpbLevelBonusCode(2).PadRight(6), 6).ToCharArray Else .MpbLevelBonusCode_3 = QSSHPNET.VBStrToHPStr(Space(6), 6).ToCharArray
                        If Not MpbLevelBonusCode(3) Is Nothing Then .MpbLevelBonusCode_4 = QSSHPNET.VBStrToHPStr(MpbLevelBonusCode(3).PadRight(6), 6).ToCharArray Else .MpbLevelBonusCode_4 = QSSHPNET.VBStrToHPStr(Space(6), 6).ToCharArray
                        If Not MpbLevelBonusCode(4) Is Nothing Then .MpbLevelBonusCode_5 = QSSHPNET.VBStrToHPStr(MpbLevelBonusCode(4).PadRight(6), 6).ToCharArray Else .MpbLevelBonusCode_5 = QSSHPNET.VBStrToHPStr(Space(6), 6).ToCharArray
                        If Not MpbLevelBonusCode(5) Is Nothing Then .MpbLevelBonusCode_6 = QSSHPNET.VBStrToHPStr(MpbLevelBonusCode(5).PadRight(6), 6).ToCharArray Else .MpbLevelBonusCode_6 = QSSHPNET.VBStrToHPStr(Space(6), 6).ToCharArray
                        If Not MpbLevelBonusCode(6) Is Nothing Then .MpbLevelBonusCode_7 = QSSHPNET.VBStrToHPStr(MpbLevelBonusCode(6).PadRight(6), 6).ToCharArray Else .MpbLevelBonusCode_7 = QSSHPNET.VBStrToHPStr(Space(6), 6).ToCharArray
                        If Not MpbLevelBonusCode(7) Is Nothing Then .MpbLevelBonusCode_8 = QSSHPNET.VBStrToHPStr(MpbLevelBonusCode(7).PadRight(6), 6).ToCharArray Else .MpbLevelBonusCode_8 = QSSHPNET.VBStrToHPStr(Space(6), 6).ToCharArray
                        If Not MpbLevelBonusCode(8) Is Nothing Then .MpbLevelBonusCode_9 = QSSHPNET.VBStrToHPStr(MpbLevelBonusCode(8).PadRight(6), 6).ToCharArray Else .MpbLevelBonusCode_9 = QSSHPNET.VBStrToHPStr(Space(6), 6).ToCharArray
                        If Not MpbLevelBonusCode(9) Is Nothing Then .MpbLevelBonusCode_10 = QSSHPNET.VBStrToHPStr(MpbLevelBonusCode(9).PadRight(6), 6).ToCharArray Else .MpbLevelBonusCode_10 = QSSHPNET.VBStrToHPStr(Space(6), 6).ToCharArray
                        If Not MpbLevelBonusCode(10) Is Nothing Then .MpbLevelBonusCode_11 = QSSHPNET.VBStrToHPStr(MpbLevelBonusCode(10).PadRight(6), 6).ToCharArray Else .MpbLevelBonusCode_11 = QSSHPNET.VBStrToHPStr(Space(6), 6).ToCharArray
                        If Not MpbLevelBonusCode(11) Is Nothing Then .MpbLevelBonusCode_12 = QSSHPNET.VBStrToHPStr(MpbLevelBonusCode(11).PadRight(6), 6).ToCharArray Else .MpbLevelBonusCode_12 = QSSHPNET.VBStrToHPStr(Space(6), 6).ToCharArray
                        If Not MpbLevelBonusCode(12) Is Nothing Then .MpbLevelBonusCode_13 = QSSHPNET.VBStrToHPStr(MpbLevelBonusCode(12).PadRight(6), 6).ToCharArray Else .MpbLevelBonusCode_13 = QSSHPNET.VBStrToHPStr(Space(6), 6).ToCharArray
                        If Not MpbLevelBonusCode(13) Is Nothing Then .MpbLevelBonusCode_14 = QSSHPNET.VBStrToHPStr(MpbLevelBonusCode(13).PadRight(6), 6).ToCharArray Else .MpbLevelBonusCode_14 = QSSHPNET.VBStrToHPStr(Space(6), 6).ToCharArray
                        If Not MpbLevelBonusCode(14) Is Nothing Then .MpbLevelBonusCode_15 = QSSHPNET.VBStrToHPStr(MpbLevelBonusCode(14).PadRight(6), 6).ToCharArray Else .MpbLevelBonusCode_15 = QSSHPNET.VBStrToHPStr(Space(6), 6).ToCharArray
                        If Not MpbLevelBonusCode(15) Is Nothing Then .MpbLevelBonusCode_16 = QSSHPNET.VBStrToHPStr(MpbLevelBonusCode(15).PadRight(6), 6).ToCharArray Else .MpbLevelBonusCode_16 = QSSHPNET.VBStrToHPStr(Space(6), 6).ToCharArray
                        If Not MpbLevelBonusCode(16) Is Nothing Then .MpbLevelBonusCode_17 = QSSHPNET.VBStrToHPStr(MpbLevelBonusCode(16).PadRight(6), 6).ToCharArray Else .MpbLevelBonusCode_17 = QSSHPNET.VBStrToHPStr(Space(6), 6).ToCharArray
                        If Not MpbLevelBonusCode(17) Is Nothing Then .MpbLevelBonusCode_18 = QSSHPNET.VBStrToHPStr(MpbLevelBonusCode(17).PadRight(6), 6).ToCharArray Else .MpbLevelBonusCode_18 = QSSHPNET.VBStrToHPStr(Space(6), 6).ToCharArray
                        If Not MpbLevelBonusCode(18) Is Nothing Then .MpbLevelBonusCode_19 = QSSHPNET.VBStrToHPStr(MpbLevelBonusCode(18).PadRight(6), 6).ToCharArray Else .MpbLevelBonusCode_19 = QSSHPNET.VBStrToHPStr(Space(6), 6).ToCharArray
                        If Not MpbLevelBonusCode(19) Is Nothing Then .MpbLevelBonusCode_20 = QSSHPNET.VBStrToHPStr(MpbLevelBonusCode(19).PadRight(6), 6).ToCharArray Else .MpbLevelBonusCode_20 = QSSHPNET.VBStrToHPStr(Space(6), 6).ToCharArray
                        ' The flag block mirrors the QDBI branch one for one: width 1 for each
                        ' flag and width 4 for MpbFlagsRfu.
                        If Not MpbProrateFlag Is Nothing Then .MpbProrateFlag = QSSHPNET.VBStrToHPStr(MpbProrateFlag.PadRight(1), 1).ToCharArray Else .MpbProrateFlag = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        If Not MpbUseFteFlag Is Nothing Then .MpbUseFteFlag = QSSHPNET.VBStrToHPStr(MpbUseFteFlag.PadRight(1), 1).ToCharArray Else .MpbUseFteFlag = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        If Not MpbPayrollLoadFlag Is Nothing Then .MpbPayrollLoadFlag = QSSHPNET.VBStrToHPStr(MpbPayrollLoadFlag.PadRight(1), 1).ToCharArray Else .MpbPayrollLoadFlag = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        If Not MpbDPFlag Is Nothing Then .MpbDPFlag = QSSHPNET.VBStrToHPStr(MpbDPFlag.PadRight(1), 1).ToCharArray Else .MpbDPFlag = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        If Not MpbClassFlag Is Nothing Then .MpbClassFlag = QSSHPNET.VBStrToHPStr(MpbClassFlag.PadRight(1), 1).ToCharArray Else .MpbClassFlag = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        If Not MpbInclInHistFlag Is Nothing Then .MpbInclInHistFlag = QSSHPNET.VBStrToHPStr(MpbInclInHistFlag.PadRight(1), 1).ToCharArray Else .MpbInclInHistFlag = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                        If Not MpbFlagsRfu Is Nothing Then .MpbFlagsRfu = QSSHPNET.VBStrToHPStr(MpbFlagsRfu.PadRight(4), 4).ToCharArray Else .MpbFlagsRfu = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                        ' MpbDefPayBonusCode and MpbLoadPayType keep widths 6 and 4, the same as
                        ' in the other layout.
                        If Not MpbDefPayBonusCode Is Nothing Then .MpbDefPayBonusCode = QSSHPNET.VBStrToHPStr(MpbDefPayBonusCode.PadRight(6), 6).ToCharArray Else .MpbDefPayBonusCode = QSSHPNET.VBStrToHPStr(Space(6), 6).ToCharArray
                        If Not MpbLoadPayType Is Nothing Then .MpbLoadPayType = QSSHPNET.VBStrToHPStr(MpbLoadPayType.PadRight(4), 4).ToCharArray Else .MpbLoadPayType = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                        ' MpbRfu is written only in this layout, at width 46. A Nothing value
                        ' becomes 46 spaces, so this trailing field is filled on every call that
                        ' takes this branch.
                        If Not MpbRfu Is Nothing Then .MpbRfu = QSSHPNET.VBStrToHPStr(MpbRfu.PadRight(46), 46).ToCharArray Else .MpbRfu = QSSHPNET.VBStrToHPStr(Space(46), 46).ToCharArray
                        ' sHPInt.AsString renders the completed buffer. As with the other layout,
                        ' its format is defined outside this method.
                        returnValue = sHPInt.AsString
                    End With
                Catch ex As Exception
                    ' Same dialog text as the QDBI branch. Only the embedded exception message and
                    ' stack trace tell one failure from another.
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>M_PC_BONUS_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    ' Raised after the dialog closes. Callers receive an ApplicationException
                    ' rather than the original type, such as an index or null-reference exception,
                    ' so handlers that filter on those types will not match.
                    Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>M_PC_BONUS_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
            ' Reached only when one of the two branches finished without throwing. The value is
            ' the rendered string of whichever buffer the selector chose.
            Return returnValue
        End Function

#End Region '   Subroutine - AsString

    End Structure

End Class
