' Parses one fixed-layout record string into a new M_ABT_INDICES value, picking one of two raw
' layouts by the DataFormatString argument. The string is first split by the FromString of a
' layout member kept on the structure itself: sQDBIInt for the format "QDBI" and sHPInt for any
' other format. The parsed layout is stored back on the current instance. Its raw fields are then
' turned into strings with New String and passed through shared conversion helpers into a freshly
' built record. Both paths fill the same members in the same order and differ only in the layout
' read and in how AbiDiNo, AbiAuditDate and AbiAuditTime are converted. Any failure is shown in a
' message box and rethrown as an ApplicationException.
Imports LorroZo.TELTANORNetBase.QSSHPNET
Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY
    Partial Structure M_ABT_INDICES
        Implements TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Returns a new record rather than filling Me. The only change to the current instance is
        ''' the replaced layout member of the branch taken. Because M_ABT_INDICES is a structure,
        ''' that change lands on whatever copy the call was made on. A call made through a read-only
        ''' field or on a temporary value therefore leaves the stored value's layout member as it
        ''' was.
        ''' </summary>
        Public Shadows Function FromString(ByVal str As String, ByVal DataFormatString As String) As M_ABT_INDICES
            ' Parsing, the array writes and every conversion all run inside this Try. Any
            ' exception from a helper, or an array index out of range, ends in the Catch below and
            ' never reaches the caller unwrapped.
            Try
                ' Rec starts from the constructor that takes Nothing. The assignments below write
                ' AbiIndices slots 0 to 9, AbiAddlIndFlag slots 0 to 9 and AbiAddlIndices slots 0
                ' to 89. They therefore rely on that constructor leaving those arrays with at
                ' least 10, 10 and 90 elements; otherwise the first out-of-range write is caught
                ' and rethrown.
                Dim Rec As New M_ABT_INDICES(Nothing)

                ' The format name is upper-cased and trimmed before the comparison, so " qdbi "
                ' and "QDBI" both take the first branch. Any other value, an empty string
                ' included, falls through to Case Else. A misspelt format name is therefore parsed
                ' with the other layout instead of being rejected.
                Select Case Trim(UCase(DataFormatString))
                    ' Only this exact name selects the sQDBIInt layout; matching is done on the
                    ' normalised text from the line above.
                    Case "QDBI"
                        ' The layout member's own FromString splits str into raw fields, and the
                        ' result replaces sQDBIInt on this instance. Every read below goes through
                        ' Me.sQDBIInt, so this assignment must come before them. Any exception
                        ' thrown by that parse is handled by the Catch.
                        Me.sQDBIInt = sQDBIInt.FromString(str)
                        ' AbiDiNo is the only text field in this branch that goes through
                        ' DeflateString, called with the arguments 2, "0" and True. The Case Else
                        ' branch uses HPStrToVBStr instead, so this is one of the three members
                        ' whose conversion depends on the format.
                        Rec.AbiDiNo = DeflateString(New String(Me.sQDBIInt.AbiDiNo), 2, "0", True)
                        ' The remaining text members use HPStrToVBStr, the same converter as in
                        ' the other branch, applied to a String built from each raw field with New
                        ' String.
                        Rec.AbiLeaveGroup = HPStrToVBStr(New String(Me.sQDBIInt.AbiLeaveGroup))
                        Rec.AbiArNo = HPStrToVBStr(New String(Me.sQDBIInt.AbiArNo))
                        ' The ten numbered source fields are stored one below their suffix in the
                        ' zero-based array. AbiIndices_1 lands in AbiIndices(0) and AbiIndices_10
                        ' in AbiIndices(9). Adding a field means adding both a source member and
                        ' an assignment with the shifted index.
                        Rec.AbiIndices(0) = HPStrToVBStr(New String(Me.sQDBIInt.AbiIndices_1))
                        Rec.AbiIndices(1) = HPStrToVBStr(New String(Me.sQDBIInt.AbiIndices_2))
                        Rec.AbiIndices(2) = HPStrToVBStr(New String(Me.sQDBIInt.AbiIndices_3))
                        Rec.AbiIndices(3) = HPStrToVBStr(New String(Me.sQDBIInt.AbiIndices_4))
                        Rec.AbiIndices(4) = HPStrToVBStr(New String(Me.sQDBIInt.AbiIndices_5))
                        Rec.AbiIndices(5) = HPStrToVBStr(New String(Me.sQDBIInt.AbiIndices_6))
                        Rec.AbiIndices(6) = HPStrToVBStr(New String(Me.sQDBIInt.AbiIndices_7))
                        Rec.AbiIndices(7) = HPStrToVBStr(New String(Me.sQDBIInt.AbiIndices_8))
                        Rec.AbiIndices(8) = HPStrToVBStr(New String(Me.sQDBIInt.AbiIndices_9))
                        Rec.AbiIndices(9) = HPStrToVBStr(New String(Me.sQDBIInt.AbiIndices_10))
                        ' The flags follow the same shift: AbiAddlIndFlag_n is stored at
                        ' AbiAddlIndFlag(n - 1) for n from 1 to 10. They are kept as text through
                        ' the string converter, not turned into numbers.
                        Rec.AbiAddlIndFlag(0) = HPStrToVBStr(New String(Me.sQDBIInt.AbiAddlIndFlag_1))
                        Rec.AbiAddlIndFlag(1) = HPStrToVBStr(New String(Me.sQDBIInt.AbiAddlIndFlag_2))
                        Rec.AbiAddlIndFlag(2) = HPStrToVBStr(New String(Me.sQDBIInt.AbiAddlIndFlag_3))
                        Rec.AbiAddlIndFlag(3) = HPStrToVBStr(New String(Me.sQDBIInt.AbiAddlIndFlag_4))
                        Rec.AbiAddlIndFlag(4) = HPStrToVBStr(New String(Me.sQDBIInt.AbiAddlIndFlag_5))
                        Rec.AbiAddlIndFlag(5) = HPStrToVBStr(New String(Me.sQDBIInt.AbiAddlIndFlag_6))
                        Rec.AbiAddlIndFlag(6) = HPStrToVBStr(New String(Me.sQDBIInt.AbiAddlIndFlag_7))
                        Rec.AbiAddlIndFlag(7) = HPStrToVBStr(New String(Me.sQDBIInt.AbiAddlIndFlag_8))
                        Rec.AbiAddlIndFlag(8) = HPStrToVBStr(New String(Me.sQDBIInt.AbiAddlIndFlag_9))
                        Rec.AbiAddlIndFlag(9) = HPStrToVBStr(New String(Me.sQDBIInt.AbiAddlIndFlag_10))
                        ' The ninety additional values form the only array converted with
                        ' HPUnsignedNumToVar rather than the text converter, each call with the
                        ' same second argument 0. Source field AbiAddlIndices_n goes to slot n -
                        ' 1; for example, AbiAddlIndices_45 becomes AbiAddlIndices(44).
                        Rec.AbiAddlIndices(0) = HPUnsignedNumToVar(New String(Me.sQDBIInt.AbiAddlIndices_1), 0)
                        Rec.AbiAddlIndices(1) = HPUnsignedNumToVar(New String(Me.sQDBIInt.AbiAddlIndices_2), 0)
                        Rec.AbiAddlIndices(2) = HPUnsignedNumToVar(New String(Me.sQDBIInt.AbiAddlIndices_3), 0)
                        Rec.AbiAddlIndices(3) = HPUnsignedNumToVar(New String(Me.sQDBIInt.AbiAddlIndices_4), 0)
                        Rec.AbiAddlIndices(4) = HPUnsignedNumToVar(New String(Me.sQDBIInt.AbiAddlIndices_5), 0)
                        Rec.AbiAddlIndices(5) = HPUnsignedNumToVar(New String(Me.sQDBIInt.AbiAddlIndices_6), 0)
                        Rec.AbiAddlIndices(6) = HPUnsignedNumToVar(New String(Me.sQDBIInt.AbiAddlIndices_7), 0)
                        Rec.AbiAddlIndices(7) = HPUnsignedNumToVar(New String(Me.sQDBIInt.AbiAddlIndices_8), 0)
                        Rec.AbiAddlIndices(8) = HPUnsignedNumToVar(New String(Me.sQDBIInt.AbiAddlIndices_9), 0)
                        Rec.AbiAddlIndices(9) = HPUnsignedNumToVar(New String(Me.sQDBIInt.AbiAddlIndices_10), 0)
                        Rec.AbiAddlIndices(10) = HPUnsignedNumToVar(New String(Me.sQDBIInt.AbiAddlIndices_11), 0)
                        Rec.AbiAddlIndices(11) = HPUnsignedNumToVar(New String(Me.sQDBIInt.AbiAddlIndices_12), 0)
                        Rec.AbiAddlIndices(12) = HPUnsignedNumToVar(New String(Me.sQDBIInt.AbiAddlIndices_13), 0)
                        Rec.AbiAddlIndices(13) = HPUnsignedNumToVar(New String(Me.sQDBIInt.AbiAddlIndices_14), 0)
                        Rec.AbiAddlIndices(14) = HPUnsignedNumToVar(New String(Me.sQDBIInt.AbiAddlIndices_15), 0)
                        Rec.AbiAddlIndices(15) = HPUnsignedNumToVar(New String(Me.sQDBIInt.AbiAddlIndices_16), 0)
                        Rec.AbiAddlIndices(16) = HPUnsignedNumToVar(New String(Me.sQDBIInt.AbiAddlIndices_17), 0)
                        Rec.AbiAddlIndices(17) = HPUnsignedNumToVar(New String(Me.sQDBIInt.AbiAddlIndices_18), 0)
                        Rec.AbiAddlIndices(18) = HPUnsignedNumToVar(New String(Me.sQDBIInt.AbiAddlIndices_19), 0)
                        Rec.AbiAddlIndices(19) = HPUnsignedNumToVar(New String(Me.sQDBIInt.AbiAddlIndices_20), 0)
                        Rec.AbiAddlIndices(20) = HPUnsignedNumToVar(New String(Me.sQDBIInt.AbiAddlIndices_21), 0)
                        Rec.AbiAddlIndices(21) = HPUnsignedNumToVar(New String(Me.sQDBIInt.AbiAddlIndices_22), 0)
                        Rec.AbiAddlIndices(22) = HPUnsignedNumToVar(New String(Me.sQDBIInt.AbiAddlIndices_23), 0)
                        Rec.AbiAddlIndices(23) = HPUnsignedNumToVar(New String(Me.sQDBIInt.AbiAddlIndices_24), 0)
                        Rec.AbiAddlIndices(24) = HPUnsignedNumToVar(New String(Me.sQDBIInt.AbiAddlIndices_25), 0)
                        Rec.AbiAddlIndices(25) = HPUnsignedNumToVar(New String(Me.sQDBIInt.AbiAddlIndices_26), 0)
                        Rec.AbiAddlIndices(26) = HPUnsignedNumToVar(New String(Me.sQDBIInt.AbiAddlIndices_27), 0)
                        Rec.AbiAddlIndices(27) = HPUnsignedNumToVar(New String(Me.sQDBIInt.AbiAddlIndices_28), 0)
                        Rec.AbiAddlIndices(28) = HPUnsignedNumToVar(New String(Me.sQDBIInt.AbiAddlIndices_29), 0)
                        Rec.AbiAddlIndices(29) = HPUnsignedNumToVar(New String(Me.sQDBIInt.AbiAddlIndices_30), 0)
                        Rec.AbiAddlIndices(30) = HPUnsignedNumToVar(New String(Me.sQDBIInt.AbiAddlIndices_31), 0)
                        Rec.AbiAddlIndices(31) = HPUnsignedNumToVar(New String(Me.sQDBIInt.AbiAddlIndices_32), 0)
                        Rec.AbiAddlIndices(32) = HPUnsignedNumToVar(New String(Me.sQDBIInt.AbiAddlIndices_33), 0)
                        Rec.AbiAddlIndices(33) = HPUnsignedNumToVar(New String(Me.sQDBIInt.AbiAddlIndices_34), 0)
                        Rec.AbiAddlIndices(34) = HPUnsignedNumToVar(New String(Me.sQDBIInt.AbiAddlIndices_35), 0)
                        Rec.AbiAddlIndices(35) = HPUnsignedNumToVar(New String(Me.sQDBIInt.AbiAddlIndices_36), 0)
                        Rec.AbiAddlIndices(36) = HPUnsignedNumToVar(New String(Me.sQDBIInt.AbiAddlIndices_37), 0)
                        Rec.AbiAddlIndices(37) = HPUnsignedNumToVar(New String(Me.sQDBIInt.AbiAddlIndices_38), 0)
                        Rec.AbiAddlIndices(38) = HPUnsignedNumToVar(New String(Me.sQDBIInt.AbiAddlIndices_39), 0)
                        Rec.AbiAddlIndices(39) = HPUnsignedNumToVar(New String(Me.sQDBIInt.AbiAddlIndices_40), 0)
                        Rec.AbiAddlIndices(40) = HPUnsignedNumToVar(New String(Me.sQDBIInt.AbiAddlIndices_41), 0)
                        Rec.AbiAddlIndices(41) = HPUnsignedNumToVar(New String(Me.sQDBIInt.AbiAddlIndices_42), 0)
                        Rec.AbiAddlIndices(42) = HPUnsignedNumToVar(New String(Me.sQDBIInt.AbiAddlIndices_43), 0)
                        Rec.AbiAddlIndices(43) = HPUnsignedNumToVar(New String(Me.sQDBIInt.AbiAddlIndices_44), 0)
                        Rec.AbiAddlIndices(44) = HPUnsignedNumToVar(New String(Me.sQDBIInt.AbiAddlIndices_45), 0)
                        Rec.AbiAddlIndices(45) = HPUnsignedNumToVar(New String(Me.sQDBIInt.AbiAddlIndices_46), 0)
                        Rec.AbiAddlIndices(46) = HPUnsignedNumToVar(New String(Me.sQDBIInt.AbiAddlIndices_47), 0)
                        Rec.AbiAddlIndices(47) = HPUnsignedNumToVar(New String(Me.sQDBIInt.AbiAddlIndices_48), 0)
                        Rec.AbiAddlIndices(48) = HPUnsignedNumToVar(New String(Me.sQDBIInt.AbiAddlIndices_49), 0)
                        ' At the midpoint, suffix 50 writes slot 49; every line in this run keeps
                        ' the same offset of one between suffix and slot.
                        Rec.AbiAddlIndices(49) = HPUnsignedNumToVar(New String(Me.sQDBIInt.AbiAddlIndices_50), 0)
                        Rec.AbiAddlIndices(50) = HPUnsignedNumToVar(New String(Me.sQDBIInt.AbiAddlIndices_51), 0)
                        Rec.AbiAddlIndices(51) = HPUnsignedNumToVar(New String(Me.sQDBIInt.AbiAddlIndices_52), 0)
                        Rec.AbiAddlIndices(52) = HPUnsignedNumToVar(New String(Me.sQDBIInt.AbiAddlIndices_53), 0)
                        Rec.AbiAddlIndices(53) = HPUnsignedNumToVar(New String(Me.sQDBIInt.AbiAddlIndices_54), 0)
                        Rec.AbiAddlIndices(54) = HPUnsignedNumToVar(New String(Me.sQDBIInt.AbiAddlIndices_55), 0)
                        Rec.AbiAddlIndices(55) = HPUnsignedNumToVar(New String(Me.sQDBIInt.AbiAddlIndices_56), 0)
                        Rec.AbiAddlIndices(56) = HPUnsignedNumToVar(New String(Me.sQDBIInt.AbiAddlIndices_57), 0)
                        Rec.AbiAddlIndices(57) = HPUnsignedNumToVar(New String(Me.sQDBIInt.AbiAddlIndices_58), 0)
                        Rec.AbiAddlIndices(58) = HPUnsignedNumToVar(New String(Me.sQDBIInt.AbiAddlIndices_59), 0)
                        Rec.AbiAddlIndices(59) = HPUnsignedNumToVar(New String(Me.sQDBIInt.AbiAddlIndices_60), 0)
                        Rec.AbiAddlIndices(60) = HPUnsignedNumToVar(New String(Me.sQDBIInt.AbiAddlIndices_61), 0)
                        Rec.AbiAddlIndices(61) = HPUnsignedNumToVar(New String(Me.sQDBIInt.AbiAddlIndices_62), 0)
                        Rec.AbiAddlIndices(62) = HPUnsignedNumToVar(New String(Me.sQDBIInt.AbiAddlIndices_63), 0)
                        Rec.AbiAddlIndices(63) = HPUnsignedNumToVar(New String(Me.sQDBIInt.AbiAddlIndices_64), 0)
                        Rec.AbiAddlIndices(64) = HPUnsignedNumToVar(New String(Me.sQDBIInt.AbiAddlIndices_65), 0)
                        Rec.AbiAddlIndices(65) = HPUnsignedNumToVar(New String(Me.sQDBIInt.AbiAddlIndices_66), 0)
                        Rec.AbiAddlIndices(66) = HPUnsignedNumToVar(New String(Me.sQDBIInt.AbiAddlIndices_67), 0)
                        Rec.AbiAddlIndices(67) = HPUnsignedNumToVar(New String(Me.sQDBIInt.AbiAddlIndices_68), 0)
                        Rec.AbiAddlIndices(68) = HPUnsignedNumToVar(New String(Me.sQDBIInt.AbiAddlIndices_69), 0)
                        Rec.AbiAddlIndices(69) = HPUnsignedNumToVar(New String(Me.sQDBIInt.AbiAddlIndices_70), 0)
                        Rec.AbiAddlIndices(70) = HPUnsignedNumToVar(New String(Me.sQDBIInt.AbiAddlIndices_71), 0)
                        Rec.AbiAddlIndices(71) = HPUnsignedNumToVar(New String(Me.sQDBIInt.AbiAddlIndices_72), 0)
                        Rec.AbiAddlIndices(72) = HPUnsignedNumToVar(New String(Me.sQDBIInt.AbiAddlIndices_73), 0)
                        Rec.AbiAddlIndices(73) = HPUnsignedNumToVar(New String(Me.sQDBIInt.AbiAddlIndices_74), 0)
                        Rec.AbiAddlIndices(74) = HPUnsignedNumToVar(New String(Me.sQDBIInt.AbiAddlIndices_75), 0)
                        Rec.AbiAddlIndices(75) = HPUnsignedNumToVar(New String(Me.sQDBIInt.AbiAddlIndices_76), 0)
                        Rec.AbiAddlIndices(76) = HPUnsignedNumToVar(New String(Me.sQDBIInt.AbiAddlIndices_77), 0)
                        Rec.AbiAddlIndices(77) = HPUnsignedNumToVar(New String(Me.sQDBIInt.AbiAddlIndices_78), 0)
                        Rec.AbiAddlIndices(78) = HPUnsignedNumToVar(New String(Me.sQDBIInt.AbiAddlIndices_79), 0)
                        Rec.AbiAddlIndices(79) = HPUnsignedNumToVar(New String(Me.sQDBIInt.AbiAddlIndices_80), 0)
                        Rec.AbiAddlIndices(80) = HPUnsignedNumToVar(New String(Me.sQDBIInt.AbiAddlIndices_81), 0)
                        Rec.AbiAddlIndices(81) = HPUnsignedNumToVar(New String(Me.sQDBIInt.AbiAddlIndices_82), 0)
                        Rec.AbiAddlIndices(82) = HPUnsignedNumToVar(New String(Me.sQDBIInt.AbiAddlIndices_83), 0)
                        Rec.AbiAddlIndices(83) = HPUnsignedNumToVar(New String(Me.sQDBIInt.AbiAddlIndices_84), 0)
                        Rec.AbiAddlIndices(84) = HPUnsignedNumToVar(New String(Me.sQDBIInt.AbiAddlIndices_85), 0)
                        Rec.AbiAddlIndices(85) = HPUnsignedNumToVar(New String(Me.sQDBIInt.AbiAddlIndices_86), 0)
                        Rec.AbiAddlIndices(86) = HPUnsignedNumToVar(New String(Me.sQDBIInt.AbiAddlIndices_87), 0)
                        Rec.AbiAddlIndices(87) = HPUnsignedNumToVar(New String(Me.sQDBIInt.AbiAddlIndices_88), 0)
                        Rec.AbiAddlIndices(88) = HPUnsignedNumToVar(New String(Me.sQDBIInt.AbiAddlIndices_89), 0)
                        ' Slot 89 is the last one written, taken from suffix 90, which completes
                        ' the 90 entries. The array's upper bound must be at least 89.
                        Rec.AbiAddlIndices(89) = HPUnsignedNumToVar(New String(Me.sQDBIInt.AbiAddlIndices_90), 0)
                        ' The audit identifier stays text in both branches and uses the same
                        ' converter in each.
                        Rec.AbiAuditId = HPStrToVBStr(New String(Me.sQDBIInt.AbiAuditId))
                        ' In this layout the audit date is read with HPUnsignedNumToVBDate,
                        ' whereas Case Else uses COMPToVBDate on its own AbiAuditDate field. The
                        ' date and time, together with AbiDiNo, are the members whose conversion
                        ' depends on the format.
                        Rec.AbiAuditDate = HPUnsignedNumToVBDate(New String(Me.sQDBIInt.AbiAuditDate))
                        ' The audit time is converted as an unsigned number with the same 0
                        ' argument used for the additional values. It pairs with the date
                        ' converter chosen just above.
                        Rec.AbiAuditTime = HPUnsignedNumToVar(New String(Me.sQDBIInt.AbiAuditTime), 0)
                        ' AbiDockRateSource is the last member filled here and is converted the
                        ' same way in both branches.
                        Rec.AbiDockRateSource = HPStrToVBStr(New String(Me.sQDBIInt.AbiDockRateSource))
                    ' Reached for every format name other than QDBI after trimming and
                    ' upper-casing. This layout is therefore also the one used when
                    ' DataFormatString is blank.
                    Case Else
                        ' Parses str with the sHPInt layout and stores the result on this
                        ' instance, leaving sQDBIInt untouched. After any call, only the layout
                        ' member of the branch taken reflects str. The reads below depend on this
                        ' assignment happening first.
                        Me.sHPInt = sHPInt.FromString(str)
                        ' Unlike the QDBI branch, AbiDiNo here goes through HPStrToVBStr like
                        ' every other text member.
                        Rec.AbiDiNo = HPStrToVBStr(New String(Me.sHPInt.AbiDiNo))
                        Rec.AbiLeaveGroup = HPStrToVBStr(New String(Me.sHPInt.AbiLeaveGroup))
                        Rec.AbiArNo = HPStrToVBStr(New String(Me.sHPInt.AbiArNo))
                        ' Same index shift as in the first branch: AbiIndices_n goes to
                        ' AbiIndices(n - 1), covering slots 0 to 9.
                        Rec.AbiIndices(0) = HPStrToVBStr(New String(Me.sHPInt.AbiIndices_1))
                        Rec.AbiIndices(1) = HPStrToVBStr(New String(Me.sHPInt.AbiIndices_2))
                        Rec.AbiIndices(2) = HPStrToVBStr(New String(Me.sHPInt.AbiIndices_3))
                        Rec.AbiIndices(3) = HPStrToVBStr(New String(Me.sHPInt.AbiIndices_4))
                        Rec.AbiIndices(4) = HPStrToVBStr(New String(Me.sHPInt.AbiIndices_5))
                        Rec.AbiIndices(5) = HPStrToVBStr(New String(Me.sHPInt.AbiIndices_6))
                        Rec.AbiIndices(6) = HPStrToVBStr(New String(Me.sHPInt.AbiIndices_7))
                        Rec.AbiIndices(7) = HPStrToVBStr(New String(Me.sHPInt.AbiIndices_8))
                        Rec.AbiIndices(8) = HPStrToVBStr(New String(Me.sHPInt.AbiIndices_9))
                        Rec.AbiIndices(9) = HPStrToVBStr(New String(Me.sHPInt.AbiIndices_10))
                        ' Flags 1 to 10 land in slots 0 to 9 as text, exactly as in the QDBI
                        ' branch.
                        Rec.AbiAddlIndFlag(0) = HPStrToVBStr(New String(Me.sHPInt.AbiAddlIndFlag_1))
                        Rec.AbiAddlIndFlag(1) = HPStrToVBStr(New String(Me.sHPInt.AbiAddlIndFlag_2))
                        Rec.AbiAddlIndFlag(2) = HPStrToVBStr(New String(Me.sHPInt.AbiAddlIndFlag_3))
                        Rec.AbiAddlIndFlag(3) = HPStrToVBStr(New String(Me.sHPInt.AbiAddlIndFlag_4))
                        Rec.AbiAddlIndFlag(4) = HPStrToVBStr(New String(Me.sHPInt.AbiAddlIndFlag_5))
                        Rec.AbiAddlIndFlag(5) = HPStrToVBStr(New String(Me.sHPInt.AbiAddlIndFlag_6))
                        Rec.AbiAddlIndFlag(6) = HPStrToVBStr(New String(Me.sHPInt.AbiAddlIndFlag_7))
                        Rec.AbiAddlIndFlag(7) = HPStrToVBStr(New String(Me.sHPInt.AbiAddlIndFlag_8))
                        Rec.AbiAddlIndFlag(8) = HPStrToVBStr(New String(Me.sHPInt.AbiAddlIndFlag_9))
                        Rec.AbiAddlIndFlag(9) = HPStrToVBStr(New String(Me.sHPInt.AbiAddlIndFlag_10))
                        ' The 90 additional values use the same HPUnsignedNumToVar call and the
                        ' same n - 1 slot mapping as the QDBI branch, so both layouts fill
                        ' identical slots. Changing how many there are needs matching edits in
                        ' both runs and in the array size.
                        Rec.AbiAddlIndices(0) = HPUnsignedNumToVar(New String(Me.sHPInt.AbiAddlIndices_1), 0)
                        Rec.AbiAddlIndices(1) = HPUnsignedNumToVar(New String(Me.sHPInt.AbiAddlIndices_2), 0)
                        Rec.AbiAddlIndices(2) = HPUnsignedNumToVar(New String(Me.sHPInt.AbiAddlIndices_3), 0)
                        Rec.AbiAddlIndices(3) = HPUnsignedNumToVar(New String(Me.sHPInt.AbiAddlIndices_4), 0)
                        Rec.AbiAddlIndices(4) = HPUnsignedNumToVar(New String(Me.sHPInt.AbiAddlIndices_5), 0)
                        Rec.AbiAddlIndices(5) = HPUnsignedNumToVar(New String(Me.sHPInt.AbiAddlIndices_6), 0)
                        Rec.AbiAddlIndices(6) = HPUnsignedNumToVar(New String(Me.sHPInt.AbiAddlIndices_7), 0)
                        Rec.AbiAddlIndices(7) = HPUnsignedNumToVar(New String(Me.sHPInt.AbiAddlIndices_8), 0)
                        Rec.AbiAddlIndices(8) = HPUnsignedNumToVar(New String(Me.sHPInt.AbiAddlIndices_9), 0)
                        Rec.AbiAddlIndices(9) = HPUnsignedNumToVar(New String(Me.sHPInt.AbiAddlIndices_10), 0)
                        Rec.AbiAddlIndices(10) = HPUnsignedNumToVar(New String(Me.sHPInt.AbiAddlIndices_11), 0)
                        Rec.AbiAddlIndices(11) = HPUnsignedNumToVar(New String(Me.sHPInt.AbiAddlIndices_12), 0)
                        Rec.AbiAddlIndices(12) = HPUnsignedNumToVar(New String(Me.sHPInt.AbiAddlIndices_13), 0)
                        Rec.AbiAddlIndices(13) = HPUnsignedNumToVar(New String(Me.sHPInt.AbiAddlIndices_14), 0)
                        Rec.AbiAddlIndices(14) = HPUnsignedNumToVar(New String(Me.sHPInt.AbiAddlIndices_15), 0)
                        Rec.AbiAddlIndices(15) = HPUnsignedNumToVar(New String(Me.sHPInt.AbiAddlIndices_16), 0)
                        Rec.AbiAddlIndices(16) = HPUnsignedNumToVar(New String(Me.sHPInt.AbiAddlIndices_17), 0)
                        Rec.AbiAddlIndices(17) = HPUnsignedNumToVar(New String(Me.sHPInt.AbiAddlIndices_18), 0)
                        Rec.AbiAddlIndices(18) = HPUnsignedNumToVar(New String(Me.sHPInt.AbiAddlIndices_19), 0)
                        Rec.AbiAddlIndices(19) = HPUnsignedNumToVar(New String(Me.sHPInt.AbiAddlIndices_20), 0)
                        Rec.AbiAddlIndices(20) = HPUnsignedNumToVar(New String(Me.sHPInt.AbiAddlIndices_21), 0)
                        Rec.AbiAddlIndices(21) = HPUnsignedNumToVar(New String(Me.sHPInt.AbiAddlIndices_22), 0)
                        Rec.AbiAddlIndices(22) = HPUnsignedNumToVar(New String(Me.sHPInt.AbiAddlIndices_23), 0)
                        Rec.AbiAddlIndices(23) = HPUnsignedNumToVar(New String(Me.sHPInt.AbiAddlIndices_24), 0)
                        Rec.AbiAddlIndices(24) = HPUnsignedNumToVar(New String(Me.sHPInt.AbiAddlIndices_25), 0)
                        Rec.AbiAddlIndices(25) = HPUnsignedNumToVar(New String(Me.sHPInt.AbiAddlIndices_26), 0)
                        Rec.AbiAddlIndices(26) = HPUnsignedNumToVar(New String(Me.sHPInt.AbiAddlIndices_27), 0)
                        Rec.AbiAddlIndices(27) = HPUnsignedNumToVar(New String(Me.sHPInt.AbiAddlIndices_28), 0)
                        Rec.AbiAddlIndices(28) = HPUnsignedNumToVar(New String(Me.sHPInt.AbiAddlIndices_29), 0)
                        Rec.AbiAddlIndices(29) = HPUnsignedNumToVar(New String(Me.sHPInt.AbiAddlIndices_30), 0)
                        Rec.AbiAddlIndices(30) = HPUnsignedNumToVar(New String(Me.sHPInt.AbiAddlIndices_31), 0)
                        Rec.AbiAddlIndices(31) = HPUnsignedNumToVar(New String(Me.sHPInt.AbiAddlIndices_32), 0)
                        Rec.AbiAddlIndices(32) = HPUnsignedNumToVar(New String(Me.sHPInt.AbiAddlIndices_33), 0)
                        Rec.AbiAddlIndices(33) = HPUnsignedNumToVar(New String(Me.sHPInt.AbiAddlIndices_34), 0)
                        Rec.AbiAddlIndices(34) = HPUnsignedNumToVar(New String(Me.sHPInt.AbiAddlIndices_35), 0)
                        Rec.AbiAddlIndices(35) = HPUnsignedNumToVar(New String(Me.sHPInt.AbiAddlIndices_36), 0)
                        Rec.AbiAddlIndices(36) = HPUnsignedNumToVar(New String(Me.sHPInt.AbiAddlIndices_37), 0)
                        Rec.AbiAddlIndices(37) = HPUnsignedNumToVar(New String(Me.sHPInt.AbiAddlIndices_38), 0)
                        Rec.AbiAddlIndices(38) = HPUnsignedNumToVar(New String(Me.sHPInt.AbiAddlIndices_39), 0)
                        Rec.AbiAddlIndices(39) = HPUnsignedNumToVar(New String(Me.sHPInt.AbiAddlIndices_40), 0)
                        Rec.AbiAddlIndices(40) = HPUnsignedNumToVar(New String(Me.sHPInt.AbiAddlIndices_41), 0)
                        Rec.AbiAddlIndices(41) = HPUnsignedNumToVar(New String(Me.sHPInt.AbiAddlIndices_42), 0)
                        Rec.AbiAddlIndices(42) = HPUnsignedNumToVar(New String(Me.sHPInt.AbiAddlIndices_43), 0)
                        Rec.AbiAddlIndices(43) = HPUnsignedNumToVar(New String(Me.sHPInt.AbiAddlIndices_44), 0)
                        Rec.AbiAddlIndices(44) = HPUnsignedNumToVar(New String(Me.sHPInt.AbiAddlIndices_45), 0)
                        Rec.AbiAddlIndices(45) = HPUnsignedNumToVar(New String(Me.sHPInt.AbiAddlIndices_46), 0)
                        Rec.AbiAddlIndices(46) = HPUnsignedNumToVar(New String(Me.sHPInt.AbiAddlIndices_47), 0)
                        Rec.AbiAddlIndices(47) = HPUnsignedNumToVar(New String(Me.sHPInt.AbiAddlIndices_48), 0)
                        Rec.AbiAddlIndices(48) = HPUnsignedNumToVar(New String(Me.sHPInt.AbiAddlIndices_49), 0)
                        Rec.AbiAddlIndices(49) = HPUnsignedNumToVar(New String(Me.sHPInt.AbiAddlIndices_50), 0)
                        Rec.AbiAddlIndices(50) = HPUnsignedNumToVar(New String(Me.sHPInt.AbiAddlIndices_51), 0)
                        Rec.AbiAddlIndices(51) = HPUnsignedNumToVar(New String(Me.sHPInt.AbiAddlIndices_52), 0)
                        Rec.AbiAddlIndices(52) = HPUnsignedNumToVar(New String(Me.sHPInt.AbiAddlIndices_53), 0)
                        Rec.AbiAddlIndices(53) = HPUnsignedNumToVar(New String(Me.sHPInt.AbiAddlIndices_54), 0)
                        Rec.AbiAddlIndices(54) = HPUnsignedNumToVar(New String(Me.sHPInt.AbiAddlIndices_55), 0)
                        Rec.AbiAddlIndices(55) = HPUnsignedNumToVar(New String(Me.sHPInt.AbiAddlIndices_56), 0)
                        Rec.AbiAddlIndices(56) = HPUnsignedNumToVar(New String(Me.sHPInt.AbiAddlIndices_57), 0)
                        Rec.AbiAddlIndices(57) = HPUnsignedNumToVar(New String(Me.sHPInt.AbiAddlIndices_58), 0)
                        Rec.AbiAddlIndices(58) = HPUnsignedNumToVar(New String(Me.sHPInt.AbiAddlIndices_59), 0)
                        Rec.AbiAddlIndices(59) = HPUnsignedNumToVar(New String(Me.sHPInt.AbiAddlIndices_60), 0)
                        Rec.AbiAddlIndices(60) = HPUnsignedNumToVar(New String(Me.sHPInt.AbiAddlIndices_61), 0)
                        Rec.AbiAddlIndices(61) = HPUnsignedNumToVar(New String(Me.sHPInt.AbiAddlIndices_62), 0)
                        Rec.AbiAddlIndices(62) = HPUnsignedNumToVar(New String(Me.sHPInt.AbiAddlIndices_63), 0)
                        Rec.AbiAddlIndices(63) = HPUnsignedNumToVar(New String(Me.sHPInt.AbiAddlIndices_64), 0)
                        Rec.AbiAddlIndices(64) = HPUnsignedNumToVar(New String(Me.sHPInt.AbiAddlIndices_65), 0)
                        Rec.AbiAddlIndices(65) = HPUnsignedNumToVar(New String(Me.sHPInt.AbiAddlIndices_66), 0)
                        Rec.AbiAddlIndices(66) = HPUnsignedNumToVar(New String(Me.sHPInt.AbiAddlIndices_67), 0)
                        Rec.AbiAddlIndices(67) = HPUnsignedNumToVar(New String(Me.sHPInt.AbiAddlIndices_68), 0)
                        Rec.AbiAddlIndices(68) = HPUnsignedNumToVar(New String(Me.sHPInt.AbiAddlIndices_69), 0)
                        Rec.AbiAddlIndices(69) = HPUnsignedNumToVar(New String(Me.sHPInt.AbiAddlIndices_70), 0)
                        Rec.AbiAddlIndices(70) = HPUnsignedNumToVar(New String(Me.sHPInt.AbiAddlIndices_71), 0)
                        Rec.AbiAddlIndices(71) = HPUnsignedNumToVar(New String(Me.sHPInt.AbiAddlIndices_72), 0)
                        Rec.AbiAddlIndices(72) = HPUnsignedNumToVar(New String(Me.sHPInt.AbiAddlIndices_73), 0)
                        Rec.AbiAddlIndices(73) = HPUnsignedNumToVar(New String(Me.sHPInt.AbiAddlIndices_74), 0)
                        Rec.AbiAddlIndices(74) = HPUnsignedNumToVar(New String(Me.sHPInt.AbiAddlIndices_75), 0)
                        Rec.AbiAddlIndices(75) = HPUnsignedNumToVar(New String(Me.sHPInt.AbiAddlIndices_76), 0)
                        Rec.AbiAddlIndices(76) = HPUnsignedNumToVar(New String(Me.sHPInt.AbiAddlIndices_77), 0)
                        Rec.AbiAddlIndices(77) = HPUnsignedNumToVar(New String(Me.sHPInt.AbiAddlIndices_78), 0)
                        Rec.AbiAddlIndices(78) = HPUnsignedNumToVar(New String(Me.sHPInt.AbiAddlIndices_79), 0)
                        Rec.AbiAddlIndices(79) = HPUnsignedNumToVar(New String(Me.sHPInt.AbiAddlIndices_80), 0)
                        Rec.AbiAddlIndices(80) = HPUnsignedNumToVar(New String(Me.sHPInt.AbiAddlIndices_81), 0)
                        Rec.AbiAddlIndices(81) = HPUnsignedNumToVar(New String(Me.sHPInt.AbiAddlIndices_82), 0)
                        Rec.AbiAddlIndices(82) = HPUnsignedNumToVar(New String(Me.sHPInt.AbiAddlIndices_83), 0)
                        Rec.AbiAddlIndices(83) = HPUnsignedNumToVar(New String(Me.sHPInt.AbiAddlIndices_84), 0)
                        Rec.AbiAddlIndices(84) = HPUnsignedNumToVar(New String(Me.sHPInt.AbiAddlIndices_85), 0)
                        Rec.AbiAddlIndices(85) = HPUnsignedNumToVar(New String(Me.sHPInt.AbiAddlIndices_86), 0)
                        Rec.AbiAddlIndices(86) = HPUnsignedNumToVar(New String(Me.sHPInt.AbiAddlIndices_87), 0)
                        Rec.AbiAddlIndices(87) = HPUnsignedNumToVar(New String(Me.sHPInt.AbiAddlIndices_88), 0)
                        Rec.AbiAddlIndices(88) = HPUnsignedNumToVar(New String(Me.sHPInt.AbiAddlIndices_89), 0)
                        Rec.AbiAddlIndices(89) = HPUnsignedNumToVar(New String(Me.sHPInt.AbiAddlIndices_90), 0)
                        ' The audit identifier is converted as text, matching the other branch.
                        Rec.AbiAuditId = HPStrToVBStr(New String(Me.sHPInt.AbiAuditId))
                        ' This layout's audit date goes through COMPToVBDate instead of the
                        ' unsigned-number date converter used for QDBI.
                        Rec.AbiAuditDate = COMPToVBDate(New String(Me.sHPInt.AbiAuditDate))
                        ' The audit time likewise uses COMPToVar with argument 0, mirroring the
                        ' converter pair chosen for the date in this branch.
                        Rec.AbiAuditTime = COMPToVar(New String(Me.sHPInt.AbiAuditTime), 0)
                        ' The last member is converted exactly as in the QDBI branch.
                        Rec.AbiDockRateSource = HPStrToVBStr(New String(Me.sHPInt.AbiDockRateSource))
                End Select
                ' Rec is returned by value. A call that returns normally has run every assignment
                ' of its branch, because any failure partway through leaves through the Catch
                ' instead of returning a half-filled record.
                Return Rec
            Catch e As Exception
                ' On any failure a modal message box showing the structure name, the message and
                ' the stack trace appears first. The exception is not rethrown until the user
                ' dismisses it.
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>M_ABT_INDICES.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                ' The rethrown ApplicationException carries the original message and stack trace
                ' only as text in its own message. The caught exception is not passed as an inner
                ' exception, so callers see ApplicationException rather than the original
                ' exception type.
                Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>M_ABT_INDICES.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
            End Try

        End Function

    End Structure


End Class
