' Turns one flat record string into a populated M_PAY_NAME, choosing between two record layouts by
' a format name. The text is first parsed into a layout-specific intermediate, sQDBIInt for "QDBI"
' and sHPInt for anything else, which is kept on the current instance. Each field of that
' intermediate is then converted one by one into the fields and arrays of a fresh result. Both
' branches fill the same target members in the same order and differ only in which intermediate
' they read and in how the year and the audit date and time are converted. Option Strict Off
' allows implicit narrowing and late-bound conversions in these assignments, so a type mismatch
' shows up only at run time, inside the Try, where any failure shows a message box and then
' surfaces as an ApplicationException.
Option Strict Off
Imports LorroZo.TELTANORNetBase.QSSHPNET

Partial Public Class PERPAY

    Partial Public Structure M_PAY_NAME

        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Reads str in the layout named by DataFormatString and returns a new M_PAY_NAME; the
        ''' instance it is called on supplies only the parsing intermediates and is not itself the
        ''' result. Because M_PAY_NAME is a structure, the intermediate it stores persists only when
        ''' the method is called on a variable, not on a temporary copy such as a property's return
        ''' value.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As M_PAY_NAME
            ' The parse and every conversion and array write run inside this Try, so any exception
            ' they raise reaches the single handler below.
            Try
                ' A fresh value is built rather than filling Me, so any member the branches do not
                ' set keeps whatever the New(Nothing) constructor gives it. The Ps and Pc writes
                ' below assume its arrays hold at least 10 and 100 slots; fewer slots, or no
                ' array, raise an exception that lands in the Catch.
                Dim rv As New M_PAY_NAME(Nothing)
                ' The format name is upper-cased and trimmed before matching, so " qdbi " selects
                ' the QDBI branch. Any other text, such as "HP", an empty string or a misspelling
                ' like "QDB", falls through to Case Else without error.
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        ' The parsed QDBI record is stored back into Me.sQDBIInt before its fields
                        ' are read; sHPInt is left untouched in this branch.
                        Me.sQDBIInt = Me.sQDBIInt.FromString(str)
                        ' Each text field goes through HPStrToVBStr before it is stored, so the
                        ' result holds converted strings rather than the raw layout fields.
                        rv.SeqNo = HPStrToVBStr(Me.sQDBIInt.SeqNo)
                        ' Unlike the other branch, the year goes through QDBIYearToVBStr with the
                        ' fixed second argument "XX" instead of plain string conversion.
                        rv.Yr = QDBIYearToVBStr(Me.sQDBIInt.Yr, "XX")
                        rv.Paynam = HPStrToVBStr(Me.sQDBIInt.Paynam)
                        ' The source fields are numbered from 1 and the array from 0, so Ps_1
                        ' lands in Ps(0) and Ps_10 in Ps(9); each index is the field's suffix
                        ' minus one.
                        rv.Ps(0) = HPStrToVBStr(Me.sQDBIInt.Ps_1)
                        rv.Ps(1) = HPStrToVBStr(Me.sQDBIInt.Ps_2)
                        rv.Ps(2) = HPStrToVBStr(Me.sQDBIInt.Ps_3)
                        rv.Ps(3) = HPStrToVBStr(Me.sQDBIInt.Ps_4)
                        rv.Ps(4) = HPStrToVBStr(Me.sQDBIInt.Ps_5)
                        rv.Ps(5) = HPStrToVBStr(Me.sQDBIInt.Ps_6)
                        rv.Ps(6) = HPStrToVBStr(Me.sQDBIInt.Ps_7)
                        rv.Ps(7) = HPStrToVBStr(Me.sQDBIInt.Ps_8)
                        rv.Ps(8) = HPStrToVBStr(Me.sQDBIInt.Ps_9)
                        rv.Ps(9) = HPStrToVBStr(Me.sQDBIInt.Ps_10)
                        ' The same shift applies across the hundred Pc fields: Pc_1 goes to Pc(0),
                        ' Pc_50 to Pc(49) and Pc_100 to Pc(99). Adding or removing a slot means
                        ' changing both this list and the matching one in the other branch.
                        rv.Pc(0) = HPStrToVBStr(Me.sQDBIInt.Pc_1)
                        rv.Pc(1) = HPStrToVBStr(Me.sQDBIInt.Pc_2)
                        rv.Pc(2) = HPStrToVBStr(Me.sQDBIInt.Pc_3)
                        rv.Pc(3) = HPStrToVBStr(Me.sQDBIInt.Pc_4)
                        rv.Pc(4) = HPStrToVBStr(Me.sQDBIInt.Pc_5)
                        rv.Pc(5) = HPStrToVBStr(Me.sQDBIInt.Pc_6)
                        rv.Pc(6) = HPStrToVBStr(Me.sQDBIInt.Pc_7)
                        rv.Pc(7) = HPStrToVBStr(Me.sQDBIInt.Pc_8)
                        rv.Pc(8) = HPStrToVBStr(Me.sQDBIInt.Pc_9)
                        rv.Pc(9) = HPStrToVBStr(Me.sQDBIInt.Pc_10)
                        rv.Pc(10) = HPStrToVBStr(Me.sQDBIInt.Pc_11)
                        rv.Pc(11) = HPStrToVBStr(Me.sQDBIInt.Pc_12)
                        rv.Pc(12) = HPStrToVBStr(Me.sQDBIInt.Pc_13)
                        rv.Pc(13) = HPStrToVBStr(Me.sQDBIInt.Pc_14)
                        rv.Pc(14) = HPStrToVBStr(Me.sQDBIInt.Pc_15)
                        rv.Pc(15) = HPStrToVBStr(Me.sQDBIInt.Pc_16)
                        rv.Pc(16) = HPStrToVBStr(Me.sQDBIInt.Pc_17)
                        rv.Pc(17) = HPStrToVBStr(Me.sQDBIInt.Pc_18)
                        rv.Pc(18) = HPStrToVBStr(Me.sQDBIInt.Pc_19)
                        rv.Pc(19) = HPStrToVBStr(Me.sQDBIInt.Pc_20)
                        rv.Pc(20) = HPStrToVBStr(Me.sQDBIInt.Pc_21)
                        rv.Pc(21) = HPStrToVBStr(Me.sQDBIInt.Pc_22)
                        rv.Pc(22) = HPStrToVBStr(Me.sQDBIInt.Pc_23)
                        rv.Pc(23) = HPStrToVBStr(Me.sQDBIInt.Pc_24)
                        rv.Pc(24) = HPStrToVBStr(Me.sQDBIInt.Pc_25)
                        rv.Pc(25) = HPStrToVBStr(Me.sQDBIInt.Pc_26)
                        rv.Pc(26) = HPStrToVBStr(Me.sQDBIInt.Pc_27)
                        rv.Pc(27) = HPStrToVBStr(Me.sQDBIInt.Pc_28)
                        rv.Pc(28) = HPStrToVBStr(Me.sQDBIInt.Pc_29)
                        rv.Pc(29) = HPStrToVBStr(Me.sQDBIInt.Pc_30)
                        rv.Pc(30) = HPStrToVBStr(Me.sQDBIInt.Pc_31)
                        rv.Pc(31) = HPStrToVBStr(Me.sQDBIInt.Pc_32)
                        rv.Pc(32) = HPStrToVBStr(Me.sQDBIInt.Pc_33)
                        rv.Pc(33) = HPStrToVBStr(Me.sQDBIInt.Pc_34)
                        rv.Pc(34) = HPStrToVBStr(Me.sQDBIInt.Pc_35)
                        rv.Pc(35) = HPStrToVBStr(Me.sQDBIInt.Pc_36)
                        rv.Pc(36) = HPStrToVBStr(Me.sQDBIInt.Pc_37)
                        rv.Pc(37) = HPStrToVBStr(Me.sQDBIInt.Pc_38)
                        rv.Pc(38) = HPStrToVBStr(Me.sQDBIInt.Pc_39)
                        rv.Pc(39) = HPStrToVBStr(Me.sQDBIInt.Pc_40)
                        rv.Pc(40) = HPStrToVBStr(Me.sQDBIInt.Pc_41)
                        rv.Pc(41) = HPStrToVBStr(Me.sQDBIInt.Pc_42)
                        rv.Pc(42) = HPStrToVBStr(Me.sQDBIInt.Pc_43)
                        rv.Pc(43) = HPStrToVBStr(Me.sQDBIInt.Pc_44)
                        rv.Pc(44) = HPStrToVBStr(Me.sQDBIInt.Pc_45)
                        rv.Pc(45) = HPStrToVBStr(Me.sQDBIInt.Pc_46)
                        rv.Pc(46) = HPStrToVBStr(Me.sQDBIInt.Pc_47)
                        rv.Pc(47) = HPStrToVBStr(Me.sQDBIInt.Pc_48)
                        rv.Pc(48) = HPStrToVBStr(Me.sQDBIInt.Pc_49)
                        rv.Pc(49) = HPStrToVBStr(Me.sQDBIInt.Pc_50)
                        rv.Pc(50) = HPStrToVBStr(Me.sQDBIInt.Pc_51)
                        rv.Pc(51) = HPStrToVBStr(Me.sQDBIInt.Pc_52)
                        rv.Pc(52) = HPStrToVBStr(Me.sQDBIInt.Pc_53)
                        rv.Pc(53) = HPStrToVBStr(Me.sQDBIInt.Pc_54)
                        rv.Pc(54) = HPStrToVBStr(Me.sQDBIInt.Pc_55)
                        rv.Pc(55) = HPStrToVBStr(Me.sQDBIInt.Pc_56)
                        rv.Pc(56) = HPStrToVBStr(Me.sQDBIInt.Pc_57)
                        rv.Pc(57) = HPStrToVBStr(Me.sQDBIInt.Pc_58)
                        rv.Pc(58) = HPStrToVBStr(Me.sQDBIInt.Pc_59)
                        rv.Pc(59) = HPStrToVBStr(Me.sQDBIInt.Pc_60)
                        rv.Pc(60) = HPStrToVBStr(Me.sQDBIInt.Pc_61)
                        rv.Pc(61) = HPStrToVBStr(Me.sQDBIInt.Pc_62)
                        rv.Pc(62) = HPStrToVBStr(Me.sQDBIInt.Pc_63)
                        rv.Pc(63) = HPStrToVBStr(Me.sQDBIInt.Pc_64)
                        rv.Pc(64) = HPStrToVBStr(Me.sQDBIInt.Pc_65)
                        rv.Pc(65) = HPStrToVBStr(Me.sQDBIInt.Pc_66)
                        rv.Pc(66) = HPStrToVBStr(Me.sQDBIInt.Pc_67)
                        rv.Pc(67) = HPStrToVBStr(Me.sQDBIInt.Pc_68)
                        rv.Pc(68) = HPStrToVBStr(Me.sQDBIInt.Pc_69)
                        rv.Pc(69) = HPStrToVBStr(Me.sQDBIInt.Pc_70)
                        rv.Pc(70) = HPStrToVBStr(Me.sQDBIInt.Pc_71)
                        rv.Pc(71) = HPStrToVBStr(Me.sQDBIInt.Pc_72)
                        rv.Pc(72) = HPStrToVBStr(Me.sQDBIInt.Pc_73)
                        rv.Pc(73) = HPStrToVBStr(Me.sQDBIInt.Pc_74)
                        rv.Pc(74) = HPStrToVBStr(Me.sQDBIInt.Pc_75)
                        rv.Pc(75) = HPStrToVBStr(Me.sQDBIInt.Pc_76)
                        rv.Pc(76) = HPStrToVBStr(Me.sQDBIInt.Pc_77)
                        rv.Pc(77) = HPStrToVBStr(Me.sQDBIInt.Pc_78)
                        rv.Pc(78) = HPStrToVBStr(Me.sQDBIInt.Pc_79)
                        rv.Pc(79) = HPStrToVBStr(Me.sQDBIInt.Pc_80)
                        rv.Pc(80) = HPStrToVBStr(Me.sQDBIInt.Pc_81)
                        rv.Pc(81) = HPStrToVBStr(Me.sQDBIInt.Pc_82)
                        rv.Pc(82) = HPStrToVBStr(Me.sQDBIInt.Pc_83)
                        rv.Pc(83) = HPStrToVBStr(Me.sQDBIInt.Pc_84)
                        rv.Pc(84) = HPStrToVBStr(Me.sQDBIInt.Pc_85)
                        rv.Pc(85) = HPStrToVBStr(Me.sQDBIInt.Pc_86)
                        rv.Pc(86) = HPStrToVBStr(Me.sQDBIInt.Pc_87)
                        rv.Pc(87) = HPStrToVBStr(Me.sQDBIInt.Pc_88)
                        rv.Pc(88) = HPStrToVBStr(Me.sQDBIInt.Pc_89)
                        rv.Pc(89) = HPStrToVBStr(Me.sQDBIInt.Pc_90)
                        rv.Pc(90) = HPStrToVBStr(Me.sQDBIInt.Pc_91)
                        rv.Pc(91) = HPStrToVBStr(Me.sQDBIInt.Pc_92)
                        rv.Pc(92) = HPStrToVBStr(Me.sQDBIInt.Pc_93)
                        rv.Pc(93) = HPStrToVBStr(Me.sQDBIInt.Pc_94)
                        rv.Pc(94) = HPStrToVBStr(Me.sQDBIInt.Pc_95)
                        rv.Pc(95) = HPStrToVBStr(Me.sQDBIInt.Pc_96)
                        rv.Pc(96) = HPStrToVBStr(Me.sQDBIInt.Pc_97)
                        rv.Pc(97) = HPStrToVBStr(Me.sQDBIInt.Pc_98)
                        rv.Pc(98) = HPStrToVBStr(Me.sQDBIInt.Pc_99)
                        rv.Pc(99) = HPStrToVBStr(Me.sQDBIInt.Pc_100)
                        ' After the arrays, the remaining text fields are copied in the same order
                        ' as in the other branch. Keeping the two lists aligned makes it easy to
                        ' check that both layouts fill the same members.
                        rv.CancelApd = HPStrToVBStr(Me.sQDBIInt.CancelApd)
                        rv.IgnoreSpecialTax = HPStrToVBStr(Me.sQDBIInt.IgnoreSpecialTax)
                        rv.User1 = HPStrToVBStr(Me.sQDBIInt.User1)
                        rv.PrintLeave = HPStrToVBStr(Me.sQDBIInt.PrintLeave)
                        rv.User3 = HPStrToVBStr(Me.sQDBIInt.User3)
                        rv.User4 = HPStrToVBStr(Me.sQDBIInt.User4)
                        rv.PdcRuleSet = HPStrToVBStr(Me.sQDBIInt.PdcRuleSet)
                        rv.Rfu = HPStrToVBStr(Me.sQDBIInt.Rfu)
                        rv.AuditId = HPStrToVBStr(Me.sQDBIInt.AuditId)
                        ' In this layout the audit date is read as an unsigned numeric field and
                        ' turned into a date by HPUnsignedNumToVBDate.
                        rv.AuditDate = HPUnsignedNumToVBDate(Me.sQDBIInt.AuditDate)
                        ' The audit time is converted with 0 as the second argument and then
                        ' narrowed with CInt. A value outside the Integer range raises an
                        ' OverflowException and non-numeric text raises an InvalidCastException;
                        ' both are caught below.
                        rv.AuditTime = CInt(HPUnsignedNumToVar(Me.sQDBIInt.AuditTime, 0))
                    ' Every format name other than QDBI, including an empty one, is treated as the
                    ' HP layout.
                    Case Else
                        ' Mirrors the QDBI branch but parses into Me.sHPInt, leaving sQDBIInt as
                        ' it was.
                        Me.sHPInt = Me.sHPInt.FromString(str)
                        rv.SeqNo = HPStrToVBStr(Me.sHPInt.SeqNo)
                        ' Here the year is copied as plain converted text, with no year-specific
                        ' handling.
                        rv.Yr = HPStrToVBStr(Me.sHPInt.Yr)
                        rv.Paynam = HPStrToVBStr(Me.sHPInt.Paynam)
                        ' Same one-based to zero-based shift as above: Ps_1 through Ps_10 fill
                        ' Ps(0) through Ps(9).
                        rv.Ps(0) = HPStrToVBStr(Me.sHPInt.Ps_1)
                        rv.Ps(1) = HPStrToVBStr(Me.sHPInt.Ps_2)
                        rv.Ps(2) = HPStrToVBStr(Me.sHPInt.Ps_3)
                        rv.Ps(3) = HPStrToVBStr(Me.sHPInt.Ps_4)
                        rv.Ps(4) = HPStrToVBStr(Me.sHPInt.Ps_5)
                        rv.Ps(5) = HPStrToVBStr(Me.sHPInt.Ps_6)
                        rv.Ps(6) = HPStrToVBStr(Me.sHPInt.Ps_7)
                        rv.Ps(7) = HPStrToVBStr(Me.sHPInt.Ps_8)
                        rv.Ps(8) = HPStrToVBStr(Me.sHPInt.Ps_9)
                        rv.Ps(9) = HPStrToVBStr(Me.sHPInt.Ps_10)
                        ' Pc_1 through Pc_100 fill Pc(0) through Pc(99); this list must stay in
                        ' step with the QDBI branch's list.
                        rv.Pc(0) = HPStrToVBStr(Me.sHPInt.Pc_1)
                        rv.Pc(1) = HPStrToVBStr(Me.sHPInt.Pc_2)
                        rv.Pc(2) = HPStrToVBStr(Me.sHPInt.Pc_3)
                        rv.Pc(3) = HPStrToVBStr(Me.sHPInt.Pc_4)
                        rv.Pc(4) = HPStrToVBStr(Me.sHPInt.Pc_5)
                        rv.Pc(5) = HPStrToVBStr(Me.sHPInt.Pc_6)
                        rv.Pc(6) = HPStrToVBStr(Me.sHPInt.Pc_7)
                        rv.Pc(7) = HPStrToVBStr(Me.sHPInt.Pc_8)
                        rv.Pc(8) = HPStrToVBStr(Me.sHPInt.Pc_9)
                        rv.Pc(9) = HPStrToVBStr(Me.sHPInt.Pc_10)
                        rv.Pc(10) = HPStrToVBStr(Me.sHPInt.Pc_11)
                        rv.Pc(11) = HPStrToVBStr(Me.sHPInt.Pc_12)
                        rv.Pc(12) = HPStrToVBStr(Me.sHPInt.Pc_13)
                        rv.Pc(13) = HPStrToVBStr(Me.sHPInt.Pc_14)
                        rv.Pc(14) = HPStrToVBStr(Me.sHPInt.Pc_15)
                        rv.Pc(15) = HPStrToVBStr(Me.sHPInt.Pc_16)
                        rv.Pc(16) = HPStrToVBStr(Me.sHPInt.Pc_17)
                        rv.Pc(17) = HPStrToVBStr(Me.sHPInt.Pc_18)
                        rv.Pc(18) = HPStrToVBStr(Me.sHPInt.Pc_19)
                        rv.Pc(19) = HPStrToVBStr(Me.sHPInt.Pc_20)
                        rv.Pc(20) = HPStrToVBStr(Me.sHPInt.Pc_21)
                        rv.Pc(21) = HPStrToVBStr(Me.sHPInt.Pc_22)
                        rv.Pc(22) = HPStrToVBStr(Me.sHPInt.Pc_23)
                        rv.Pc(23) = HPStrToVBStr(Me.sHPInt.Pc_24)
                        rv.Pc(24) = HPStrToVBStr(Me.sHPInt.Pc_25)
                        rv.Pc(25) = HPStrToVBStr(Me.sHPInt.Pc_26)
                        rv.Pc(26) = HPStrToVBStr(Me.sHPInt.Pc_27)
                        rv.Pc(27) = HPStrToVBStr(Me.sHPInt.Pc_28)
                        rv.Pc(28) = HPStrToVBStr(Me.sHPInt.Pc_29)
                        rv.Pc(29) = HPStrToVBStr(Me.sHPInt.Pc_30)
                        rv.Pc(30) = HPStrToVBStr(Me.sHPInt.Pc_31)
                        rv.Pc(31) = HPStrToVBStr(Me.sHPInt.Pc_32)
                        rv.Pc(32) = HPStrToVBStr(Me.sHPInt.Pc_33)
                        rv.Pc(33) = HPStrToVBStr(Me.sHPInt.Pc_34)
                        rv.Pc(34) = HPStrToVBStr(Me.sHPInt.Pc_35)
                        rv.Pc(35) = HPStrToVBStr(Me.sHPInt.Pc_36)
                        rv.Pc(36) = HPStrToVBStr(Me.sHPInt.Pc_37)
                        rv.Pc(37) = HPStrToVBStr(Me.sHPInt.Pc_38)
                        rv.Pc(38) = HPStrToVBStr(Me.sHPInt.Pc_39)
                        rv.Pc(39) = HPStrToVBStr(Me.sHPInt.Pc_40)
                        rv.Pc(40) = HPStrToVBStr(Me.sHPInt.Pc_41)
                        rv.Pc(41) = HPStrToVBStr(Me.sHPInt.Pc_42)
                        rv.Pc(42) = HPStrToVBStr(Me.sHPInt.Pc_43)
                        rv.Pc(43) = HPStrToVBStr(Me.sHPInt.Pc_44)
                        rv.Pc(44) = HPStrToVBStr(Me.sHPInt.Pc_45)
                        rv.Pc(45) = HPStrToVBStr(Me.sHPInt.Pc_46)
                        rv.Pc(46) = HPStrToVBStr(Me.sHPInt.Pc_47)
                        rv.Pc(47) = HPStrToVBStr(Me.sHPInt.Pc_48)
                        rv.Pc(48) = HPStrToVBStr(Me.sHPInt.Pc_49)
                        rv.Pc(49) = HPStrToVBStr(Me.sHPInt.Pc_50)
                        rv.Pc(50) = HPStrToVBStr(Me.sHPInt.Pc_51)
                        rv.Pc(51) = HPStrToVBStr(Me.sHPInt.Pc_52)
                        rv.Pc(52) = HPStrToVBStr(Me.sHPInt.Pc_53)
                        rv.Pc(53) = HPStrToVBStr(Me.sHPInt.Pc_54)
                        rv.Pc(54) = HPStrToVBStr(Me.sHPInt.Pc_55)
                        rv.Pc(55) = HPStrToVBStr(Me.sHPInt.Pc_56)
                        rv.Pc(56) = HPStrToVBStr(Me.sHPInt.Pc_57)
                        rv.Pc(57) = HPStrToVBStr(Me.sHPInt.Pc_58)
                        rv.Pc(58) = HPStrToVBStr(Me.sHPInt.Pc_59)
                        rv.Pc(59) = HPStrToVBStr(Me.sHPInt.Pc_60)
                        rv.Pc(60) = HPStrToVBStr(Me.sHPInt.Pc_61)
                        rv.Pc(61) = HPStrToVBStr(Me.sHPInt.Pc_62)
                        rv.Pc(62) = HPStrToVBStr(Me.sHPInt.Pc_63)
                        rv.Pc(63) = HPStrToVBStr(Me.sHPInt.Pc_64)
                        rv.Pc(64) = HPStrToVBStr(Me.sHPInt.Pc_65)
                        rv.Pc(65) = HPStrToVBStr(Me.sHPInt.Pc_66)
                        rv.Pc(66) = HPStrToVBStr(Me.sHPInt.Pc_67)
                        rv.Pc(67) = HPStrToVBStr(Me.sHPInt.Pc_68)
                        rv.Pc(68) = HPStrToVBStr(Me.sHPInt.Pc_69)
                        rv.Pc(69) = HPStrToVBStr(Me.sHPInt.Pc_70)
                        rv.Pc(70) = HPStrToVBStr(Me.sHPInt.Pc_71)
                        rv.Pc(71) = HPStrToVBStr(Me.sHPInt.Pc_72)
                        rv.Pc(72) = HPStrToVBStr(Me.sHPInt.Pc_73)
                        rv.Pc(73) = HPStrToVBStr(Me.sHPInt.Pc_74)
                        rv.Pc(74) = HPStrToVBStr(Me.sHPInt.Pc_75)
                        rv.Pc(75) = HPStrToVBStr(Me.sHPInt.Pc_76)
                        rv.Pc(76) = HPStrToVBStr(Me.sHPInt.Pc_77)
                        rv.Pc(77) = HPStrToVBStr(Me.sHPInt.Pc_78)
                        rv.Pc(78) = HPStrToVBStr(Me.sHPInt.Pc_79)
                        rv.Pc(79) = HPStrToVBStr(Me.sHPInt.Pc_80)
                        rv.Pc(80) = HPStrToVBStr(Me.sHPInt.Pc_81)
                        rv.Pc(81) = HPStrToVBStr(Me.sHPInt.Pc_82)
                        rv.Pc(82) = HPStrToVBStr(Me.sHPInt.Pc_83)
                        rv.Pc(83) = HPStrToVBStr(Me.sHPInt.Pc_84)
                        rv.Pc(84) = HPStrToVBStr(Me.sHPInt.Pc_85)
                        rv.Pc(85) = HPStrToVBStr(Me.sHPInt.Pc_86)
                        rv.Pc(86) = HPStrToVBStr(Me.sHPInt.Pc_87)
                        rv.Pc(87) = HPStrToVBStr(Me.sHPInt.Pc_88)
                        rv.Pc(88) = HPStrToVBStr(Me.sHPInt.Pc_89)
                        rv.Pc(89) = HPStrToVBStr(Me.sHPInt.Pc_90)
                        rv.Pc(90) = HPStrToVBStr(Me.sHPInt.Pc_91)
                        rv.Pc(91) = HPStrToVBStr(Me.sHPInt.Pc_92)
                        rv.Pc(92) = HPStrToVBStr(Me.sHPInt.Pc_93)
                        rv.Pc(93) = HPStrToVBStr(Me.sHPInt.Pc_94)
                        rv.Pc(94) = HPStrToVBStr(Me.sHPInt.Pc_95)
                        rv.Pc(95) = HPStrToVBStr(Me.sHPInt.Pc_96)
                        rv.Pc(96) = HPStrToVBStr(Me.sHPInt.Pc_97)
                        rv.Pc(97) = HPStrToVBStr(Me.sHPInt.Pc_98)
                        rv.Pc(98) = HPStrToVBStr(Me.sHPInt.Pc_99)
                        rv.Pc(99) = HPStrToVBStr(Me.sHPInt.Pc_100)
                        rv.CancelApd = HPStrToVBStr(Me.sHPInt.CancelApd)
                        rv.IgnoreSpecialTax = HPStrToVBStr(Me.sHPInt.IgnoreSpecialTax)
                        rv.User1 = HPStrToVBStr(Me.sHPInt.User1)
                        rv.PrintLeave = HPStrToVBStr(Me.sHPInt.PrintLeave)
                        rv.User3 = HPStrToVBStr(Me.sHPInt.User3)
                        rv.User4 = HPStrToVBStr(Me.sHPInt.User4)
                        rv.PdcRuleSet = HPStrToVBStr(Me.sHPInt.PdcRuleSet)
                        rv.Rfu = HPStrToVBStr(Me.sHPInt.Rfu)
                        rv.AuditId = HPStrToVBStr(Me.sHPInt.AuditId)
                        ' In this layout the audit date and time are read through the COMP
                        ' converters instead of the unsigned-number ones. Apart from the year,
                        ' this is the only difference from the QDBI branch.
                        rv.AuditDate = COMPToVBDate(Me.sHPInt.AuditDate)
                        ' As in the QDBI branch, the result is narrowed with CInt, so an
                        ' out-of-range or non-numeric value throws and is handled by the Catch.
                        rv.AuditTime = CInt(COMPToVar(Me.sHPInt.AuditTime, 0))
                End Select
                ' The return value is assigned only after every field has been copied, so a
                ' failure partway through never hands back a half-filled record; the exception
                ' path leaves through the throw instead.
                FromString = rv
            Catch ex As Exception
                ' A modal message box with the error text and stack trace is shown first, so in an
                ' interactive session the throw below waits until the user dismisses it.
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>M_PAY_NAME.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                ' The caller receives an ApplicationException whose message embeds the original
                ' message and stack trace as text, tagged with the class and structure names.
                Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>M_PAY_NAME.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function
    End Structure

End Class
