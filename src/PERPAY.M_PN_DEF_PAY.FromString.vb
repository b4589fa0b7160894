' Builds an M_PN_DEF_PAY value from one raw record string, reading it in one of two source layouts
' chosen by the DataFormatString argument. The string is first split into raw fields by the
' FromString of a layout holder: sQDBIInt when the format is "QDBI", sHPInt for any other format.
' Each raw field is then converted by a helper and copied into the matching member of a fresh
' structure, with numbered source fields placed in zero-based arrays. The two branches fill the
' same members and differ only in how year, audit date and audit time are decoded. Any failure is
' shown in a message box and then rethrown as an ApplicationException.
Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase.QSSHPNET


Partial Public Class PERPAY

    Partial Public Structure M_PN_DEF_PAY
        Implements TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' The result is always a new value, not the instance the method is called on. Its only
        ''' side effect is replacing the layout holder that the chosen branch parses into. The
        ''' caller picks the layout, and the method does not check that str really has that layout.
        ''' A mismatch shows up only as a failure inside a helper or as wrongly split fields.
        ''' </summary>
        Public Function FromString(str As String, DataFormatString As String) As M_PN_DEF_PAY
            ' The Try covers the holder parse, every helper conversion and every array write, so a
            ' failure in any of them goes through the same Catch.
            Try
                ' The arrays are written by index straight away, so the constructor called with
                ' Nothing must already size Ps to at least 10 slots, PcNo to 100 and YrNo to 10.
                ' If any array is shorter, the first write past its end raises an index error,
                ' which the Catch reports.
                Dim RetVal As New M_PN_DEF_PAY(Nothing)
                ' The format name is upper-cased and trimmed before matching, so " qdbi " and
                ' "Qdbi" both select the QDBI branch. Only the exact letters QDBI, ignoring case
                ' and surrounding spaces, choose it.
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        ' The parsed record is stored back into sQDBIInt, not in a local variable.
                        ' It stays there after the call and is replaced on the next QDBI parse.
                        sQDBIInt = sQDBIInt.FromString(str)
                        ' Text fields pass through HPStrToVBStr in both branches, so SeqNo,
                        ' Paynam, Ps, PcNo, Rfu and AuditId are converted in the same way
                        ' whichever layout is read.
                        RetVal.SeqNo = HPStrToVBStr(sQDBIInt.SeqNo)
                        ' In this layout the year goes through QDBIYearToVBStr with "XX" as its
                        ' second argument, while the other branch copies the year as plain text.
                        ' The same raw year can therefore give different strings depending on the
                        ' format name.
                        RetVal.Yr = QDBIYearToVBStr(sQDBIInt.Yr, "XX")
                        RetVal.Paynam = HPStrToVBStr(sQDBIInt.Paynam)
                        ' Numbered source fields start at 1 and the arrays start at 0, so each
                        ' source field N goes to index N minus 1. Here Ps_1 goes to Ps(0), and
                        ' Ps_10 fills the last slot, Ps(9).
                        RetVal.Ps(0) = HPStrToVBStr(sQDBIInt.Ps_1)
                        RetVal.Ps(1) = HPStrToVBStr(sQDBIInt.Ps_2)
                        RetVal.Ps(2) = HPStrToVBStr(sQDBIInt.Ps_3)
                        RetVal.Ps(3) = HPStrToVBStr(sQDBIInt.Ps_4)
                        RetVal.Ps(4) = HPStrToVBStr(sQDBIInt.Ps_5)
                        RetVal.Ps(5) = HPStrToVBStr(sQDBIInt.Ps_6)
                        RetVal.Ps(6) = HPStrToVBStr(sQDBIInt.Ps_7)
                        RetVal.Ps(7) = HPStrToVBStr(sQDBIInt.Ps_8)
                        RetVal.Ps(8) = HPStrToVBStr(sQDBIInt.Ps_9)
                        RetVal.Ps(9) = HPStrToVBStr(sQDBIInt.Ps_10)
                        ' PcNo has the same shift over 100 fields. For example, PcNo_37 lands in
                        ' PcNo(36), and PcNo_100 lands in PcNo(99).
                        RetVal.PcNo(0) = HPStrToVBStr(sQDBIInt.PcNo_1)
                        RetVal.PcNo(1) = HPStrToVBStr(sQDBIInt.PcNo_2)
                        RetVal.PcNo(2) = HPStrToVBStr(sQDBIInt.PcNo_3)
                        RetVal.PcNo(3) = HPStrToVBStr(sQDBIInt.PcNo_4)
                        RetVal.PcNo(4) = HPStrToVBStr(sQDBIInt.PcNo_5)
                        RetVal.PcNo(5) = HPStrToVBStr(sQDBIInt.PcNo_6)
                        RetVal.PcNo(6) = HPStrToVBStr(sQDBIInt.PcNo_7)
                        RetVal.PcNo(7) = HPStrToVBStr(sQDBIInt.PcNo_8)
                        RetVal.PcNo(8) = HPStrToVBStr(sQDBIInt.PcNo_9)
                        RetVal.PcNo(9) = HPStrToVBStr(sQDBIInt.PcNo_10)
                        RetVal.PcNo(10) = HPStrToVBStr(sQDBIInt.PcNo_11)
                        RetVal.PcNo(11) = HPStrToVBStr(sQDBIInt.PcNo_12)
                        RetVal.PcNo(12) = HPStrToVBStr(sQDBIInt.PcNo_13)
                        RetVal.PcNo(13) = HPStrToVBStr(sQDBIInt.PcNo_14)
                        RetVal.PcNo(14) = HPStrToVBStr(sQDBIInt.PcNo_15)
                        RetVal.PcNo(15) = HPStrToVBStr(sQDBIInt.PcNo_16)
                        RetVal.PcNo(16) = HPStrToVBStr(sQDBIInt.PcNo_17)
                        RetVal.PcNo(17) = HPStrToVBStr(sQDBIInt.PcNo_18)
                        RetVal.PcNo(18) = HPStrToVBStr(sQDBIInt.PcNo_19)
                        RetVal.PcNo(19) = HPStrToVBStr(sQDBIInt.PcNo_20)
                        RetVal.PcNo(20) = HPStrToVBStr(sQDBIInt.PcNo_21)
                        RetVal.PcNo(21) = HPStrToVBStr(sQDBIInt.PcNo_22)
                        RetVal.PcNo(22) = HPStrToVBStr(sQDBIInt.PcNo_23)
                        RetVal.PcNo(23) = HPStrToVBStr(sQDBIInt.PcNo_24)
                        RetVal.PcNo(24) = HPStrToVBStr(sQDBIInt.PcNo_25)
                        RetVal.PcNo(25) = HPStrToVBStr(sQDBIInt.PcNo_26)
                        RetVal.PcNo(26) = HPStrToVBStr(sQDBIInt.PcNo_27)
                        RetVal.PcNo(27) = HPStrToVBStr(sQDBIInt.PcNo_28)
                        RetVal.PcNo(28) = HPStrToVBStr(sQDBIInt.PcNo_29)
                        RetVal.PcNo(29) = HPStrToVBStr(sQDBIInt.PcNo_30)
                        ' The mapping stays regular through the whole run, so a slip in one index
                        ' would overwrite a neighbour and leave one slot at its constructor value.
                        ' No error would be raised.
                        RetVal.PcNo(30) = HPStrToVBStr(sQDBIInt.PcNo_31)
                        RetVal.PcNo(31) = HPStrToVBStr(sQDBIInt.PcNo_32)
                        RetVal.PcNo(32) = HPStrToVBStr(sQDBIInt.PcNo_33)
                        RetVal.PcNo(33) = HPStrToVBStr(sQDBIInt.PcNo_34)
                        RetVal.PcNo(34) = HPStrToVBStr(sQDBIInt.PcNo_35)
                        RetVal.PcNo(35) = HPStrToVBStr(sQDBIInt.PcNo_36)
                        RetVal.PcNo(36) = HPStrToVBStr(sQDBIInt.PcNo_37)
                        RetVal.PcNo(37) = HPStrToVBStr(sQDBIInt.PcNo_38)
                        RetVal.PcNo(38) = HPStrToVBStr(sQDBIInt.PcNo_39)
                        RetVal.PcNo(39) = HPStrToVBStr(sQDBIInt.PcNo_40)
                        RetVal.PcNo(40) = HPStrToVBStr(sQDBIInt.PcNo_41)
                        RetVal.PcNo(41) = HPStrToVBStr(sQDBIInt.PcNo_42)
                        RetVal.PcNo(42) = HPStrToVBStr(sQDBIInt.PcNo_43)
                        RetVal.PcNo(43) = HPStrToVBStr(sQDBIInt.PcNo_44)
                        RetVal.PcNo(44) = HPStrToVBStr(sQDBIInt.PcNo_45)
                        RetVal.PcNo(45) = HPStrToVBStr(sQDBIInt.PcNo_46)
                        RetVal.PcNo(46) = HPStrToVBStr(sQDBIInt.PcNo_47)
                        RetVal.PcNo(47) = HPStrToVBStr(sQDBIInt.PcNo_48)
                        RetVal.PcNo(48) = HPStrToVBStr(sQDBIInt.PcNo_49)
                        RetVal.PcNo(49) = HPStrToVBStr(sQDBIInt.PcNo_50)
                        RetVal.PcNo(50) = HPStrToVBStr(sQDBIInt.PcNo_51)
                        RetVal.PcNo(51) = HPStrToVBStr(sQDBIInt.PcNo_52)
                        RetVal.PcNo(52) = HPStrToVBStr(sQDBIInt.PcNo_53)
                        RetVal.PcNo(53) = HPStrToVBStr(sQDBIInt.PcNo_54)
                        RetVal.PcNo(54) = HPStrToVBStr(sQDBIInt.PcNo_55)
                        RetVal.PcNo(55) = HPStrToVBStr(sQDBIInt.PcNo_56)
                        RetVal.PcNo(56) = HPStrToVBStr(sQDBIInt.PcNo_57)
                        RetVal.PcNo(57) = HPStrToVBStr(sQDBIInt.PcNo_58)
                        RetVal.PcNo(58) = HPStrToVBStr(sQDBIInt.PcNo_59)
                        RetVal.PcNo(59) = HPStrToVBStr(sQDBIInt.PcNo_60)
                        RetVal.PcNo(60) = HPStrToVBStr(sQDBIInt.PcNo_61)
                        RetVal.PcNo(61) = HPStrToVBStr(sQDBIInt.PcNo_62)
                        RetVal.PcNo(62) = HPStrToVBStr(sQDBIInt.PcNo_63)
                        RetVal.PcNo(63) = HPStrToVBStr(sQDBIInt.PcNo_64)
                        RetVal.PcNo(64) = HPStrToVBStr(sQDBIInt.PcNo_65)
                        RetVal.PcNo(65) = HPStrToVBStr(sQDBIInt.PcNo_66)
                        RetVal.PcNo(66) = HPStrToVBStr(sQDBIInt.PcNo_67)
                        RetVal.PcNo(67) = HPStrToVBStr(sQDBIInt.PcNo_68)
                        RetVal.PcNo(68) = HPStrToVBStr(sQDBIInt.PcNo_69)
                        RetVal.PcNo(69) = HPStrToVBStr(sQDBIInt.PcNo_70)
                        RetVal.PcNo(70) = HPStrToVBStr(sQDBIInt.PcNo_71)
                        RetVal.PcNo(71) = HPStrToVBStr(sQDBIInt.PcNo_72)
                        RetVal.PcNo(72) = HPStrToVBStr(sQDBIInt.PcNo_73)
                        RetVal.PcNo(73) = HPStrToVBStr(sQDBIInt.PcNo_74)
                        RetVal.PcNo(74) = HPStrToVBStr(sQDBIInt.PcNo_75)
                        RetVal.PcNo(75) = HPStrToVBStr(sQDBIInt.PcNo_76)
                        RetVal.PcNo(76) = HPStrToVBStr(sQDBIInt.PcNo_77)
                        RetVal.PcNo(77) = HPStrToVBStr(sQDBIInt.PcNo_78)
                        RetVal.PcNo(78) = HPStrToVBStr(sQDBIInt.PcNo_79)
                        RetVal.PcNo(79) = HPStrToVBStr(sQDBIInt.PcNo_80)
                        RetVal.PcNo(80) = HPStrToVBStr(sQDBIInt.PcNo_81)
                        RetVal.PcNo(81) = HPStrToVBStr(sQDBIInt.PcNo_82)
                        RetVal.PcNo(82) = HPStrToVBStr(sQDBIInt.PcNo_83)
                        RetVal.PcNo(83) = HPStrToVBStr(sQDBIInt.PcNo_84)
                        RetVal.PcNo(84) = HPStrToVBStr(sQDBIInt.PcNo_85)
                        RetVal.PcNo(85) = HPStrToVBStr(sQDBIInt.PcNo_86)
                        RetVal.PcNo(86) = HPStrToVBStr(sQDBIInt.PcNo_87)
                        RetVal.PcNo(87) = HPStrToVBStr(sQDBIInt.PcNo_88)
                        RetVal.PcNo(88) = HPStrToVBStr(sQDBIInt.PcNo_89)
                        RetVal.PcNo(89) = HPStrToVBStr(sQDBIInt.PcNo_90)
                        RetVal.PcNo(90) = HPStrToVBStr(sQDBIInt.PcNo_91)
                        RetVal.PcNo(91) = HPStrToVBStr(sQDBIInt.PcNo_92)
                        RetVal.PcNo(92) = HPStrToVBStr(sQDBIInt.PcNo_93)
                        RetVal.PcNo(93) = HPStrToVBStr(sQDBIInt.PcNo_94)
                        RetVal.PcNo(94) = HPStrToVBStr(sQDBIInt.PcNo_95)
                        RetVal.PcNo(95) = HPStrToVBStr(sQDBIInt.PcNo_96)
                        RetVal.PcNo(96) = HPStrToVBStr(sQDBIInt.PcNo_97)
                        RetVal.PcNo(97) = HPStrToVBStr(sQDBIInt.PcNo_98)
                        RetVal.PcNo(98) = HPStrToVBStr(sQDBIInt.PcNo_99)
                        ' This is the highest PcNo index written, so PcNo must allow index 99.
                        RetVal.PcNo(99) = HPStrToVBStr(sQDBIInt.PcNo_100)
                        ' Like Yr, each of the ten YrNo entries is decoded by QDBIYearToVBStr with
                        ' "XX". YrNo_1 through YrNo_10 fill YrNo(0) through YrNo(9).
                        RetVal.YrNo(0) = QDBIYearToVBStr(sQDBIInt.YrNo_1, "XX")
                        RetVal.YrNo(1) = QDBIYearToVBStr(sQDBIInt.YrNo_2, "XX")
                        RetVal.YrNo(2) = QDBIYearToVBStr(sQDBIInt.YrNo_3, "XX")
                        RetVal.YrNo(3) = QDBIYearToVBStr(sQDBIInt.YrNo_4, "XX")
                        RetVal.YrNo(4) = QDBIYearToVBStr(sQDBIInt.YrNo_5, "XX")
                        RetVal.YrNo(5) = QDBIYearToVBStr(sQDBIInt.YrNo_6, "XX")
                        RetVal.YrNo(6) = QDBIYearToVBStr(sQDBIInt.YrNo_7, "XX")
                        RetVal.YrNo(7) = QDBIYearToVBStr(sQDBIInt.YrNo_8, "XX")
                        RetVal.YrNo(8) = QDBIYearToVBStr(sQDBIInt.YrNo_9, "XX")
                        RetVal.YrNo(9) = QDBIYearToVBStr(sQDBIInt.YrNo_10, "XX")
                        ' Rfu and AuditId are taken as plain text, the same way as in the other
                        ' branch.
                        RetVal.Rfu = HPStrToVBStr(sQDBIInt.Rfu)
                        RetVal.AuditId = HPStrToVBStr(sQDBIInt.AuditId)
                        ' In this layout the audit date is read as an unsigned number and turned
                        ' into a date by HPUnsignedNumToVBDate. The other branch uses COMPToVBDate
                        ' instead.
                        RetVal.AuditDate = HPUnsignedNumToVBDate(sQDBIInt.AuditDate)
                        ' HPUnsignedNumToVar is called with 0 as its second argument, and CInt
                        ' then narrows the result to Integer. CInt rounds a fractional value to
                        ' the nearest integer, with halves going to the even neighbour, so 2.5
                        ' gives 2 and 3.5 gives 4. A value outside the Integer range, or text that
                        ' is not numeric, throws, and the Catch reports it.
                        RetVal.AuditTime = CInt(HPUnsignedNumToVar(sQDBIInt.AuditTime, 0))
                    ' Every format name except QDBI lands here, including a blank name or a
                    ' misspelling such as "QDB". An unknown name is never rejected; it is simply
                    ' read with this layout.
                    Case Else

                        ' As in the QDBI branch, the parsed record replaces the sHPInt holder and
                        ' stays there after the call.
                        sHPInt = sHPInt.FromString(str)
                        RetVal.SeqNo = HPStrToVBStr(sHPInt.SeqNo)
                        ' In this layout the year is copied as plain text, with no year
                        ' conversion.
                        RetVal.Yr = HPStrToVBStr(sHPInt.Yr)
                        RetVal.Paynam = HPStrToVBStr(sHPInt.Paynam)
                        ' Same shift as before: Ps_1 through Ps_10 fill Ps(0) through Ps(9).
                        RetVal.Ps(0) = HPStrToVBStr(sHPInt.Ps_1)
                        RetVal.Ps(1) = HPStrToVBStr(sHPInt.Ps_2)
                        RetVal.Ps(2) = HPStrToVBStr(sHPInt.Ps_3)
                        RetVal.Ps(3) = HPStrToVBStr(sHPInt.Ps_4)
                        RetVal.Ps(4) = HPStrToVBStr(sHPInt.Ps_5)
                        RetVal.Ps(5) = HPStrToVBStr(sHPInt.Ps_6)
                        RetVal.Ps(6) = HPStrToVBStr(sHPInt.Ps_7)
                        RetVal.Ps(7) = HPStrToVBStr(sHPInt.Ps_8)
                        RetVal.Ps(8) = HPStrToVBStr(sHPInt.Ps_9)
                        RetVal.Ps(9) = HPStrToVBStr(sHPInt.Ps_10)
                        ' The 100 PcNo fields again fill PcNo(0) through PcNo(99). For example,
                        ' PcNo_50 lands in PcNo(49).
                        RetVal.PcNo(0) = HPStrToVBStr(sHPInt.PcNo_1)
                        RetVal.PcNo(1) = HPStrToVBStr(sHPInt.PcNo_2)
                        RetVal.PcNo(2) = HPStrToVBStr(sHPInt.PcNo_3)
                        RetVal.PcNo(3) = HPStrToVBStr(sHPInt.PcNo_4)
                        RetVal.PcNo(4) = HPStrToVBStr(sHPInt.PcNo_5)
                        RetVal.PcNo(5) = HPStrToVBStr(sHPInt.PcNo_6)
                        RetVal.PcNo(6) = HPStrToVBStr(sHPInt.PcNo_7)
                        RetVal.PcNo(7) = HPStrToVBStr(sHPInt.PcNo_8)
                        RetVal.PcNo(8) = HPStrToVBStr(sHPInt.PcNo_9)
                        RetVal.PcNo(9) = HPStrToVBStr(sHPInt.PcNo_10)
                        RetVal.PcNo(10) = HPStrToVBStr(sHPInt.PcNo_11)
                        RetVal.PcNo(11) = HPStrToVBStr(sHPInt.PcNo_12)
                        RetVal.PcNo(12) = HPStrToVBStr(sHPInt.PcNo_13)
                        RetVal.PcNo(13) = HPStrToVBStr(sHPInt.PcNo_14)
                        RetVal.PcNo(14) = HPStrToVBStr(sHPInt.PcNo_15)
                        RetVal.PcNo(15) = HPStrToVBStr(sHPInt.PcNo_16)
                        RetVal.PcNo(16) = HPStrToVBStr(sHPInt.PcNo_17)
                        RetVal.PcNo(17) = HPStrToVBStr(sHPInt.PcNo_18)
                        RetVal.PcNo(18) = HPStrToVBStr(sHPInt.PcNo_19)
                        RetVal.PcNo(19) = HPStrToVBStr(sHPInt.PcNo_20)
                        RetVal.PcNo(20) = HPStrToVBStr(sHPInt.PcNo_21)
                        RetVal.PcNo(21) = HPStrToVBStr(sHPInt.PcNo_22)
                        RetVal.PcNo(22) = HPStrToVBStr(sHPInt.PcNo_23)
                        RetVal.PcNo(23) = HPStrToVBStr(sHPInt.PcNo_24)
                        RetVal.PcNo(24) = HPStrToVBStr(sHPInt.PcNo_25)
                        RetVal.PcNo(25) = HPStrToVBStr(sHPInt.PcNo_26)
                        RetVal.PcNo(26) = HPStrToVBStr(sHPInt.PcNo_27)
                        RetVal.PcNo(27) = HPStrToVBStr(sHPInt.PcNo_28)
                        RetVal.PcNo(28) = HPStrToVBStr(sHPInt.PcNo_29)
                        RetVal.PcNo(29) = HPStrToVBStr(sHPInt.PcNo_30)
                        RetVal.PcNo(30) = HPStrToVBStr(sHPInt.PcNo_31)
                        RetVal.PcNo(31) = HPStrToVBStr(sHPInt.PcNo_32)
                        RetVal.PcNo(32) = HPStrToVBStr(sHPInt.PcNo_33)
                        RetVal.PcNo(33) = HPStrToVBStr(sHPInt.PcNo_34)
                        RetVal.PcNo(34) = HPStrToVBStr(sHPInt.PcNo_35)
                        RetVal.PcNo(35) = HPStrToVBStr(sHPInt.PcNo_36)
                        RetVal.PcNo(36) = HPStrToVBStr(sHPInt.PcNo_37)
                        RetVal.PcNo(37) = HPStrToVBStr(sHPInt.PcNo_38)
                        RetVal.PcNo(38) = HPStrToVBStr(sHPInt.PcNo_39)
                        RetVal.PcNo(39) = HPStrToVBStr(sHPInt.PcNo_40)
                        RetVal.PcNo(40) = HPStrToVBStr(sHPInt.PcNo_41)
                        RetVal.PcNo(41) = HPStrToVBStr(sHPInt.PcNo_42)
                        RetVal.PcNo(42) = HPStrToVBStr(sHPInt.PcNo_43)
                        RetVal.PcNo(43) = HPStrToVBStr(sHPInt.PcNo_44)
                        RetVal.PcNo(44) = HPStrToVBStr(sHPInt.PcNo_45)
                        RetVal.PcNo(45) = HPStrToVBStr(sHPInt.PcNo_46)
                        RetVal.PcNo(46) = HPStrToVBStr(sHPInt.PcNo_47)
                        RetVal.PcNo(47) = HPStrToVBStr(sHPInt.PcNo_48)
                        RetVal.PcNo(48) = HPStrToVBStr(sHPInt.PcNo_49)
                        RetVal.PcNo(49) = HPStrToVBStr(sHPInt.PcNo_50)
                        RetVal.PcNo(50) = HPStrToVBStr(sHPInt.PcNo_51)
                        RetVal.PcNo(51) = HPStrToVBStr(sHPInt.PcNo_52)
                        RetVal.PcNo(52) = HPStrToVBStr(sHPInt.PcNo_53)
                        RetVal.PcNo(53) = HPStrToVBStr(sHPInt.PcNo_54)
                        RetVal.PcNo(54) = HPStrToVBStr(sHPInt.PcNo_55)
                        RetVal.PcNo(55) = HPStrToVBStr(sHPInt.PcNo_56)
                        RetVal.PcNo(56) = HPStrToVBStr(sHPInt.PcNo_57)
                        RetVal.PcNo(57) = HPStrToVBStr(sHPInt.PcNo_58)
                        RetVal.PcNo(58) = HPStrToVBStr(sHPInt.PcNo_59)
                        RetVal.PcNo(59) = HPStrToVBStr(sHPInt.PcNo_60)
                        RetVal.PcNo(60) = HPStrToVBStr(sHPInt.PcNo_61)
                        RetVal.PcNo(61) = HPStrToVBStr(sHPInt.PcNo_62)
                        RetVal.PcNo(62) = HPStrToVBStr(sHPInt.PcNo_63)
                        RetVal.PcNo(63) = HPStrToVBStr(sHPInt.PcNo_64)
                        RetVal.PcNo(64) = HPStrToVBStr(sHPInt.PcNo_65)
                        RetVal.PcNo(65) = HPStrToVBStr(sHPInt.PcNo_66)
                        RetVal.PcNo(66) = HPStrToVBStr(sHPInt.PcNo_67)
                        RetVal.PcNo(67) = HPStrToVBStr(sHPInt.PcNo_68)
                        RetVal.PcNo(68) = HPStrToVBStr(sHPInt.PcNo_69)
                        RetVal.PcNo(69) = HPStrToVBStr(sHPInt.PcNo_70)
                        RetVal.PcNo(70) = HPStrToVBStr(sHPInt.PcNo_71)
                        RetVal.PcNo(71) = HPStrToVBStr(sHPInt.PcNo_72)
                        RetVal.PcNo(72) = HPStrToVBStr(sHPInt.PcNo_73)
                        RetVal.PcNo(73) = HPStrToVBStr(sHPInt.PcNo_74)
                        RetVal.PcNo(74) = HPStrToVBStr(sHPInt.PcNo_75)
                        RetVal.PcNo(75) = HPStrToVBStr(sHPInt.PcNo_76)
                        RetVal.PcNo(76) = HPStrToVBStr(sHPInt.PcNo_77)
                        RetVal.PcNo(77) = HPStrToVBStr(sHPInt.PcNo_78)
                        RetVal.PcNo(78) = HPStrToVBStr(sHPInt.PcNo_79)
                        RetVal.PcNo(79) = HPStrToVBStr(sHPInt.PcNo_80)
                        RetVal.PcNo(80) = HPStrToVBStr(sHPInt.PcNo_81)
                        RetVal.PcNo(81) = HPStrToVBStr(sHPInt.PcNo_82)
                        RetVal.PcNo(82) = HPStrToVBStr(sHPInt.PcNo_83)
                        RetVal.PcNo(83) = HPStrToVBStr(sHPInt.PcNo_84)
                        RetVal.PcNo(84) = HPStrToVBStr(sHPInt.PcNo_85)
                        RetVal.PcNo(85) = HPStrToVBStr(sHPInt.PcNo_86)
                        RetVal.PcNo(86) = HPStrToVBStr(sHPInt.PcNo_87)
                        RetVal.PcNo(87) = HPStrToVBStr(sHPInt.PcNo_88)
                        RetVal.PcNo(88) = HPStrToVBStr(sHPInt.PcNo_89)
                        RetVal.PcNo(89) = HPStrToVBStr(sHPInt.PcNo_90)
                        RetVal.PcNo(90) = HPStrToVBStr(sHPInt.PcNo_91)
                        RetVal.PcNo(91) = HPStrToVBStr(sHPInt.PcNo_92)
                        RetVal.PcNo(92) = HPStrToVBStr(sHPInt.PcNo_93)
                        RetVal.PcNo(93) = HPStrToVBStr(sHPInt.PcNo_94)
                        RetVal.PcNo(94) = HPStrToVBStr(sHPInt.PcNo_95)
                        RetVal.PcNo(95) = HPStrToVBStr(sHPInt.PcNo_96)
                        RetVal.PcNo(96) = HPStrToVBStr(sHPInt.PcNo_97)
                        RetVal.PcNo(97) = HPStrToVBStr(sHPInt.PcNo_98)
                        RetVal.PcNo(98) = HPStrToVBStr(sHPInt.PcNo_99)
                        ' This last write needs PcNo to allow index 99, as in the QDBI branch.
                        RetVal.PcNo(99) = HPStrToVBStr(sHPInt.PcNo_100)
                        ' The ten YrNo values are also plain text here, so they may be shaped
                        ' differently from the QDBI results for the same years.
                        RetVal.YrNo(0) = HPStrToVBStr(sHPInt.YrNo_1)
                        RetVal.YrNo(1) = HPStrToVBStr(sHPInt.YrNo_2)
                        RetVal.YrNo(2) = HPStrToVBStr(sHPInt.YrNo_3)
                        RetVal.YrNo(3) = HPStrToVBStr(sHPInt.YrNo_4)
                        RetVal.YrNo(4) = HPStrToVBStr(sHPInt.YrNo_5)
                        RetVal.YrNo(5) = HPStrToVBStr(sHPInt.YrNo_6)
                        RetVal.YrNo(6) = HPStrToVBStr(sHPInt.YrNo_7)
                        RetVal.YrNo(7) = HPStrToVBStr(sHPInt.YrNo_8)
                        RetVal.YrNo(8) = HPStrToVBStr(sHPInt.YrNo_9)
                        RetVal.YrNo(9) = HPStrToVBStr(sHPInt.YrNo_10)
                        ' Rfu and AuditId are handled the same way as in the QDBI branch.
                        RetVal.Rfu = HPStrToVBStr(sHPInt.Rfu)
                        RetVal.AuditId = HPStrToVBStr(sHPInt.AuditId)
                        ' This layout stores the audit date in a form decoded by COMPToVBDate
                        ' rather than the unsigned-number decoder used for QDBI.
                        RetVal.AuditDate = COMPToVBDate(sHPInt.AuditDate)
                        ' COMPToVar is called with 0 as its second argument, and CInt applies the
                        ' same rounding and Integer range limit described for the QDBI audit time.
                        RetVal.AuditTime = CInt(COMPToVar(sHPInt.AuditTime, 0))
                End Select
                ' The return happens only when every conversion in the chosen branch succeeded. A
                ' partly filled value is never returned, because any failure jumps to the Catch
                ' first.
                Return RetVal
            Catch e As Exception
                ' MsgBox opens a modal box, so the call does not continue until someone dismisses
                ' it. The text carries the failing exception's message and stack trace.
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>M_PN_DEF_PAY.  message>" + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
                ' Only the message and stack trace text of the original exception go into the new
                ' ApplicationException; the original is not attached as its inner exception.
                ' Callers therefore see ApplicationException for every failure here and cannot
                ' catch a specific type such as OverflowException.
                Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>M_PN_DEF_PAY.  message>" + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
            End Try
        End Function

    End Structure
End Class
