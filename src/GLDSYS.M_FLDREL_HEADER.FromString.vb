' Turns one fixed-width record string into a filled M_FLDREL_HEADER value, picking the record
' layout from a format name. The string is first parsed into a layout value: sQDBIInt when the
' name is QDBI, and sHPInt for every other name. Each field of that layout is then made into a
' String, passed through a QSSHPNET converter and copied into a new header: five single-valued
' items, six field ids, one hundred distribution entries, and an audit date, id and time. Both
' branches copy the same fields in the same order. They differ only in the converters used for the
' audit date and the audit time. Any failure is shown in a message box and then raised to the
' caller as an ApplicationException.
Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase

Partial Public Class GLDSYS

    Partial Public Structure M_FLDREL_HEADER
        Implements TELTANORNetBase.IMasterfileRetriever

#Region "Public Methods"

        ''' <summary>
        ''' The result is a new value built inside the method, so the caller must use the return
        ''' value. The header fields of the instance this is called on are not assigned here. The
        ''' str argument must hold a record in the layout that DataFormatString names, because each
        ''' branch hands it straight to that layout's own FromString without checking it first.
        ''' </summary>
        Public Function FromString(ByVal str As String,
                                ByVal DataFormatString As String) As M_FLDREL_HEADER
            ' The layout parse and every field conversion sit inside one Try. If any single field
            ' fails, the whole record is abandoned and no partly filled header is returned.
            Try
                ' The header is built with the parameterised constructor, passing Nothing, rather
                ' than as a default structure value. The code below writes FldrelHFieldId up to
                ' index 5 and FldrelHDist up to index 99. Those arrays must therefore exist with
                ' at least 6 and 100 slots once construction is done; otherwise the first indexed
                ' write throws and ends up in the Catch.
                Dim ToReturn As New M_FLDREL_HEADER(Nothing)

                ' The format name is upper-cased and trimmed before matching, so " qdbi" and "Qdbi
                ' " both select the QDBI layout. Any other text, including an empty string, falls
                ' through to Case Else.
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        ' The parsed layout is stored into sQDBIInt, which is not a local of this
                        ' method, so it still holds the last QDBI record parsed after the call
                        ' returns. This parse must run before the field reads that follow, because
                        ' every one of them reads from sQDBIInt.
                        sQDBIInt = sQDBIInt.FromString(str)
                        ' Each layout field is wrapped in New String so that the converter
                        ' receives a String. The first five assignments copy single-valued header
                        ' items, each mapped to the header member of the same name.
                        ToReturn.FldrelHId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FldrelHId))
                        ToReturn.FldrelHName = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FldrelHName))
                        ToReturn.FldrelHFy = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FldrelHFy))
                        ToReturn.FldrelHRuleType = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FldrelHRuleType))
                        ' The enabled flag is copied as text by the same string converter. Its
                        ' content is not checked here, so whatever the record holds is passed on
                        ' to the header.
                        ToReturn.FldrelHEnabledFlag = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FldrelHEnabledFlag))
                        ' Layout field ids are numbered from 1, while the header array is
                        ' zero-based. So FldrelHFieldId_n lands in FldrelHFieldId(n - 1); for
                        ' example, FldrelHFieldId_4 goes to index 3.
                        ToReturn.FldrelHFieldId(0) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FldrelHFieldId_1))
                        ToReturn.FldrelHFieldId(1) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FldrelHFieldId_2))
                        ToReturn.FldrelHFieldId(2) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FldrelHFieldId_3))
                        ToReturn.FldrelHFieldId(3) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FldrelHFieldId_4))
                        ToReturn.FldrelHFieldId(4) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FldrelHFieldId_5))
                        ' The sixth and last field id fills index 5. If the header array had more
                        ' than six slots, any index beyond 5 would keep whatever the constructor
                        ' put there.
                        ToReturn.FldrelHFieldId(5) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FldrelHFieldId_6))
                        ' Distribution entries use the same one-to-zero shift over one hundred
                        ' slots. FldrelHDist_1 goes to index 0, and so on up to FldrelHDist_100 at
                        ' index 99.
                        ToReturn.FldrelHDist(0) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FldrelHDist_1))
                        ToReturn.FldrelHDist(1) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FldrelHDist_2))
                        ToReturn.FldrelHDist(2) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FldrelHDist_3))
                        ToReturn.FldrelHDist(3) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FldrelHDist_4))
                        ToReturn.FldrelHDist(4) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FldrelHDist_5))
                        ToReturn.FldrelHDist(5) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FldrelHDist_6))
                        ToReturn.FldrelHDist(6) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FldrelHDist_7))
                        ToReturn.FldrelHDist(7) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FldrelHDist_8))
                        ToReturn.FldrelHDist(8) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FldrelHDist_9))
                        ToReturn.FldrelHDist(9) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FldrelHDist_10))
                        ToReturn.FldrelHDist(10) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FldrelHDist_11))
                        ToReturn.FldrelHDist(11) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FldrelHDist_12))
                        ToReturn.FldrelHDist(12) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FldrelHDist_13))
                        ToReturn.FldrelHDist(13) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FldrelHDist_14))
                        ToReturn.FldrelHDist(14) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FldrelHDist_15))
                        ToReturn.FldrelHDist(15) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FldrelHDist_16))
                        ToReturn.FldrelHDist(16) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FldrelHDist_17))
                        ToReturn.FldrelHDist(17) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FldrelHDist_18))
                        ToReturn.FldrelHDist(18) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FldrelHDist_19))
                        ToReturn.FldrelHDist(19) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FldrelHDist_20))
                        ToReturn.FldrelHDist(20) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FldrelHDist_21))
                        ToReturn.FldrelHDist(21) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FldrelHDist_22))
                        ToReturn.FldrelHDist(22) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FldrelHDist_23))
                        ToReturn.FldrelHDist(23) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FldrelHDist_24))
                        ToReturn.FldrelHDist(24) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FldrelHDist_25))
                        ToReturn.FldrelHDist(25) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FldrelHDist_26))
                        ToReturn.FldrelHDist(26) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FldrelHDist_27))
                        ToReturn.FldrelHDist(27) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FldrelHDist_28))
                        ToReturn.FldrelHDist(28) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FldrelHDist_29))
                        ToReturn.FldrelHDist(29) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FldrelHDist_30))
                        ToReturn.FldrelHDist(30) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FldrelHDist_31))
                        ToReturn.FldrelHDist(31) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FldrelHDist_32))
                        ToReturn.FldrelHDist(32) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FldrelHDist_33))
                        ToReturn.FldrelHDist(33) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FldrelHDist_34))
                        ' Worked example of the shift: layout entry FldrelHDist_35 is written to
                        ' FldrelHDist(34). An off-by-one slip in any line of this run would
                        ' silently move one entry into its neighbour's slot.
                        ToReturn.FldrelHDist(34) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FldrelHDist_35))
                        ToReturn.FldrelHDist(35) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FldrelHDist_36))
                        ToReturn.FldrelHDist(36) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FldrelHDist_37))
                        ToReturn.FldrelHDist(37) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FldrelHDist_38))
                        ToReturn.FldrelHDist(38) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FldrelHDist_39))
                        ToReturn.FldrelHDist(39) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FldrelHDist_40))
                        ToReturn.FldrelHDist(40) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FldrelHDist_41))
                        ToReturn.FldrelHDist(41) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FldrelHDist_42))
                        ToReturn.FldrelHDist(42) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FldrelHDist_43))
                        ToReturn.FldrelHDist(43) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FldrelHDist_44))
                        ToReturn.FldrelHDist(44) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FldrelHDist_45))
                        ToReturn.FldrelHDist(45) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FldrelHDist_46))
                        ToReturn.FldrelHDist(46) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FldrelHDist_47))
                        ToReturn.FldrelHDist(47) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FldrelHDist_48))
                        ToReturn.FldrelHDist(48) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FldrelHDist_49))
                        ' At the halfway point, entry 50 fills index 49. The run has no gaps or
                        ' repeats, so every index from 0 to 99 is written exactly once.
                        ToReturn.FldrelHDist(49) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FldrelHDist_50))
                        ToReturn.FldrelHDist(50) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FldrelHDist_51))
                        ToReturn.FldrelHDist(51) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FldrelHDist_52))
                        ToReturn.FldrelHDist(52) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FldrelHDist_53))
                        ToReturn.FldrelHDist(53) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FldrelHDist_54))
                        ToReturn.FldrelHDist(54) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FldrelHDist_55))
                        ToReturn.FldrelHDist(55) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FldrelHDist_56))
                        ToReturn.FldrelHDist(56) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FldrelHDist_57))
                        ToReturn.FldrelHDist(57) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FldrelHDist_58))
                        ToReturn.FldrelHDist(58) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FldrelHDist_59))
                        ToReturn.FldrelHDist(59) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FldrelHDist_60))
                        ToReturn.FldrelHDist(60) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FldrelHDist_61))
                        ToReturn.FldrelHDist(61) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FldrelHDist_62))
                        ToReturn.FldrelHDist(62) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FldrelHDist_63))
                        ToReturn.FldrelHDist(63) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FldrelHDist_64))
                        ToReturn.FldrelHDist(64) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FldrelHDist_65))
                        ToReturn.FldrelHDist(65) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FldrelHDist_66))
                        ToReturn.FldrelHDist(66) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FldrelHDist_67))
                        ToReturn.FldrelHDist(67) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FldrelHDist_68))
                        ToReturn.FldrelHDist(68) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FldrelHDist_69))
                        ToReturn.FldrelHDist(69) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FldrelHDist_70))
                        ToReturn.FldrelHDist(70) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FldrelHDist_71))
                        ToReturn.FldrelHDist(71) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FldrelHDist_72))
                        ToReturn.FldrelHDist(72) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FldrelHDist_73))
                        ToReturn.FldrelHDist(73) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FldrelHDist_74))
                        ToReturn.FldrelHDist(74) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FldrelHDist_75))
                        ToReturn.FldrelHDist(75) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FldrelHDist_76))
                        ToReturn.FldrelHDist(76) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FldrelHDist_77))
                        ToReturn.FldrelHDist(77) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FldrelHDist_78))
                        ToReturn.FldrelHDist(78) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FldrelHDist_79))
                        ToReturn.FldrelHDist(79) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FldrelHDist_80))
                        ToReturn.FldrelHDist(80) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FldrelHDist_81))
                        ToReturn.FldrelHDist(81) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FldrelHDist_82))
                        ToReturn.FldrelHDist(82) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FldrelHDist_83))
                        ToReturn.FldrelHDist(83) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FldrelHDist_84))
                        ToReturn.FldrelHDist(84) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FldrelHDist_85))
                        ToReturn.FldrelHDist(85) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FldrelHDist_86))
                        ToReturn.FldrelHDist(86) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FldrelHDist_87))
                        ToReturn.FldrelHDist(87) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FldrelHDist_88))
                        ToReturn.FldrelHDist(88) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FldrelHDist_89))
                        ToReturn.FldrelHDist(89) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FldrelHDist_90))
                        ToReturn.FldrelHDist(90) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FldrelHDist_91))
                        ToReturn.FldrelHDist(91) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FldrelHDist_92))
                        ToReturn.FldrelHDist(92) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FldrelHDist_93))
                        ToReturn.FldrelHDist(93) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FldrelHDist_94))
                        ToReturn.FldrelHDist(94) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FldrelHDist_95))
                        ToReturn.FldrelHDist(95) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FldrelHDist_96))
                        ToReturn.FldrelHDist(96) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FldrelHDist_97))
                        ToReturn.FldrelHDist(97) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FldrelHDist_98))
                        ToReturn.FldrelHDist(98) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FldrelHDist_99))
                        ' The last distribution entry, number 100, fills index 99. If the header
                        ' array had fewer than 100 slots, this write would throw and the whole
                        ' parse would fail through the Catch.
                        ToReturn.FldrelHDist(99) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FldrelHDist_100))
                        ' In this branch the audit date goes through HPUnsignedNumToVBDate, while
                        ' the HP branch uses COMPToVBDate for the same field. The converter
                        ' belongs to the chosen layout, so using the other branch's routine here
                        ' would decode the field with the wrong method.
                        ToReturn.FldrelHAuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.FldrelHAuditDate))
                        ' The audit id is a text field and uses the same string converter in both
                        ' branches.
                        ToReturn.FldrelHAuditId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FldrelHAuditId))
                        ' The audit time goes through HPUnsignedNumToVar with a second argument of
                        ' 0, the same argument the HP branch passes to COMPToVar.
                        ToReturn.FldrelHAuditTime = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.FldrelHAuditTime), 0)

                    ' Every format name other than QDBI reaches this branch. A misspelled or
                    ' unknown name is therefore parsed with the HP layout instead of raising an
                    ' error, and a wrong layout only shows up as wrong field values or as a
                    ' failure inside the parse.
                    Case Else
                        'Default to historically supported HP format
                        sHPInt = sHPInt.FromString(str)
                        ' This is the same scalar mapping as the QDBI branch, read from sHPInt
                        ' instead. A field added to one branch must also be added to the other, or
                        ' records in that format will keep the field's constructed value.
                        ToReturn.FldrelHId = QSSHPNET.HPStrToVBStr(New String(sHPInt.FldrelHId))
                        ToReturn.FldrelHName = QSSHPNET.HPStrToVBStr(New String(sHPInt.FldrelHName))
                        ToReturn.FldrelHFy = QSSHPNET.HPStrToVBStr(New String(sHPInt.FldrelHFy))
                        ToReturn.FldrelHRuleType = QSSHPNET.HPStrToVBStr(New String(sHPInt.FldrelHRuleType))
                        ToReturn.FldrelHEnabledFlag = QSSHPNET.HPStrToVBStr(New String(sHPInt.FldrelHEnabledFlag))
                        ' Field ids again shift from one-based layout names to zero-based indices,
                        ' from FldrelHFieldId_1 at index 0 up to FldrelHFieldId_6 at index 5.
                        ToReturn.FldrelHFieldId(0) = QSSHPNET.HPStrToVBStr(New String(sHPInt.FldrelHFieldId_1))
                        ToReturn.FldrelHFieldId(1) = QSSHPNET.HPStrToVBStr(New String(sHPInt.FldrelHFieldId_2))
                        ToReturn.FldrelHFieldId(2) = QSSHPNET.HPStrToVBStr(New String(sHPInt.FldrelHFieldId_3))
                        ToReturn.FldrelHFieldId(3) = QSSHPNET.HPStrToVBStr(New String(sHPInt.FldrelHFieldId_4))
                        ToReturn.FldrelHFieldId(4) = QSSHPNET.HPStrToVBStr(New String(sHPInt.FldrelHFieldId_5))
                        ToReturn.FldrelHFieldId(5) = QSSHPNET.HPStrToVBStr(New String(sHPInt.FldrelHFieldId_6))
                        ' The hundred distribution entries are copied in the same order and with
                        ' the same index shift as in the QDBI branch; for example, FldrelHDist_10
                        ' goes to index 9.
                        ToReturn.FldrelHDist(0) = QSSHPNET.HPStrToVBStr(New String(sHPInt.FldrelHDist_1))
                        ToReturn.FldrelHDist(1) = QSSHPNET.HPStrToVBStr(New String(sHPInt.FldrelHDist_2))
                        ToReturn.FldrelHDist(2) = QSSHPNET.HPStrToVBStr(New String(sHPInt.FldrelHDist_3))
                        ToReturn.FldrelHDist(3) = QSSHPNET.HPStrToVBStr(New String(sHPInt.FldrelHDist_4))
                        ToReturn.FldrelHDist(4) = QSSHPNET.HPStrToVBStr(New String(sHPInt.FldrelHDist_5))
                        ToReturn.FldrelHDist(5) = QSSHPNET.HPStrToVBStr(New String(sHPInt.FldrelHDist_6))
                        ToReturn.FldrelHDist(6) = QSSHPNET.HPStrToVBStr(New String(sHPInt.FldrelHDist_7))
                        ToReturn.FldrelHDist(7) = QSSHPNET.HPStrToVBStr(New String(sHPInt.FldrelHDist_8))
                        ToReturn.FldrelHDist(8) = QSSHPNET.HPStrToVBStr(New String(sHPInt.FldrelHDist_9))
                        ToReturn.FldrelHDist(9) = QSSHPNET.HPStrToVBStr(New String(sHPInt.FldrelHDist_10))
                        ToReturn.FldrelHDist(10) = QSSHPNET.HPStrToVBStr(New String(sHPInt.FldrelHDist_11))
                        ToReturn.FldrelHDist(11) = QSSHPNET.HPStrToVBStr(New String(sHPInt.FldrelHDist_12))
                        ToReturn.FldrelHDist(12) = QSSHPNET.HPStrToVBStr(New String(sHPInt.FldrelHDist_13))
                        ToReturn.FldrelHDist(13) = QSSHPNET.HPStrToVBStr(New String(sHPInt.FldrelHDist_14))
                        ToReturn.FldrelHDist(14) = QSSHPNET.HPStrToVBStr(New String(sHPInt.FldrelHDist_15))
                        ToReturn.FldrelHDist(15) = QSSHPNET.HPStrToVBStr(New String(sHPInt.FldrelHDist_16))
                        ToReturn.FldrelHDist(16) = QSSHPNET.HPStrToVBStr(New String(sHPInt.FldrelHDist_17))
                        ToReturn.FldrelHDist(17) = QSSHPNET.HPStrToVBStr(New String(sHPInt.FldrelHDist_18))
                        ToReturn.FldrelHDist(18) = QSSHPNET.HPStrToVBStr(New String(sHPInt.FldrelHDist_19))
                        ToReturn.FldrelHDist(19) = QSSHPNET.HPStrToVBStr(New String(sHPInt.FldrelHDist_20))
                        ToReturn.FldrelHDist(20) = QSSHPNET.HPStrToVBStr(New String(sHPInt.FldrelHDist_21))
                        ToReturn.FldrelHDist(21) = QSSHPNET.HPStrToVBStr(New String(sHPInt.FldrelHDist_22))
                        ToReturn.FldrelHDist(22) = QSSHPNET.HPStrToVBStr(New String(sHPInt.FldrelHDist_23))
                        ToReturn.FldrelHDist(23) = QSSHPNET.HPStrToVBStr(New String(sHPInt.FldrelHDist_24))
                        ToReturn.FldrelHDist(24) = QSSHPNET.HPStrToVBStr(New String(sHPInt.FldrelHDist_25))
                        ToReturn.FldrelHDist(25) = QSSHPNET.HPStrToVBStr(New String(sHPInt.FldrelHDist_26))
                        ToReturn.FldrelHDist(26) = QSSHPNET.HPStrToVBStr(New String(sHPInt.FldrelHDist_27))
                        ToReturn.FldrelHDist(27) = QSSHPNET.HPStrToVBStr(New String(sHPInt.FldrelHDist_28))
                        ToReturn.FldrelHDist(28) = QSSHPNET.HPStrToVBStr(New String(sHPInt.FldrelHDist_29))
                        ToReturn.FldrelHDist(29) = QSSHPNET.HPStrToVBStr(New String(sHPInt.FldrelHDist_30))
                        ToReturn.FldrelHDist(30) = QSSHPNET.HPStrToVBStr(New String(sHPInt.FldrelHDist_31))
                        ToReturn.FldrelHDist(31) = QSSHPNET.HPStrToVBStr(New String(sHPInt.FldrelHDist_32))
                        ToReturn.FldrelHDist(32) = QSSHPNET.HPStrToVBStr(New String(sHPInt.FldrelHDist_33))
                        ToReturn.FldrelHDist(33) = QSSHPNET.HPStrToVBStr(New String(sHPInt.FldrelHDist_34))
                        ToReturn.FldrelHDist(34) = QSSHPNET.HPStrToVBStr(New String(sHPInt.FldrelHDist_35))
                        ToReturn.FldrelHDist(35) = QSSHPNET.HPStrToVBStr(New String(sHPInt.FldrelHDist_36))
                        ToReturn.FldrelHDist(36) = QSSHPNET.HPStrToVBStr(New String(sHPInt.FldrelHDist_37))
                        ToReturn.FldrelHDist(37) = QSSHPNET.HPStrToVBStr(New String(sHPInt.FldrelHDist_38))
                        ToReturn.FldrelHDist(38) = QSSHPNET.HPStrToVBStr(New String(sHPInt.FldrelHDist_39))
                        ToReturn.FldrelHDist(39) = QSSHPNET.HPStrToVBStr(New String(sHPInt.FldrelHDist_40))
                        ToReturn.FldrelHDist(40) = QSSHPNET.HPStrToVBStr(New String(sHPInt.FldrelHDist_41))
                        ToReturn.FldrelHDist(41) = QSSHPNET.HPStrToVBStr(New String(sHPInt.FldrelHDist_42))
                        ToReturn.FldrelHDist(42) = QSSHPNET.HPStrToVBStr(New String(sHPInt.FldrelHDist_43))
                        ToReturn.FldrelHDist(43) = QSSHPNET.HPStrToVBStr(New String(sHPInt.FldrelHDist_44))
                        ToReturn.FldrelHDist(44) = QSSHPNET.HPStrToVBStr(New String(sHPInt.FldrelHDist_45))
                        ToReturn.FldrelHDist(45) = QSSHPNET.HPStrToVBStr(New String(sHPInt.FldrelHDist_46))
                        ToReturn.FldrelHDist(46) = QSSHPNET.HPStrToVBStr(New String(sHPInt.FldrelHDist_47))
                        ToReturn.FldrelHDist(47) = QSSHPNET.HPStrToVBStr(New String(sHPInt.FldrelHDist_48))
                        ToReturn.FldrelHDist(48) = QSSHPNET.HPStrToVBStr(New String(sHPInt.FldrelHDist_49))
                        ' Entry 50 fills index 49. As in the other branch, each of the indices 0
                        ' to 99 is written once.
                        ToReturn.FldrelHDist(49) = QSSHPNET.HPStrToVBStr(New String(sHPInt.FldrelHDist_50))
                        ToReturn.FldrelHDist(50) = QSSHPNET.HPStrToVBStr(New String(sHPInt.FldrelHDist_51))
                        ToReturn.FldrelHDist(51) = QSSHPNET.HPStrToVBStr(New String(sHPInt.FldrelHDist_52))
                        ToReturn.FldrelHDist(52) = QSSHPNET.HPStrToVBStr(New String(sHPInt.FldrelHDist_53))
                        ToReturn.FldrelHDist(53) = QSSHPNET.HPStrToVBStr(New String(sHPInt.FldrelHDist_54))
                        ToReturn.FldrelHDist(54) = QSSHPNET.HPStrToVBStr(New String(sHPInt.FldrelHDist_55))
                        ToReturn.FldrelHDist(55) = QSSHPNET.HPStrToVBStr(New String(sHPInt.FldrelHDist_56))
                        ToReturn.FldrelHDist(56) = QSSHPNET.HPStrToVBStr(New String(sHPInt.FldrelHDist_57))
                        ToReturn.FldrelHDist(57) = QSSHPNET.HPStrToVBStr(New String(sHPInt.FldrelHDist_58))
                        ToReturn.FldrelHDist(58) = QSSHPNET.HPStrToVBStr(New String(sHPInt.FldrelHDist_59))
                        ToReturn.FldrelHDist(59) = QSSHPNET.HPStrToVBStr(New String(sHPInt.FldrelHDist_60))
                        ToReturn.FldrelHDist(60) = QSSHPNET.HPStrToVBStr(New String(sHPInt.FldrelHDist_61))
                        ToReturn.FldrelHDist(61) = QSSHPNET.HPStrToVBStr(New String(sHPInt.FldrelHDist_62))
                        ToReturn.FldrelHDist(62) = QSSHPNET.HPStrToVBStr(New String(sHPInt.FldrelHDist_63))
                        ToReturn.FldrelHDist(63) = QSSHPNET.HPStrToVBStr(New String(sHPInt.FldrelHDist_64))
                        ToReturn.FldrelHDist(64) = QSSHPNET.HPStrToVBStr(New String(sHPInt.FldrelHDist_65))
                        ToReturn.FldrelHDist(65) = QSSHPNET.HPStrToVBStr(New String(sHPInt.FldrelHDist_66))
                        ToReturn.FldrelHDist(66) = QSSHPNET.HPStrToVBStr(New String(sHPInt.FldrelHDist_67))
                        ToReturn.FldrelHDist(67) = QSSHPNET.HPStrToVBStr(New String(sHPInt.FldrelHDist_68))
                        ToReturn.FldrelHDist(68) = QSSHPNET.HPStrToVBStr(New String(sHPInt.FldrelHDist_69))
                        ToReturn.FldrelHDist(69) = QSSHPNET.HPStrToVBStr(New String(sHPInt.FldrelHDist_70))
                        ToReturn.FldrelHDist(70) = QSSHPNET.HPStrToVBStr(New String(sHPInt.FldrelHDist_71))
                        ToReturn.FldrelHDist(71) = QSSHPNET.HPStrToVBStr(New String(sHPInt.FldrelHDist_72))
                        ToReturn.FldrelHDist(72) = QSSHPNET.HPStrToVBStr(New String(sHPInt.FldrelHDist_73))
                        ToReturn.FldrelHDist(73) = QSSHPNET.HPStrToVBStr(New String(sHPInt.FldrelHDist_74))
                        ToReturn.FldrelHDist(74) = QSSHPNET.HPStrToVBStr(New String(sHPInt.FldrelHDist_75))
                        ToReturn.FldrelHDist(75) = QSSHPNET.HPStrToVBStr(New String(sHPInt.FldrelHDist_76))
                        ToReturn.FldrelHDist(76) = QSSHPNET.HPStrToVBStr(New String(sHPInt.FldrelHDist_77))
                        ToReturn.FldrelHDist(77) = QSSHPNET.HPStrToVBStr(New String(sHPInt.FldrelHDist_78))
                        ToReturn.FldrelHDist(78) = QSSHPNET.HPStrToVBStr(New String(sHPInt.FldrelHDist_79))
                        ToReturn.FldrelHDist(79) = QSSHPNET.HPStrToVBStr(New String(sHPInt.FldrelHDist_80))
                        ToReturn.FldrelHDist(80) = QSSHPNET.HPStrToVBStr(New String(sHPInt.FldrelHDist_81))
                        ToReturn.FldrelHDist(81) = QSSHPNET.HPStrToVBStr(New String(sHPInt.FldrelHDist_82))
                        ToReturn.FldrelHDist(82) = QSSHPNET.HPStrToVBStr(New String(sHPInt.FldrelHDist_83))
                        ToReturn.FldrelHDist(83) = QSSHPNET.HPStrToVBStr(New String(sHPInt.FldrelHDist_84))
                        ToReturn.FldrelHDist(84) = QSSHPNET.HPStrToVBStr(New String(sHPInt.FldrelHDist_85))
                        ToReturn.FldrelHDist(85) = QSSHPNET.HPStrToVBStr(New String(sHPInt.FldrelHDist_86))
                        ToReturn.FldrelHDist(86) = QSSHPNET.HPStrToVBStr(New String(sHPInt.FldrelHDist_87))
                        ToReturn.FldrelHDist(87) = QSSHPNET.HPStrToVBStr(New String(sHPInt.FldrelHDist_88))
                        ToReturn.FldrelHDist(88) = QSSHPNET.HPStrToVBStr(New String(sHPInt.FldrelHDist_89))
                        ToReturn.FldrelHDist(89) = QSSHPNET.HPStrToVBStr(New String(sHPInt.FldrelHDist_90))
                        ToReturn.FldrelHDist(90) = QSSHPNET.HPStrToVBStr(New String(sHPInt.FldrelHDist_91))
                        ToReturn.FldrelHDist(91) = QSSHPNET.HPStrToVBStr(New String(sHPInt.FldrelHDist_92))
                        ToReturn.FldrelHDist(92) = QSSHPNET.HPStrToVBStr(New String(sHPInt.FldrelHDist_93))
                        ToReturn.FldrelHDist(93) = QSSHPNET.HPStrToVBStr(New String(sHPInt.FldrelHDist_94))
                        ToReturn.FldrelHDist(94) = QSSHPNET.HPStrToVBStr(New String(sHPInt.FldrelHDist_95))
                        ToReturn.FldrelHDist(95) = QSSHPNET.HPStrToVBStr(New String(sHPInt.FldrelHDist_96))
                        ToReturn.FldrelHDist(96) = QSSHPNET.HPStrToVBStr(New String(sHPInt.FldrelHDist_97))
                        ToReturn.FldrelHDist(97) = QSSHPNET.HPStrToVBStr(New String(sHPInt.FldrelHDist_98))
                        ToReturn.FldrelHDist(98) = QSSHPNET.HPStrToVBStr(New String(sHPInt.FldrelHDist_99))
                        ' The final entry, number 100, fills index 99, so this branch has the same
                        ' minimum size rule for the header array as the QDBI branch.
                        ToReturn.FldrelHDist(99) = QSSHPNET.HPStrToVBStr(New String(sHPInt.FldrelHDist_100))
                        ' The HP audit date goes through COMPToVBDate rather than the
                        ' unsigned-number converter used for QDBI. This pairing must stay with
                        ' this branch.
                        ToReturn.FldrelHAuditDate = QSSHPNET.COMPToVBDate(New String(sHPInt.FldrelHAuditDate))
                        ToReturn.FldrelHAuditId = QSSHPNET.HPStrToVBStr(New String(sHPInt.FldrelHAuditId))
                        ' The audit time uses COMPToVar with the same second argument of 0 that
                        ' the QDBI branch passes to its time converter.
                        ToReturn.FldrelHAuditTime = QSSHPNET.COMPToVar(New String(sHPInt.FldrelHAuditTime), 0)

                End Select

                ' Whichever branch ran, the returned header has had every scalar, field-id,
                ' distribution and audit member named above assigned from the parsed layout.
                Return ToReturn

            Catch ex As Exception
                ' The error is first shown in a modal message box. The thread waits there until
                ' the box is dismissed, and only then does the exception below get raised.
                MsgBox("Error in Public FromString.  Class>GLDSYS and structure>M_FLDREL_HEADER.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString())
                ' The caller receives an ApplicationException whatever the underlying error was.
                ' Its text carries the original message and stack trace, so a caller that wants to
                ' react must catch ApplicationException or Exception and read the message.
                Throw New ApplicationException("Error in Public FromString.  Class>GLDSYS and structure>M_FLDREL_HEADER.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString())
            End Try
        End Function
#End Region

    End Structure

End Class
