Imports LorroZo.TELTANORNetBase
Partial Public Class PERPAY

    Partial Public Structure M_ABT_AC_RULES
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Decodes one stored accrual-rules record into a new M_ABT_AC_RULES and returns it.
        ''' DataFormatString chooses the layout: "QDBI", in any letter case and with any surrounding
        ''' spaces, selects the QDBI layout. Every other value, including an empty string, selects
        ''' the HP layout. As a side effect, the raw fields are kept on this instance, while the
        ''' returned record is a separate value.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As M_ABT_AC_RULES
            Try
                ' A fresh record is built on each call, so nothing decoded from an earlier record
                ' carries into this one. Both branches assign the same set of fields. A field
                ' assigned in only one branch would keep whatever the constructor gives it for
                ' records in the other format.
                Dim rec_val As New M_ABT_AC_RULES(Nothing)
                ' Trim and UCase make the match ignore case and outer spaces, so " qdbi " and
                ' "Qdbi" both select the QDBI branch.
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        ' Splits str into the fixed QDBI fields and stores the result back in
                        ' Me.sQDBIInt. This instance therefore keeps the raw fields of the last
                        ' QDBI record read, and Me.sHPInt is left untouched. If this step succeeds
                        ' but a later decode fails, Me.sQDBIInt has still been replaced.
                        Me.sQDBIInt = Me.sQDBIInt.FromString(str)
                        ' This branch decodes the key with DeflateString(…, 2, "0", True), while
                        ' the HP branch uses HPStrToVBStr. Records of both formats end up in the
                        ' same AcrDiNo field. Change either call only with the other in view, or
                        ' the same key can come out as different text depending on its format.
                        rec_val.AcrDiNo = QSSHPNET.DeflateString(New String(Me.sQDBIInt.AcrDiNo), 2, "0", True)
                        rec_val.AcrLvg = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrLvg))
                        rec_val.AcrSy = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrSy))
                        ' Amount groups in the QDBI layout go through QDBISignedNumToVar with a
                        ' last argument of 2. These are AcrRate, AcrCarryover, AcrMax, AcrProbVal
                        ' and AcrResVal. The HP branch reads the same groups with COMP3ToVar and
                        ' the same last argument of 2. Changing that argument in one branch but
                        ' not the other would make one stored rule read differently depending on
                        ' its format. Field suffixes run one above the array index: AcrRate_1 goes
                        ' to AcrRate(0) and AcrRate_10 to AcrRate(9). Each target array therefore
                        ' needs at least 10 slots.
                        rec_val.AcrRate(0) = QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.AcrRate_1), 2)
                        rec_val.AcrRate(1) = QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.AcrRate_2), 2)
                        rec_val.AcrRate(2) = QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.AcrRate_3), 2)
                        rec_val.AcrRate(3) = QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.AcrRate_4), 2)
                        rec_val.AcrRate(4) = QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.AcrRate_5), 2)
                        rec_val.AcrRate(5) = QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.AcrRate_6), 2)
                        rec_val.AcrRate(6) = QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.AcrRate_7), 2)
                        rec_val.AcrRate(7) = QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.AcrRate_8), 2)
                        rec_val.AcrRate(8) = QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.AcrRate_9), 2)
                        rec_val.AcrRate(9) = QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.AcrRate_10), 2)
                        ' The carryover group has ten slots. AcrCarryover_1 to AcrCarryover_10 go
                        ' to indexes 0 to 9, with the same signed decoder and last argument of 2
                        ' as the rates.
                        rec_val.AcrCarryover(0) = QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.AcrCarryover_1), 2)
                        rec_val.AcrCarryover(1) = QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.AcrCarryover_2), 2)
                        rec_val.AcrCarryover(2) = QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.AcrCarryover_3), 2)
                        rec_val.AcrCarryover(3) = QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.AcrCarryover_4), 2)
                        rec_val.AcrCarryover(4) = QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.AcrCarryover_5), 2)
                        rec_val.AcrCarryover(5) = QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.AcrCarryover_6), 2)
                        rec_val.AcrCarryover(6) = QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.AcrCarryover_7), 2)
                        rec_val.AcrCarryover(7) = QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.AcrCarryover_8), 2)
                        rec_val.AcrCarryover(8) = QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.AcrCarryover_9), 2)
                        rec_val.AcrCarryover(9) = QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.AcrCarryover_10), 2)
                        ' The maximum group has ten slots. AcrMax_1 to AcrMax_10 go to indexes 0
                        ' to 9, decoded like the rates.
                        rec_val.AcrMax(0) = QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.AcrMax_1), 2)
                        rec_val.AcrMax(1) = QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.AcrMax_2), 2)
                        rec_val.AcrMax(2) = QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.AcrMax_3), 2)
                        rec_val.AcrMax(3) = QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.AcrMax_4), 2)
                        rec_val.AcrMax(4) = QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.AcrMax_5), 2)
                        rec_val.AcrMax(5) = QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.AcrMax_6), 2)
                        rec_val.AcrMax(6) = QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.AcrMax_7), 2)
                        rec_val.AcrMax(7) = QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.AcrMax_8), 2)
                        rec_val.AcrMax(8) = QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.AcrMax_9), 2)
                        rec_val.AcrMax(9) = QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.AcrMax_10), 2)
                        ' AcrCalcFte is text and goes through HPStrToVBStr in both formats. So do
                        ' AcrFteCode, AcrResRule, AcrRollCode, AcrMoInd, AcrWorkCal, AcrOverflow,
                        ' AcrLvg, AcrSy and AcrAuditId. Only the key, the amounts, and the audit
                        ' date and time are decoded differently between the branches. There are
                        ' ten slots here: AcrCalcFte_1 to AcrCalcFte_10 go to indexes 0 to 9.
                        rec_val.AcrCalcFte(0) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrCalcFte_1))
                        rec_val.AcrCalcFte(1) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrCalcFte_2))
                        rec_val.AcrCalcFte(2) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrCalcFte_3))
                        rec_val.AcrCalcFte(3) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrCalcFte_4))
                        rec_val.AcrCalcFte(4) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrCalcFte_5))
                        rec_val.AcrCalcFte(5) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrCalcFte_6))
                        rec_val.AcrCalcFte(6) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrCalcFte_7))
                        rec_val.AcrCalcFte(7) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrCalcFte_8))
                        rec_val.AcrCalcFte(8) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrCalcFte_9))
                        rec_val.AcrCalcFte(9) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrCalcFte_10))
                        ' The ten text slots go to indexes 0 to 9. The target array needs at least
                        ' 10 entries.
                        rec_val.AcrFteCode(0) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrFteCode_1))
                        rec_val.AcrFteCode(1) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrFteCode_2))
                        rec_val.AcrFteCode(2) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrFteCode_3))
                        rec_val.AcrFteCode(3) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrFteCode_4))
                        rec_val.AcrFteCode(4) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrFteCode_5))
                        rec_val.AcrFteCode(5) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrFteCode_6))
                        rec_val.AcrFteCode(6) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrFteCode_7))
                        rec_val.AcrFteCode(7) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrFteCode_8))
                        rec_val.AcrFteCode(8) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrFteCode_9))
                        rec_val.AcrFteCode(9) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrFteCode_10))
                        ' Ten amount slots, decoded like the rates with QDBISignedNumToVar(…, 2).
                        rec_val.AcrProbVal(0) = QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.AcrProbVal_1), 2)
                        rec_val.AcrProbVal(1) = QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.AcrProbVal_2), 2)
                        rec_val.AcrProbVal(2) = QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.AcrProbVal_3), 2)
                        rec_val.AcrProbVal(3) = QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.AcrProbVal_4), 2)
                        rec_val.AcrProbVal(4) = QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.AcrProbVal_5), 2)
                        rec_val.AcrProbVal(5) = QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.AcrProbVal_6), 2)
                        rec_val.AcrProbVal(6) = QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.AcrProbVal_7), 2)
                        rec_val.AcrProbVal(7) = QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.AcrProbVal_8), 2)
                        rec_val.AcrProbVal(8) = QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.AcrProbVal_9), 2)
                        rec_val.AcrProbVal(9) = QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.AcrProbVal_10), 2)
                        ' Ten text slots; AcrResRule_n goes to AcrResRule(n - 1).
                        rec_val.AcrResRule(0) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrResRule_1))
                        rec_val.AcrResRule(1) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrResRule_2))
                        rec_val.AcrResRule(2) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrResRule_3))
                        rec_val.AcrResRule(3) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrResRule_4))
                        rec_val.AcrResRule(4) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrResRule_5))
                        rec_val.AcrResRule(5) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrResRule_6))
                        rec_val.AcrResRule(6) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrResRule_7))
                        rec_val.AcrResRule(7) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrResRule_8))
                        rec_val.AcrResRule(8) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrResRule_9))
                        rec_val.AcrResRule(9) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrResRule_10))
                        ' Ten amount slots, decoded like the rates. They sit next to AcrResRule,
                        ' with one value per rule slot at the same index.
                        rec_val.AcrResVal(0) = QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.AcrResVal_1), 2)
                        rec_val.AcrResVal(1) = QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.AcrResVal_2), 2)
                        rec_val.AcrResVal(2) = QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.AcrResVal_3), 2)
                        rec_val.AcrResVal(3) = QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.AcrResVal_4), 2)
                        rec_val.AcrResVal(4) = QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.AcrResVal_5), 2)
                        rec_val.AcrResVal(5) = QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.AcrResVal_6), 2)
                        rec_val.AcrResVal(6) = QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.AcrResVal_7), 2)
                        rec_val.AcrResVal(7) = QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.AcrResVal_8), 2)
                        rec_val.AcrResVal(8) = QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.AcrResVal_9), 2)
                        rec_val.AcrResVal(9) = QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.AcrResVal_10), 2)
                        ' Ten text slots; AcrRollCode_n goes to AcrRollCode(n - 1).
                        rec_val.AcrRollCode(0) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrRollCode_1))
                        rec_val.AcrRollCode(1) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrRollCode_2))
                        rec_val.AcrRollCode(2) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrRollCode_3))
                        rec_val.AcrRollCode(3) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrRollCode_4))
                        rec_val.AcrRollCode(4) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrRollCode_5))
                        rec_val.AcrRollCode(5) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrRollCode_6))
                        rec_val.AcrRollCode(6) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrRollCode_7))
                        rec_val.AcrRollCode(7) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrRollCode_8))
                        rec_val.AcrRollCode(8) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrRollCode_9))
                        rec_val.AcrRollCode(9) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrRollCode_10))
                        ' This group holds 120 indicator slots, far more than the other groups.
                        ' AcrMoInd_1 to AcrMoInd_120 go to AcrMoInd(0) to AcrMoInd(119). The
                        ' target array needs at least 120 entries. A shorter array raises
                        ' IndexOutOfRangeException partway through this block, and the Catch
                        ' reports that as an ApplicationException.
                        rec_val.AcrMoInd(0) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrMoInd_1))
                        rec_val.AcrMoInd(1) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrMoInd_2))
                        rec_val.AcrMoInd(2) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrMoInd_3))
                        rec_val.AcrMoInd(3) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrMoInd_4))
                        rec_val.AcrMoInd(4) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrMoInd_5))
                        rec_val.AcrMoInd(5) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrMoInd_6))
                        rec_val.AcrMoInd(6) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrMoInd_7))
                        rec_val.AcrMoInd(7) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrMoInd_8))
                        rec_val.AcrMoInd(8) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrMoInd_9))
                        rec_val.AcrMoInd(9) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrMoInd_10))
                        rec_val.AcrMoInd(10) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrMoInd_11))
                        rec_val.AcrMoInd(11) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrMoInd_12))
                        rec_val.AcrMoInd(12) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrMoInd_13))
                        rec_val.AcrMoInd(13) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrMoInd_14))
                        rec_val.AcrMoInd(14) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrMoInd_15))
                        rec_val.AcrMoInd(15) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrMoInd_16))
                        rec_val.AcrMoInd(16) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrMoInd_17))
                        rec_val.AcrMoInd(17) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrMoInd_18))
                        rec_val.AcrMoInd(18) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrMoInd_19))
                        rec_val.AcrMoInd(19) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrMoInd_20))
                        rec_val.AcrMoInd(20) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrMoInd_21))
                        rec_val.AcrMoInd(21) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrMoInd_22))
                        rec_val.AcrMoInd(22) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrMoInd_23))
                        rec_val.AcrMoInd(23) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrMoInd_24))
                        rec_val.AcrMoInd(24) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrMoInd_25))
                        rec_val.AcrMoInd(25) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrMoInd_26))
                        rec_val.AcrMoInd(26) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrMoInd_27))
                        rec_val.AcrMoInd(27) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrMoInd_28))
                        rec_val.AcrMoInd(28) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrMoInd_29))
                        rec_val.AcrMoInd(29) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrMoInd_30))
                        rec_val.AcrMoInd(30) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrMoInd_31))
                        rec_val.AcrMoInd(31) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrMoInd_32))
                        rec_val.AcrMoInd(32) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrMoInd_33))
                        rec_val.AcrMoInd(33) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrMoInd_34))
                        rec_val.AcrMoInd(34) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrMoInd_35))
                        rec_val.AcrMoInd(35) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrMoInd_36))
                        rec_val.AcrMoInd(36) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrMoInd_37))
                        rec_val.AcrMoInd(37) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrMoInd_38))
                        rec_val.AcrMoInd(38) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrMoInd_39))
                        rec_val.AcrMoInd(39) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrMoInd_40))
                        rec_val.AcrMoInd(40) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrMoInd_41))
                        rec_val.AcrMoInd(41) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrMoInd_42))
                        rec_val.AcrMoInd(42) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrMoInd_43))
                        rec_val.AcrMoInd(43) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrMoInd_44))
                        rec_val.AcrMoInd(44) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrMoInd_45))
                        rec_val.AcrMoInd(45) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrMoInd_46))
                        rec_val.AcrMoInd(46) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrMoInd_47))
                        rec_val.AcrMoInd(47) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrMoInd_48))
                        rec_val.AcrMoInd(48) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrMoInd_49))
                        rec_val.AcrMoInd(49) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrMoInd_50))
                        rec_val.AcrMoInd(50) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrMoInd_51))
                        rec_val.AcrMoInd(51) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrMoInd_52))
                        rec_val.AcrMoInd(52) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrMoInd_53))
                        rec_val.AcrMoInd(53) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrMoInd_54))
                        rec_val.AcrMoInd(54) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrMoInd_55))
                        rec_val.AcrMoInd(55) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrMoInd_56))
                        rec_val.AcrMoInd(56) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrMoInd_57))
                        rec_val.AcrMoInd(57) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrMoInd_58))
                        rec_val.AcrMoInd(58) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrMoInd_59))
                        rec_val.AcrMoInd(59) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrMoInd_60))
                        rec_val.AcrMoInd(60) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrMoInd_61))
                        rec_val.AcrMoInd(61) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrMoInd_62))
                        rec_val.AcrMoInd(62) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrMoInd_63))
                        rec_val.AcrMoInd(63) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrMoInd_64))
                        rec_val.AcrMoInd(64) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrMoInd_65))
                        rec_val.AcrMoInd(65) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrMoInd_66))
                        rec_val.AcrMoInd(66) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrMoInd_67))
                        rec_val.AcrMoInd(67) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrMoInd_68))
                        rec_val.AcrMoInd(68) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrMoInd_69))
                        rec_val.AcrMoInd(69) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrMoInd_70))
                        rec_val.AcrMoInd(70) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrMoInd_71))
                        rec_val.AcrMoInd(71) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrMoInd_72))
                        rec_val.AcrMoInd(72) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrMoInd_73))
                        rec_val.AcrMoInd(73) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrMoInd_74))
                        rec_val.AcrMoInd(74) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrMoInd_75))
                        rec_val.AcrMoInd(75) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrMoInd_76))
                        rec_val.AcrMoInd(76) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrMoInd_77))
                        rec_val.AcrMoInd(77) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrMoInd_78))
                        rec_val.AcrMoInd(78) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrMoInd_79))
                        rec_val.AcrMoInd(79) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrMoInd_80))
                        rec_val.AcrMoInd(80) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrMoInd_81))
                        rec_val.AcrMoInd(81) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrMoInd_82))
                        rec_val.AcrMoInd(82) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrMoInd_83))
                        rec_val.AcrMoInd(83) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrMoInd_84))
                        rec_val.AcrMoInd(84) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrMoInd_85))
                        rec_val.AcrMoInd(85) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrMoInd_86))
                        rec_val.AcrMoInd(86) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrMoInd_87))
                        rec_val.AcrMoInd(87) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrMoInd_88))
                        rec_val.AcrMoInd(88) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrMoInd_89))
                        rec_val.AcrMoInd(89) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrMoInd_90))
                        rec_val.AcrMoInd(90) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrMoInd_91))
                        rec_val.AcrMoInd(91) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrMoInd_92))
                        rec_val.AcrMoInd(92) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrMoInd_93))
                        rec_val.AcrMoInd(93) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrMoInd_94))
                        rec_val.AcrMoInd(94) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrMoInd_95))
                        rec_val.AcrMoInd(95) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrMoInd_96))
                        rec_val.AcrMoInd(96) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrMoInd_97))
                        rec_val.AcrMoInd(97) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrMoInd_98))
                        rec_val.AcrMoInd(98) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrMoInd_99))
                        rec_val.AcrMoInd(99) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrMoInd_100))
                        rec_val.AcrMoInd(100) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrMoInd_101))
                        rec_val.AcrMoInd(101) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrMoInd_102))
                        rec_val.AcrMoInd(102) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrMoInd_103))
                        rec_val.AcrMoInd(103) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrMoInd_104))
                        rec_val.AcrMoInd(104) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrMoInd_105))
                        rec_val.AcrMoInd(105) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrMoInd_106))
                        rec_val.AcrMoInd(106) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrMoInd_107))
                        rec_val.AcrMoInd(107) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrMoInd_108))
                        rec_val.AcrMoInd(108) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrMoInd_109))
                        rec_val.AcrMoInd(109) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrMoInd_110))
                        rec_val.AcrMoInd(110) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrMoInd_111))
                        rec_val.AcrMoInd(111) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrMoInd_112))
                        rec_val.AcrMoInd(112) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrMoInd_113))
                        rec_val.AcrMoInd(113) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrMoInd_114))
                        rec_val.AcrMoInd(114) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrMoInd_115))
                        rec_val.AcrMoInd(115) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrMoInd_116))
                        rec_val.AcrMoInd(116) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrMoInd_117))
                        rec_val.AcrMoInd(117) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrMoInd_118))
                        rec_val.AcrMoInd(118) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrMoInd_119))
                        rec_val.AcrMoInd(119) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrMoInd_120))
                        rec_val.AcrAuditId = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrAuditId))
                        ' In this QDBI branch, the audit date and time are read with the HP
                        ' unsigned decoders, HPUnsignedNumToVBDate and HPUnsignedNumToVar. The HP
                        ' branch reads them with COMPToVBDate and COMPToVar. The decoder pairing
                        ' is the reverse of what the branch names might suggest, so check both
                        ' branches before changing either one.
                        rec_val.AcrAuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(Me.sQDBIInt.AcrAuditDate))
                        ' CInt rounds a fractional value half to even: 2.5 becomes 2 and 3.5
                        ' becomes 4. It throws OverflowException for values outside the Int32
                        ' range, and that exception ends in the Catch below. Both branches pass 0
                        ' as the last argument to the time decoder.
                        rec_val.AcrAuditTime = CInt(QSSHPNET.HPUnsignedNumToVar(New String(Me.sQDBIInt.AcrAuditTime), 0))
                        ' Ten work-calendar text slots; AcrWorkCal_n goes to AcrWorkCal(n - 1).
                        rec_val.AcrWorkCal(0) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrWorkCal_1))
                        rec_val.AcrWorkCal(1) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrWorkCal_2))
                        rec_val.AcrWorkCal(2) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrWorkCal_3))
                        rec_val.AcrWorkCal(3) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrWorkCal_4))
                        rec_val.AcrWorkCal(4) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrWorkCal_5))
                        rec_val.AcrWorkCal(5) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrWorkCal_6))
                        rec_val.AcrWorkCal(6) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrWorkCal_7))
                        rec_val.AcrWorkCal(7) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrWorkCal_8))
                        rec_val.AcrWorkCal(8) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrWorkCal_9))
                        rec_val.AcrWorkCal(9) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrWorkCal_10))
                        ' Both branches read the work days with HPUnsignedNumToVar(…, 0), unlike
                        ' the amounts, whose decoder differs by format. There are twenty slots:
                        ' AcrWorkDay_1 to AcrWorkDay_20 go to indexes 0 to 19, so the array needs
                        ' at least 20 entries. The CInt rounding and overflow rules apply to each
                        ' slot.
                        rec_val.AcrWorkDay(0) = CInt(QSSHPNET.HPUnsignedNumToVar(New String(Me.sQDBIInt.AcrWorkDay_1), 0))
                        rec_val.AcrWorkDay(1) = CInt(QSSHPNET.HPUnsignedNumToVar(New String(Me.sQDBIInt.AcrWorkDay_2), 0))
                        rec_val.AcrWorkDay(2) = CInt(QSSHPNET.HPUnsignedNumToVar(New String(Me.sQDBIInt.AcrWorkDay_3), 0))
                        rec_val.AcrWorkDay(3) = CInt(QSSHPNET.HPUnsignedNumToVar(New String(Me.sQDBIInt.AcrWorkDay_4), 0))
                        rec_val.AcrWorkDay(4) = CInt(QSSHPNET.HPUnsignedNumToVar(New String(Me.sQDBIInt.AcrWorkDay_5), 0))
                        rec_val.AcrWorkDay(5) = CInt(QSSHPNET.HPUnsignedNumToVar(New String(Me.sQDBIInt.AcrWorkDay_6), 0))
                        rec_val.AcrWorkDay(6) = CInt(QSSHPNET.HPUnsignedNumToVar(New String(Me.sQDBIInt.AcrWorkDay_7), 0))
                        rec_val.AcrWorkDay(7) = CInt(QSSHPNET.HPUnsignedNumToVar(New String(Me.sQDBIInt.AcrWorkDay_8), 0))
                        rec_val.AcrWorkDay(8) = CInt(QSSHPNET.HPUnsignedNumToVar(New String(Me.sQDBIInt.AcrWorkDay_9), 0))
                        rec_val.AcrWorkDay(9) = CInt(QSSHPNET.HPUnsignedNumToVar(New String(Me.sQDBIInt.AcrWorkDay_10), 0))
                        rec_val.AcrWorkDay(10) = CInt(QSSHPNET.HPUnsignedNumToVar(New String(Me.sQDBIInt.AcrWorkDay_11), 0))
                        rec_val.AcrWorkDay(11) = CInt(QSSHPNET.HPUnsignedNumToVar(New String(Me.sQDBIInt.AcrWorkDay_12), 0))
                        rec_val.AcrWorkDay(12) = CInt(QSSHPNET.HPUnsignedNumToVar(New String(Me.sQDBIInt.AcrWorkDay_13), 0))
                        rec_val.AcrWorkDay(13) = CInt(QSSHPNET.HPUnsignedNumToVar(New String(Me.sQDBIInt.AcrWorkDay_14), 0))
                        rec_val.AcrWorkDay(14) = CInt(QSSHPNET.HPUnsignedNumToVar(New String(Me.sQDBIInt.AcrWorkDay_15), 0))
                        rec_val.AcrWorkDay(15) = CInt(QSSHPNET.HPUnsignedNumToVar(New String(Me.sQDBIInt.AcrWorkDay_16), 0))
                        rec_val.AcrWorkDay(16) = CInt(QSSHPNET.HPUnsignedNumToVar(New String(Me.sQDBIInt.AcrWorkDay_17), 0))
                        rec_val.AcrWorkDay(17) = CInt(QSSHPNET.HPUnsignedNumToVar(New String(Me.sQDBIInt.AcrWorkDay_18), 0))
                        rec_val.AcrWorkDay(18) = CInt(QSSHPNET.HPUnsignedNumToVar(New String(Me.sQDBIInt.AcrWorkDay_19), 0))
                        rec_val.AcrWorkDay(19) = CInt(QSSHPNET.HPUnsignedNumToVar(New String(Me.sQDBIInt.AcrWorkDay_20), 0))
                        ' Ten overflow text slots, AcrOverflow_1 to AcrOverflow_10 into indexes 0
                        ' to 9. This is the last group assigned in this branch.
                        rec_val.AcrOverflow(0) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrOverflow_1))
                        rec_val.AcrOverflow(1) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrOverflow_2))
                        rec_val.AcrOverflow(2) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrOverflow_3))
                        rec_val.AcrOverflow(3) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrOverflow_4))
                        rec_val.AcrOverflow(4) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrOverflow_5))
                        rec_val.AcrOverflow(5) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrOverflow_6))
                        rec_val.AcrOverflow(6) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrOverflow_7))
                        rec_val.AcrOverflow(7) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrOverflow_8))
                        rec_val.AcrOverflow(8) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrOverflow_9))
                        rec_val.AcrOverflow(9) = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AcrOverflow_10))
                    Case Else
                        ' This branch is the fallback for every format name that is not QDBI. A
                        ' misspelt or empty format name is therefore read with the HP layout
                        ' rather than rejected. The split result replaces Me.sHPInt and leaves
                        ' Me.sQDBIInt as it was. If a later decode fails, Me.sHPInt has still been
                        ' replaced.
                        Me.sHPInt = Me.sHPInt.FromString(str)
                        ' The key is decoded with HPStrToVBStr here but with DeflateString in the
                        ' QDBI branch. Keep the two in view together when changing either one.
                        rec_val.AcrDiNo = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrDiNo))
                        rec_val.AcrLvg = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrLvg))
                        rec_val.AcrSy = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrSy))
                        ' This reads the same ten amount slots as the QDBI branch, decoded with
                        ' COMP3ToVar(…, 5, 2). The trailing 2 matches the QDBI decoder's argument,
                        ' and the two must stay in step. AcrRate_1 to AcrRate_10 go to indexes 0
                        ' to 9.
                        rec_val.AcrRate(0) = QSSHPNET.COMP3ToVar(New String(Me.sHPInt.AcrRate_1), 5, 2)
                        rec_val.AcrRate(1) = QSSHPNET.COMP3ToVar(New String(Me.sHPInt.AcrRate_2), 5, 2)
                        rec_val.AcrRate(2) = QSSHPNET.COMP3ToVar(New String(Me.sHPInt.AcrRate_3), 5, 2)
                        rec_val.AcrRate(3) = QSSHPNET.COMP3ToVar(New String(Me.sHPInt.AcrRate_4), 5, 2)
                        rec_val.AcrRate(4) = QSSHPNET.COMP3ToVar(New String(Me.sHPInt.AcrRate_5), 5, 2)
                        rec_val.AcrRate(5) = QSSHPNET.COMP3ToVar(New String(Me.sHPInt.AcrRate_6), 5, 2)
                        rec_val.AcrRate(6) = QSSHPNET.COMP3ToVar(New String(Me.sHPInt.AcrRate_7), 5, 2)
                        rec_val.AcrRate(7) = QSSHPNET.COMP3ToVar(New String(Me.sHPInt.AcrRate_8), 5, 2)
                        rec_val.AcrRate(8) = QSSHPNET.COMP3ToVar(New String(Me.sHPInt.AcrRate_9), 5, 2)
                        rec_val.AcrRate(9) = QSSHPNET.COMP3ToVar(New String(Me.sHPInt.AcrRate_10), 5, 2)
                        ' The carryover group uses the same ten slots and decoder arguments as the
                        ' rates in this branch, and matches the QDBI carryover group slot for
                        ' slot.
                        rec_val.AcrCarryover(0) = QSSHPNET.COMP3ToVar(New String(Me.sHPInt.AcrCarryover_1), 5, 2)
                        rec_val.AcrCarryover(1) = QSSHPNET.COMP3ToVar(New String(Me.sHPInt.AcrCarryover_2), 5, 2)
                        rec_val.AcrCarryover(2) = QSSHPNET.COMP3ToVar(New String(Me.sHPInt.AcrCarryover_3), 5, 2)
                        rec_val.AcrCarryover(3) = QSSHPNET.COMP3ToVar(New String(Me.sHPInt.AcrCarryover_4), 5, 2)
                        rec_val.AcrCarryover(4) = QSSHPNET.COMP3ToVar(New String(Me.sHPInt.AcrCarryover_5), 5, 2)
                        rec_val.AcrCarryover(5) = QSSHPNET.COMP3ToVar(New String(Me.sHPInt.AcrCarryover_6), 5, 2)
                        rec_val.AcrCarryover(6) = QSSHPNET.COMP3ToVar(New String(Me.sHPInt.AcrCarryover_7), 5, 2)
                        rec_val.AcrCarryover(7) = QSSHPNET.COMP3ToVar(New String(Me.sHPInt.AcrCarryover_8), 5, 2)
                        rec_val.AcrCarryover(8) = QSSHPNET.COMP3ToVar(New String(Me.sHPInt.AcrCarryover_9), 5, 2)
                        rec_val.AcrCarryover(9) = QSSHPNET.COMP3ToVar(New String(Me.sHPInt.AcrCarryover_10), 5, 2)
                        ' The maximum group uses ten slots with COMP3ToVar(…, 5, 2), matching the
                        ' QDBI maximum group slot for slot.
                        rec_val.AcrMax(0) = QSSHPNET.COMP3ToVar(New String(Me.sHPInt.AcrMax_1), 5, 2)
                        rec_val.AcrMax(1) = QSSHPNET.COMP3ToVar(New String(Me.sHPInt.AcrMax_2), 5, 2)
                        rec_val.AcrMax(2) = QSSHPNET.COMP3ToVar(New String(Me.sHPInt.AcrMax_3), 5, 2)
                        rec_val.AcrMax(3) = QSSHPNET.COMP3ToVar(New String(Me.sHPInt.AcrMax_4), 5, 2)
                        rec_val.AcrMax(4) = QSSHPNET.COMP3ToVar(New String(Me.sHPInt.AcrMax_5), 5, 2)
                        rec_val.AcrMax(5) = QSSHPNET.COMP3ToVar(New String(Me.sHPInt.AcrMax_6), 5, 2)
                        rec_val.AcrMax(6) = QSSHPNET.COMP3ToVar(New String(Me.sHPInt.AcrMax_7), 5, 2)
                        rec_val.AcrMax(7) = QSSHPNET.COMP3ToVar(New String(Me.sHPInt.AcrMax_8), 5, 2)
                        rec_val.AcrMax(8) = QSSHPNET.COMP3ToVar(New String(Me.sHPInt.AcrMax_9), 5, 2)
                        rec_val.AcrMax(9) = QSSHPNET.COMP3ToVar(New String(Me.sHPInt.AcrMax_10), 5, 2)
                        ' The ten text slots are decoded exactly as in the QDBI branch. Only the
                        ' source layout differs.
                        rec_val.AcrCalcFte(0) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrCalcFte_1))
                        rec_val.AcrCalcFte(1) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrCalcFte_2))
                        rec_val.AcrCalcFte(2) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrCalcFte_3))
                        rec_val.AcrCalcFte(3) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrCalcFte_4))
                        rec_val.AcrCalcFte(4) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrCalcFte_5))
                        rec_val.AcrCalcFte(5) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrCalcFte_6))
                        rec_val.AcrCalcFte(6) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrCalcFte_7))
                        rec_val.AcrCalcFte(7) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrCalcFte_8))
                        rec_val.AcrCalcFte(8) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrCalcFte_9))
                        rec_val.AcrCalcFte(9) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrCalcFte_10))
                        ' These are the same ten text slots as in the QDBI branch, with the same
                        ' decoder.
                        rec_val.AcrFteCode(0) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrFteCode_1))
                        rec_val.AcrFteCode(1) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrFteCode_2))
                        rec_val.AcrFteCode(2) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrFteCode_3))
                        rec_val.AcrFteCode(3) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrFteCode_4))
                        rec_val.AcrFteCode(4) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrFteCode_5))
                        rec_val.AcrFteCode(5) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrFteCode_6))
                        rec_val.AcrFteCode(6) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrFteCode_7))
                        rec_val.AcrFteCode(7) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrFteCode_8))
                        rec_val.AcrFteCode(8) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrFteCode_9))
                        rec_val.AcrFteCode(9) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrFteCode_10))
                        ' Ten amount slots, decoded like the rates in this branch with
                        ' COMP3ToVar(…, 5, 2).
                        rec_val.AcrProbVal(0) = QSSHPNET.COMP3ToVar(New String(Me.sHPInt.AcrProbVal_1), 5, 2)
                        rec_val.AcrProbVal(1) = QSSHPNET.COMP3ToVar(New String(Me.sHPInt.AcrProbVal_2), 5, 2)
                        rec_val.AcrProbVal(2) = QSSHPNET.COMP3ToVar(New String(Me.sHPInt.AcrProbVal_3), 5, 2)
                        rec_val.AcrProbVal(3) = QSSHPNET.COMP3ToVar(New String(Me.sHPInt.AcrProbVal_4), 5, 2)
                        rec_val.AcrProbVal(4) = QSSHPNET.COMP3ToVar(New String(Me.sHPInt.AcrProbVal_5), 5, 2)
                        rec_val.AcrProbVal(5) = QSSHPNET.COMP3ToVar(New String(Me.sHPInt.AcrProbVal_6), 5, 2)
                        rec_val.AcrProbVal(6) = QSSHPNET.COMP3ToVar(New String(Me.sHPInt.AcrProbVal_7), 5, 2)
                        rec_val.AcrProbVal(7) = QSSHPNET.COMP3ToVar(New String(Me.sHPInt.AcrProbVal_8), 5, 2)
                        rec_val.AcrProbVal(8) = QSSHPNET.COMP3ToVar(New String(Me.sHPInt.AcrProbVal_9), 5, 2)
                        rec_val.AcrProbVal(9) = QSSHPNET.COMP3ToVar(New String(Me.sHPInt.AcrProbVal_10), 5, 2)
                        rec_val.AcrResRule(0) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrResRule_1))
                        rec_val.AcrResRule(1) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrResRule_2))
                        rec_val.AcrResRule(2) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrResRule_3))
                        rec_val.AcrResRule(3) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrResRule_4))
                        rec_val.AcrResRule(4) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrResRule_5))
                        rec_val.AcrResRule(5) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrResRule_6))
                        rec_val.AcrResRule(6) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrResRule_7))
                        rec_val.AcrResRule(7) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrResRule_8))
                        rec_val.AcrResRule(8) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrResRule_9))
                        rec_val.AcrResRule(9) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrResRule_10))
                        ' Ten amount slots decoded like the rates in this branch, each at the same
                        ' index as its AcrResRule slot.
                        rec_val.AcrResVal(0) = QSSHPNET.COMP3ToVar(New String(Me.sHPInt.AcrResVal_1), 5, 2)
                        rec_val.AcrResVal(1) = QSSHPNET.COMP3ToVar(New String(Me.sHPInt.AcrResVal_2), 5, 2)
                        rec_val.AcrResVal(2) = QSSHPNET.COMP3ToVar(New String(Me.sHPInt.AcrResVal_3), 5, 2)
                        rec_val.AcrResVal(3) = QSSHPNET.COMP3ToVar(New String(Me.sHPInt.AcrResVal_4), 5, 2)
                        rec_val.AcrResVal(4) = QSSHPNET.COMP3ToVar(New String(Me.sHPInt.AcrResVal_5), 5, 2)
                        rec_val.AcrResVal(5) = QSSHPNET.COMP3ToVar(New String(Me.sHPInt.AcrResVal_6), 5, 2)
                        rec_val.AcrResVal(6) = QSSHPNET.COMP3ToVar(New String(Me.sHPInt.AcrResVal_7), 5, 2)
                        rec_val.AcrResVal(7) = QSSHPNET.COMP3ToVar(New String(Me.sHPInt.AcrResVal_8), 5, 2)
                        rec_val.AcrResVal(8) = QSSHPNET.COMP3ToVar(New String(Me.sHPInt.AcrResVal_9), 5, 2)
                        rec_val.AcrResVal(9) = QSSHPNET.COMP3ToVar(New String(Me.sHPInt.AcrResVal_10), 5, 2)
                        rec_val.AcrRollCode(0) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrRollCode_1))
                        rec_val.AcrRollCode(1) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrRollCode_2))
                        rec_val.AcrRollCode(2) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrRollCode_3))
                        rec_val.AcrRollCode(3) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrRollCode_4))
                        rec_val.AcrRollCode(4) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrRollCode_5))
                        rec_val.AcrRollCode(5) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrRollCode_6))
                        rec_val.AcrRollCode(6) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrRollCode_7))
                        rec_val.AcrRollCode(7) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrRollCode_8))
                        rec_val.AcrRollCode(8) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrRollCode_9))
                        rec_val.AcrRollCode(9) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrRollCode_10))
                        ' These are the same 120 indicator slots as in the QDBI branch, AcrMoInd_1
                        ' to AcrMoInd_120 into indexes 0 to 119. The array must hold at least 120
                        ' entries.
                        rec_val.AcrMoInd(0) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrMoInd_1))
                        rec_val.AcrMoInd(1) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrMoInd_2))
                        rec_val.AcrMoInd(2) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrMoInd_3))
                        rec_val.AcrMoInd(3) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrMoInd_4))
                        rec_val.AcrMoInd(4) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrMoInd_5))
                        rec_val.AcrMoInd(5) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrMoInd_6))
                        rec_val.AcrMoInd(6) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrMoInd_7))
                        rec_val.AcrMoInd(7) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrMoInd_8))
                        rec_val.AcrMoInd(8) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrMoInd_9))
                        rec_val.AcrMoInd(9) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrMoInd_10))
                        rec_val.AcrMoInd(10) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrMoInd_11))
                        rec_val.AcrMoInd(11) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrMoInd_12))
                        rec_val.AcrMoInd(12) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrMoInd_13))
                        rec_val.AcrMoInd(13) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrMoInd_14))
                        rec_val.AcrMoInd(14) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrMoInd_15))
                        rec_val.AcrMoInd(15) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrMoInd_16))
                        rec_val.AcrMoInd(16) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrMoInd_17))
                        rec_val.AcrMoInd(17) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrMoInd_18))
                        rec_val.AcrMoInd(18) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrMoInd_19))
                        rec_val.AcrMoInd(19) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrMoInd_20))
                        rec_val.AcrMoInd(20) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrMoInd_21))
                        rec_val.AcrMoInd(21) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrMoInd_22))
                        rec_val.AcrMoInd(22) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrMoInd_23))
                        rec_val.AcrMoInd(23) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrMoInd_24))
                        rec_val.AcrMoInd(24) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrMoInd_25))
                        rec_val.AcrMoInd(25) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrMoInd_26))
                        rec_val.AcrMoInd(26) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrMoInd_27))
                        rec_val.AcrMoInd(27) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrMoInd_28))
                        rec_val.AcrMoInd(28) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrMoInd_29))
                        rec_val.AcrMoInd(29) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrMoInd_30))
                        rec_val.AcrMoInd(30) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrMoInd_31))
                        rec_val.AcrMoInd(31) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrMoInd_32))
                        rec_val.AcrMoInd(32) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrMoInd_33))
                        rec_val.AcrMoInd(33) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrMoInd_34))
                        rec_val.AcrMoInd(34) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrMoInd_35))
                        rec_val.AcrMoInd(35) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrMoInd_36))
                        rec_val.AcrMoInd(36) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrMoInd_37))
                        rec_val.AcrMoInd(37) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrMoInd_38))
                        rec_val.AcrMoInd(38) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrMoInd_39))
                        rec_val.AcrMoInd(39) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrMoInd_40))
                        rec_val.AcrMoInd(40) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrMoInd_41))
                        rec_val.AcrMoInd(41) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrMoInd_42))
                        rec_val.AcrMoInd(42) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrMoInd_43))
                        rec_val.AcrMoInd(43) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrMoInd_44))
                        rec_val.AcrMoInd(44) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrMoInd_45))
                        rec_val.AcrMoInd(45) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrMoInd_46))
                        rec_val.AcrMoInd(46) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrMoInd_47))
                        rec_val.AcrMoInd(47) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrMoInd_48))
                        rec_val.AcrMoInd(48) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrMoInd_49))
                        rec_val.AcrMoInd(49) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrMoInd_50))
                        rec_val.AcrMoInd(50) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrMoInd_51))
                        rec_val.AcrMoInd(51) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrMoInd_52))
                        rec_val.AcrMoInd(52) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrMoInd_53))
                        rec_val.AcrMoInd(53) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrMoInd_54))
                        rec_val.AcrMoInd(54) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrMoInd_55))
                        rec_val.AcrMoInd(55) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrMoInd_56))
                        rec_val.AcrMoInd(56) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrMoInd_57))
                        rec_val.AcrMoInd(57) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrMoInd_58))
                        rec_val.AcrMoInd(58) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrMoInd_59))
                        rec_val.AcrMoInd(59) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrMoInd_60))
                        rec_val.AcrMoInd(60) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrMoInd_61))
                        rec_val.AcrMoInd(61) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrMoInd_62))
                        rec_val.AcrMoInd(62) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrMoInd_63))
                        rec_val.AcrMoInd(63) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrMoInd_64))
                        rec_val.AcrMoInd(64) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrMoInd_65))
                        rec_val.AcrMoInd(65) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrMoInd_66))
                        rec_val.AcrMoInd(66) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrMoInd_67))
                        rec_val.AcrMoInd(67) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrMoInd_68))
                        rec_val.AcrMoInd(68) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrMoInd_69))
                        rec_val.AcrMoInd(69) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrMoInd_70))
                        rec_val.AcrMoInd(70) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrMoInd_71))
                        rec_val.AcrMoInd(71) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrMoInd_72))
                        rec_val.AcrMoInd(72) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrMoInd_73))
                        rec_val.AcrMoInd(73) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrMoInd_74))
                        rec_val.AcrMoInd(74) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrMoInd_75))
                        rec_val.AcrMoInd(75) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrMoInd_76))
                        rec_val.AcrMoInd(76) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrMoInd_77))
                        rec_val.AcrMoInd(77) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrMoInd_78))
                        rec_val.AcrMoInd(78) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrMoInd_79))
                        rec_val.AcrMoInd(79) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrMoInd_80))
                        rec_val.AcrMoInd(80) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrMoInd_81))
                        rec_val.AcrMoInd(81) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrMoInd_82))
                        rec_val.AcrMoInd(82) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrMoInd_83))
                        rec_val.AcrMoInd(83) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrMoInd_84))
                        rec_val.AcrMoInd(84) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrMoInd_85))
                        rec_val.AcrMoInd(85) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrMoInd_86))
                        rec_val.AcrMoInd(86) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrMoInd_87))
                        rec_val.AcrMoInd(87) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrMoInd_88))
                        rec_val.AcrMoInd(88) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrMoInd_89))
                        rec_val.AcrMoInd(89) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrMoInd_90))
                        rec_val.AcrMoInd(90) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrMoInd_91))
                        rec_val.AcrMoInd(91) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrMoInd_92))
                        rec_val.AcrMoInd(92) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrMoInd_93))
                        rec_val.AcrMoInd(93) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrMoInd_94))
                        rec_val.AcrMoInd(94) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrMoInd_95))
                        rec_val.AcrMoInd(95) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrMoInd_96))
                        rec_val.AcrMoInd(96) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrMoInd_97))
                        rec_val.AcrMoInd(97) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrMoInd_98))
                        rec_val.AcrMoInd(98) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrMoInd_99))
                        rec_val.AcrMoInd(99) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrMoInd_100))
                        rec_val.AcrMoInd(100) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrMoInd_101))
                        rec_val.AcrMoInd(101) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrMoInd_102))
                        rec_val.AcrMoInd(102) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrMoInd_103))
                        rec_val.AcrMoInd(103) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrMoInd_104))
                        rec_val.AcrMoInd(104) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrMoInd_105))
                        rec_val.AcrMoInd(105) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrMoInd_106))
                        rec_val.AcrMoInd(106) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrMoInd_107))
                        rec_val.AcrMoInd(107) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrMoInd_108))
                        rec_val.AcrMoInd(108) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrMoInd_109))
                        rec_val.AcrMoInd(109) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrMoInd_110))
                        rec_val.AcrMoInd(110) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrMoInd_111))
                        rec_val.AcrMoInd(111) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrMoInd_112))
                        rec_val.AcrMoInd(112) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrMoInd_113))
                        rec_val.AcrMoInd(113) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrMoInd_114))
                        rec_val.AcrMoInd(114) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrMoInd_115))
                        rec_val.AcrMoInd(115) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrMoInd_116))
                        rec_val.AcrMoInd(116) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrMoInd_117))
                        rec_val.AcrMoInd(117) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrMoInd_118))
                        rec_val.AcrMoInd(118) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrMoInd_119))
                        rec_val.AcrMoInd(119) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrMoInd_120))
                        rec_val.AcrAuditId = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrAuditId))
                        ' The audit date is read with COMPToVBDate in this branch but with
                        ' HPUnsignedNumToVBDate in the QDBI branch. Both assign to the same
                        ' AcrAuditDate field.
                        rec_val.AcrAuditDate = QSSHPNET.COMPToVBDate(New String(Me.sHPInt.AcrAuditDate))
                        ' CInt rounds half to even and throws OverflowException outside the Int32
                        ' range, just as in the QDBI branch. The last argument is 0 here as well.
                        rec_val.AcrAuditTime = CInt(QSSHPNET.COMPToVar(New String(Me.sHPInt.AcrAuditTime), 0))
                        ' These are the same ten work-calendar text slots as in the QDBI branch.
                        rec_val.AcrWorkCal(0) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrWorkCal_1))
                        rec_val.AcrWorkCal(1) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrWorkCal_2))
                        rec_val.AcrWorkCal(2) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrWorkCal_3))
                        rec_val.AcrWorkCal(3) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrWorkCal_4))
                        rec_val.AcrWorkCal(4) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrWorkCal_5))
                        rec_val.AcrWorkCal(5) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrWorkCal_6))
                        rec_val.AcrWorkCal(6) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrWorkCal_7))
                        rec_val.AcrWorkCal(7) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrWorkCal_8))
                        rec_val.AcrWorkCal(8) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrWorkCal_9))
                        rec_val.AcrWorkCal(9) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrWorkCal_10))
                        ' This uses the same decoder and arguments as the QDBI branch, across
                        ' twenty slots, indexes 0 to 19. A value outside the Int32 range makes
                        ' CInt throw, and the whole record fails.
                        rec_val.AcrWorkDay(0) = CInt(QSSHPNET.HPUnsignedNumToVar(New String(Me.sHPInt.AcrWorkDay_1), 0))
                        rec_val.AcrWorkDay(1) = CInt(QSSHPNET.HPUnsignedNumToVar(New String(Me.sHPInt.AcrWorkDay_2), 0))
                        rec_val.AcrWorkDay(2) = CInt(QSSHPNET.HPUnsignedNumToVar(New String(Me.sHPInt.AcrWorkDay_3), 0))
                        rec_val.AcrWorkDay(3) = CInt(QSSHPNET.HPUnsignedNumToVar(New String(Me.sHPInt.AcrWorkDay_4), 0))
                        rec_val.AcrWorkDay(4) = CInt(QSSHPNET.HPUnsignedNumToVar(New String(Me.sHPInt.AcrWorkDay_5), 0))
                        rec_val.AcrWorkDay(5) = CInt(QSSHPNET.HPUnsignedNumToVar(New String(Me.sHPInt.AcrWorkDay_6), 0))
                        rec_val.AcrWorkDay(6) = CInt(QSSHPNET.HPUnsignedNumToVar(New String(Me.sHPInt.AcrWorkDay_7), 0))
                        rec_val.AcrWorkDay(7) = CInt(QSSHPNET.HPUnsignedNumToVar(New String(Me.sHPInt.AcrWorkDay_8), 0))
                        rec_val.AcrWorkDay(8) = CInt(QSSHPNET.HPUnsignedNumToVar(New String(Me.sHPInt.AcrWorkDay_9), 0))
                        rec_val.AcrWorkDay(9) = CInt(QSSHPNET.HPUnsignedNumToVar(New String(Me.sHPInt.AcrWorkDay_10), 0))
                        rec_val.AcrWorkDay(10) = CInt(QSSHPNET.HPUnsignedNumToVar(New String(Me.sHPInt.AcrWorkDay_11), 0))
                        rec_val.AcrWorkDay(11) = CInt(QSSHPNET.HPUnsignedNumToVar(New String(Me.sHPInt.AcrWorkDay_12), 0))
                        rec_val.AcrWorkDay(12) = CInt(QSSHPNET.HPUnsignedNumToVar(New String(Me.sHPInt.AcrWorkDay_13), 0))
                        rec_val.AcrWorkDay(13) = CInt(QSSHPNET.HPUnsignedNumToVar(New String(Me.sHPInt.AcrWorkDay_14), 0))
                        rec_val.AcrWorkDay(14) = CInt(QSSHPNET.HPUnsignedNumToVar(New String(Me.sHPInt.AcrWorkDay_15), 0))
                        rec_val.AcrWorkDay(15) = CInt(QSSHPNET.HPUnsignedNumToVar(New String(Me.sHPInt.AcrWorkDay_16), 0))
                        rec_val.AcrWorkDay(16) = CInt(QSSHPNET.HPUnsignedNumToVar(New String(Me.sHPInt.AcrWorkDay_17), 0))
                        rec_val.AcrWorkDay(17) = CInt(QSSHPNET.HPUnsignedNumToVar(New String(Me.sHPInt.AcrWorkDay_18), 0))
                        rec_val.AcrWorkDay(18) = CInt(QSSHPNET.HPUnsignedNumToVar(New String(Me.sHPInt.AcrWorkDay_19), 0))
                        rec_val.AcrWorkDay(19) = CInt(QSSHPNET.HPUnsignedNumToVar(New String(Me.sHPInt.AcrWorkDay_20), 0))
                        ' These are the same ten overflow text slots as in the QDBI branch. This
                        ' is the last group assigned in this branch.
                        rec_val.AcrOverflow(0) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrOverflow_1))
                        rec_val.AcrOverflow(1) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrOverflow_2))
                        rec_val.AcrOverflow(2) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrOverflow_3))
                        rec_val.AcrOverflow(3) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrOverflow_4))
                        rec_val.AcrOverflow(4) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrOverflow_5))
                        rec_val.AcrOverflow(5) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrOverflow_6))
                        rec_val.AcrOverflow(6) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrOverflow_7))
                        rec_val.AcrOverflow(7) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrOverflow_8))
                        rec_val.AcrOverflow(8) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrOverflow_9))
                        rec_val.AcrOverflow(9) = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AcrOverflow_10))
                End Select
                ' This is reached only when every field in the chosen branch has decoded without
                ' an exception. The record returned is rec_val, not this instance, so the raw
                ' layout kept on Me is not part of the result.
                Return rec_val
            Catch e As Exception
                ' Every failure in this method lands here: layout splitting, any decoder, an array
                ' index out of range, or a CInt conversion. No partly filled record is ever
                ' returned. The record is either complete or the call ends in the exception below.
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>M_ABT_AC_RULES.  message>" + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
                ' Callers only ever see an ApplicationException. The original exception type
                ' survives only as text inside the message, so a caller cannot catch by the
                ' original type. MsgBox is modal, so this throw happens only after the user closes
                ' the dialog. Until then, the caller reading the record is held up.
                Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>M_ABT_AC_RULES.  message>" + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
            End Try
        End Function
    End Structure
End Class
