' Turns one raw record string into a filled XPI_D_BELRERA_RET_PCB and offers that conversion
' through the IMasterfileRetriever interface. FromString first parses the string into the raw form
' held in sHPInt. It then copies each raw field into a new structure through a helper chosen per
' field: HPStrToVBStr for text, COMP3ToVar for packed numbers, COMPToVar for binary numbers,
' COMPToVBDate for dates and HPUnsignedNumToVar for the rule slots. StringToObject forwards to
' FromString, and ObjectToString forwards to AsString on the instance it is called on. Option
' Strict Off lets these assignments convert implicitly, so a mismatched conversion fails only at
' run time, where the catch in FromString wraps it.
Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY
    Partial Public Structure XPI_D_BELRERA_RET_PCB
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Builds the result in a new local value rather than changing this instance, and reads no
        ''' member of this instance except sHPInt. The format name picks the branch and the record
        ''' string supplies the data. Any exception from parsing or from a helper is caught below,
        ''' shown in a message box and rethrown as an ApplicationException that carries only text,
        ''' so callers never see the original exception type.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As XPI_D_BELRERA_RET_PCB

            Try
                ' The constructor taking Nothing must leave every array filled below sized to at
                ' least the highest index used (19 for PicbSubj, 9 for the bonus arrays, 7 for
                ' PicbFteCode), or the indexed assignments throw and the catch wraps that failure.
                Dim tmpInt As New XPI_D_BELRERA_RET_PCB(Nothing)
                ' The format name is upper-cased and trimmed before matching, so " qdbi " selects
                ' the same branch as "QDBI". Every other name falls through to the single layout
                ' handled here.
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        ' This throw is inside the Try, so it is caught below and reaches the
                        ' caller re-wrapped, after the message box has been shown, with this text
                        ' embedded after "message>".
                        Throw New ApplicationException("This Data format " & DataFormatString & " is not yet supported")
                    Case Else
                        ' The parsed raw record is stored in sHPInt rather than in a local, so
                        ' each call replaces whatever sHPInt held before, and every copy below
                        ' reads from that value.
                        sHPInt = sHPInt.FromString(str)

                        ' Each field is copied by its own explicit line, so a field added to the
                        ' raw record is not carried into the result until a matching line is added
                        ' here.
                        tmpInt.PicbDiNo = HPStrToVBStr(sHPInt.PicbDiNo)
                        tmpInt.PicbYrNo = HPStrToVBStr(sHPInt.PicbYrNo)
                        tmpInt.PicbIdNo = HPStrToVBStr(sHPInt.PicbIdNo)
                        tmpInt.PicbSsn0 = HPStrToVBStr(sHPInt.PicbSsn0)
                        tmpInt.PicbSsn = HPStrToVBStr(sHPInt.PicbSsn)
                        tmpInt.PicbWrNo = HPStrToVBStr(sHPInt.PicbWrNo)
                        tmpInt.PicbDist = HPStrToVBStr(sHPInt.PicbDist)
                        tmpInt.PicbSsn20 = HPStrToVBStr(sHPInt.PicbSsn20)
                        tmpInt.PicbSsn2 = HPStrToVBStr(sHPInt.PicbSsn2)
                        tmpInt.PicbWarrant = HPStrToVBStr(sHPInt.PicbWarrant)
                        tmpInt.PicbPosition = HPStrToVBStr(sHPInt.PicbPosition)
                        tmpInt.PicbJobCode = HPStrToVBStr(sHPInt.PicbJobCode)
                        tmpInt.PicbSeqNo = HPStrToVBStr(sHPInt.PicbSeqNo)
                        ' The two numeric arguments to COMP3ToVar change from field to field: 5,2
                        ' here, 9,2 for PicbRetBase and the contract amounts, 3,4 for PicbFte and
                        ' PicbPayBonusPercent, and 1,6 for PicbRetAdj. A copied line must
                        ' therefore take the pair that belongs to its own field.
                        tmpInt.PicbRate = COMP3ToVar(sHPInt.PicbRate, 5, 2)
                        tmpInt.PicbUnits = COMP3ToVar(sHPInt.PicbUnits, 5, 2)
                        tmpInt.PicbRateType = HPStrToVBStr(sHPInt.PicbRateType)
                        tmpInt.PicbUnitType = HPStrToVBStr(sHPInt.PicbUnitType)
                        tmpInt.PicbPayType = HPStrToVBStr(sHPInt.PicbPayType)
                        tmpInt.PicbStaDedProfile = HPStrToVBStr(sHPInt.PicbStaDedProfile)
                        tmpInt.PicbPaySchedule = HPStrToVBStr(sHPInt.PicbPaySchedule)
                        tmpInt.PicbPayrollBeg = HPStrToVBStr(sHPInt.PicbPayrollBeg)
                        tmpInt.PicbPayrollEnd = HPStrToVBStr(sHPInt.PicbPayrollEnd)
                        tmpInt.PicbRetBase = COMP3ToVar(sHPInt.PicbRetBase, 9, 2)
                        tmpInt.PicbRetCodes = HPStrToVBStr(sHPInt.PicbRetCodes)
                        ' PicbDateBegin and PicbDateEnd go through COMPToVBDate. The Pcf start and
                        ' end dates and the audit date further down use the same helper.
                        tmpInt.PicbDateBegin = COMPToVBDate(sHPInt.PicbDateBegin)
                        tmpInt.PicbDateEnd = COMPToVBDate(sHPInt.PicbDateEnd)
                        tmpInt.PicbContractPay = COMP3ToVar(sHPInt.PicbContractPay, 9, 2)
                        tmpInt.PicbContractCtrl = HPStrToVBStr(sHPInt.PicbContractCtrl)
                        tmpInt.PicbContractAdj = COMP3ToVar(sHPInt.PicbContractAdj, 9, 2)
                        tmpInt.PicbWorkSched = HPStrToVBStr(sHPInt.PicbWorkSched)
                        tmpInt.PicbUserField = HPStrToVBStr(sHPInt.PicbUserField)
                        tmpInt.PicbActive = HPStrToVBStr(sHPInt.PicbActive)
                        tmpInt.PicbDisposition = HPStrToVBStr(sHPInt.PicbDisposition)
                        tmpInt.PicbSui = HPStrToVBStr(sHPInt.PicbSui)
                        tmpInt.PicbBen = HPStrToVBStr(sHPInt.PicbBen)
                        tmpInt.PicbFicaGroup = HPStrToVBStr(sHPInt.PicbFicaGroup)
                        tmpInt.PicbPosFlag = HPStrToVBStr(sHPInt.PicbPosFlag)
                        tmpInt.PicbOvertimeType = HPStrToVBStr(sHPInt.PicbOvertimeType)
                        tmpInt.PicbPU = HPStrToVBStr(sHPInt.PicbPU)
                        tmpInt.PicbSource = HPStrToVBStr(sHPInt.PicbSource)
                        tmpInt.PicbMf = HPStrToVBStr(sHPInt.PicbMf)
                        tmpInt.PicbExtGross = COMP3ToVar(sHPInt.PicbExtGross, 5, 2)
                        tmpInt.PicbAdjAmt = COMP3ToVar(sHPInt.PicbAdjAmt, 5, 2)
                        tmpInt.PicbAdjGross = COMP3ToVar(sHPInt.PicbAdjGross, 5, 2)
                        tmpInt.PicbPayCycle = HPStrToVBStr(sHPInt.PicbPayCycle)
                        tmpInt.PicbPayDefer = HPStrToVBStr(sHPInt.PicbPayDefer)
                        tmpInt.PicbPayClass = HPStrToVBStr(sHPInt.PicbPayClass)
                        tmpInt.PicbPayrollNumber = HPStrToVBStr(sHPInt.PicbPayrollNumber)
                        tmpInt.PicbNoPaid = HPStrToVBStr(sHPInt.PicbNoPaid)
                        tmpInt.PicbNoWork = HPStrToVBStr(sHPInt.PicbNoWork)
                        tmpInt.PicbMaxSubj = COMPToVar(sHPInt.PicbMaxSubj, 0)
                        ' The raw record numbers its repeated fields from 1 while the arrays start
                        ' at 0, so PicbSubj_1 lands in PicbSubj(0) and PicbSubj_20 in
                        ' PicbSubj(19). All twenty are copied whatever value PicbMaxSubj holds.
                        tmpInt.PicbSubj(0) = HPStrToVBStr(sHPInt.PicbSubj_1)
                        tmpInt.PicbSubj(1) = HPStrToVBStr(sHPInt.PicbSubj_2)
                        tmpInt.PicbSubj(2) = HPStrToVBStr(sHPInt.PicbSubj_3)
                        tmpInt.PicbSubj(3) = HPStrToVBStr(sHPInt.PicbSubj_4)
                        tmpInt.PicbSubj(4) = HPStrToVBStr(sHPInt.PicbSubj_5)
                        tmpInt.PicbSubj(5) = HPStrToVBStr(sHPInt.PicbSubj_6)
                        tmpInt.PicbSubj(6) = HPStrToVBStr(sHPInt.PicbSubj_7)
                        tmpInt.PicbSubj(7) = HPStrToVBStr(sHPInt.PicbSubj_8)
                        tmpInt.PicbSubj(8) = HPStrToVBStr(sHPInt.PicbSubj_9)
                        tmpInt.PicbSubj(9) = HPStrToVBStr(sHPInt.PicbSubj_10)
                        tmpInt.PicbSubj(10) = HPStrToVBStr(sHPInt.PicbSubj_11)
                        tmpInt.PicbSubj(11) = HPStrToVBStr(sHPInt.PicbSubj_12)
                        tmpInt.PicbSubj(12) = HPStrToVBStr(sHPInt.PicbSubj_13)
                        tmpInt.PicbSubj(13) = HPStrToVBStr(sHPInt.PicbSubj_14)
                        tmpInt.PicbSubj(14) = HPStrToVBStr(sHPInt.PicbSubj_15)
                        tmpInt.PicbSubj(15) = HPStrToVBStr(sHPInt.PicbSubj_16)
                        tmpInt.PicbSubj(16) = HPStrToVBStr(sHPInt.PicbSubj_17)
                        tmpInt.PicbSubj(17) = HPStrToVBStr(sHPInt.PicbSubj_18)
                        tmpInt.PicbSubj(18) = HPStrToVBStr(sHPInt.PicbSubj_19)
                        tmpInt.PicbSubj(19) = HPStrToVBStr(sHPInt.PicbSubj_20)
                        tmpInt.PicbRetAdj = COMP3ToVar(sHPInt.PicbRetAdj, 1, 6)
                        ' The two rule slots go through HPUnsignedNumToVar rather than a COMP
                        ' helper. The paired option and amount arrays that follow use the same
                        ' mapping, with _1 going to index 0 and _2 going to index 1.
                        tmpInt.PicbRetRule(0) = HPUnsignedNumToVar(sHPInt.PicbRetRule_1, 0)
                        tmpInt.PicbRetRule(1) = HPUnsignedNumToVar(sHPInt.PicbRetRule_2, 0)
                        tmpInt.PicbRetOpt(0) = HPStrToVBStr(sHPInt.PicbRetOpt_1)
                        tmpInt.PicbRetOpt(1) = HPStrToVBStr(sHPInt.PicbRetOpt_2)
                        tmpInt.PicbRetSGross(0) = COMP3ToVar(sHPInt.PicbRetSGross_1, 5, 2)
                        tmpInt.PicbRetSGross(1) = COMP3ToVar(sHPInt.PicbRetSGross_2, 5, 2)
                        tmpInt.PicbRetSPaid(0) = COMP3ToVar(sHPInt.PicbRetSPaid_1, 5, 2)
                        tmpInt.PicbRetSPaid(1) = COMP3ToVar(sHPInt.PicbRetSPaid_2, 5, 2)
                        tmpInt.PicbRetSTs(0) = COMP3ToVar(sHPInt.PicbRetSTs_1, 5, 2)
                        tmpInt.PicbRetSTs(1) = COMP3ToVar(sHPInt.PicbRetSTs_2, 5, 2)
                        tmpInt.PicbRetSEmpr(0) = COMP3ToVar(sHPInt.PicbRetSEmpr_1, 5, 2)
                        tmpInt.PicbRetSEmpr(1) = COMP3ToVar(sHPInt.PicbRetSEmpr_2, 5, 2)
                        tmpInt.PicbRetroSGross(0) = COMP3ToVar(sHPInt.PicbRetroSGross_1, 5, 2)
                        tmpInt.PicbRetroSGross(1) = COMP3ToVar(sHPInt.PicbRetroSGross_2, 5, 2)
                        tmpInt.PicbRetroSPaid(0) = COMP3ToVar(sHPInt.PicbRetroSPaid_1, 5, 2)
                        tmpInt.PicbRetroSPaid(1) = COMP3ToVar(sHPInt.PicbRetroSPaid_2, 5, 2)
                        tmpInt.PicbUnmodSGross(0) = COMP3ToVar(sHPInt.PicbUnmodSGross_1, 5, 2)
                        tmpInt.PicbUnmodSGross(1) = COMP3ToVar(sHPInt.PicbUnmodSGross_2, 5, 2)
                        tmpInt.PicbUnmodSPaid(0) = COMP3ToVar(sHPInt.PicbUnmodSPaid_1, 5, 2)
                        tmpInt.PicbUnmodSPaid(1) = COMP3ToVar(sHPInt.PicbUnmodSPaid_2, 5, 2)
                        tmpInt.PicbBalOfContract = HPStrToVBStr(sHPInt.PicbBalOfContract)
                        tmpInt.PicbRfu1 = HPStrToVBStr(sHPInt.PicbRfu1)
                        tmpInt.PicbPosSeqNo = HPStrToVBStr(sHPInt.PicbPosSeqNo)
                        tmpInt.PicbJobCodePcf = HPStrToVBStr(sHPInt.PicbJobCodePcf)
                        tmpInt.PicbPayBaseOver = HPStrToVBStr(sHPInt.PicbPayBaseOver)
                        tmpInt.PicbRetBaseOver = HPStrToVBStr(sHPInt.PicbRetBaseOver)
                        tmpInt.PicbRateHr = COMP3ToVar(sHPInt.PicbRateHr, 5, 2)
                        tmpInt.PicbRateDa = COMP3ToVar(sHPInt.PicbRateDa, 5, 2)
                        tmpInt.PicbSched = HPStrToVBStr(sHPInt.PicbSched)
                        tmpInt.PicbRange = HPStrToVBStr(sHPInt.PicbRange)
                        tmpInt.PicbStep = HPStrToVBStr(sHPInt.PicbStep)
                        ' PicbDaysYear, PicbHoursDay and PicbMonthsYear pass 2 to COMPToVar, while
                        ' PicbMaxSubj and PicbAuditTime pass 0. The second argument is set per
                        ' field and must be kept when a line is edited.
                        tmpInt.PicbDaysYear = COMPToVar(sHPInt.PicbDaysYear, 2)
                        tmpInt.PicbHoursDay = COMPToVar(sHPInt.PicbHoursDay, 2)
                        tmpInt.PicbMonthsYear = COMPToVar(sHPInt.PicbMonthsYear, 2)
                        tmpInt.PicbFte = COMP3ToVar(sHPInt.PicbFte, 3, 4)
                        tmpInt.PicbWorkCalendar = HPStrToVBStr(sHPInt.PicbWorkCalendar)
                        tmpInt.PicbWorkLocation = HPStrToVBStr(sHPInt.PicbWorkLocation)
                        tmpInt.PicbBuNo = HPStrToVBStr(sHPInt.PicbBuNo)
                        tmpInt.PicbClass = HPStrToVBStr(sHPInt.PicbClass)
                        tmpInt.PicbLinkage = HPStrToVBStr(sHPInt.PicbLinkage)
                        tmpInt.PicbDateStartPcf = COMPToVBDate(sHPInt.PicbDateStartPcf)
                        tmpInt.PicbDateEndPcf = COMPToVBDate(sHPInt.PicbDateEndPcf)
                        tmpInt.PicbBasePay = COMP3ToVar(sHPInt.PicbBasePay, 5, 2)
                        tmpInt.PicbBaseRet = COMP3ToVar(sHPInt.PicbBaseRet, 5, 2)
                        tmpInt.PicbPayBonus = COMP3ToVar(sHPInt.PicbPayBonus, 5, 2)
                        tmpInt.PicbRetBonus = COMP3ToVar(sHPInt.PicbRetBonus, 5, 2)
                        ' PicbFteCode has eight slots (indexes 0 to 7), while PicbBonusCode,
                        ' PicbBonusPay and PicbBonusRet below have ten each (0 to 9). The number
                        ' of lines must match the numbered raw fields, and the array sizes set by
                        ' the constructor must cover them.
                        tmpInt.PicbFteCode(0) = HPStrToVBStr(sHPInt.PicbFteCode_1)
                        tmpInt.PicbFteCode(1) = HPStrToVBStr(sHPInt.PicbFteCode_2)
                        tmpInt.PicbFteCode(2) = HPStrToVBStr(sHPInt.PicbFteCode_3)
                        tmpInt.PicbFteCode(3) = HPStrToVBStr(sHPInt.PicbFteCode_4)
                        tmpInt.PicbFteCode(4) = HPStrToVBStr(sHPInt.PicbFteCode_5)
                        tmpInt.PicbFteCode(5) = HPStrToVBStr(sHPInt.PicbFteCode_6)
                        tmpInt.PicbFteCode(6) = HPStrToVBStr(sHPInt.PicbFteCode_7)
                        tmpInt.PicbFteCode(7) = HPStrToVBStr(sHPInt.PicbFteCode_8)
                        tmpInt.PicbPayBonusPercent = COMP3ToVar(sHPInt.PicbPayBonusPercent, 3, 4)
                        tmpInt.PicbPayBonusPctAmt = COMP3ToVar(sHPInt.PicbPayBonusPctAmt, 5, 2)
                        tmpInt.PicbRetBonusPctAmt = COMP3ToVar(sHPInt.PicbRetBonusPctAmt, 5, 2)
                        tmpInt.PicbBonusCode(0) = HPStrToVBStr(sHPInt.PicbBonusCode_1)
                        tmpInt.PicbBonusCode(1) = HPStrToVBStr(sHPInt.PicbBonusCode_2)
                        tmpInt.PicbBonusCode(2) = HPStrToVBStr(sHPInt.PicbBonusCode_3)
                        tmpInt.PicbBonusCode(3) = HPStrToVBStr(sHPInt.PicbBonusCode_4)
                        tmpInt.PicbBonusCode(4) = HPStrToVBStr(sHPInt.PicbBonusCode_5)
                        tmpInt.PicbBonusCode(5) = HPStrToVBStr(sHPInt.PicbBonusCode_6)
                        tmpInt.PicbBonusCode(6) = HPStrToVBStr(sHPInt.PicbBonusCode_7)
                        tmpInt.PicbBonusCode(7) = HPStrToVBStr(sHPInt.PicbBonusCode_8)
                        tmpInt.PicbBonusCode(8) = HPStrToVBStr(sHPInt.PicbBonusCode_9)
                        tmpInt.PicbBonusCode(9) = HPStrToVBStr(sHPInt.PicbBonusCode_10)
                        tmpInt.PicbBonusPay(0) = COMP3ToVar(sHPInt.PicbBonusPay_1, 5, 2)
                        tmpInt.PicbBonusPay(1) = COMP3ToVar(sHPInt.PicbBonusPay_2, 5, 2)
                        tmpInt.PicbBonusPay(2) = COMP3ToVar(sHPInt.PicbBonusPay_3, 5, 2)
                        tmpInt.PicbBonusPay(3) = COMP3ToVar(sHPInt.PicbBonusPay_4, 5, 2)
                        tmpInt.PicbBonusPay(4) = COMP3ToVar(sHPInt.PicbBonusPay_5, 5, 2)
                        tmpInt.PicbBonusPay(5) = COMP3ToVar(sHPInt.PicbBonusPay_6, 5, 2)
                        tmpInt.PicbBonusPay(6) = COMP3ToVar(sHPInt.PicbBonusPay_7, 5, 2)
                        tmpInt.PicbBonusPay(7) = COMP3ToVar(sHPInt.PicbBonusPay_8, 5, 2)
                        tmpInt.PicbBonusPay(8) = COMP3ToVar(sHPInt.PicbBonusPay_9, 5, 2)
                        tmpInt.PicbBonusPay(9) = COMP3ToVar(sHPInt.PicbBonusPay_10, 5, 2)
                        tmpInt.PicbBonusRet(0) = COMP3ToVar(sHPInt.PicbBonusRet_1, 5, 2)
                        tmpInt.PicbBonusRet(1) = COMP3ToVar(sHPInt.PicbBonusRet_2, 5, 2)
                        tmpInt.PicbBonusRet(2) = COMP3ToVar(sHPInt.PicbBonusRet_3, 5, 2)
                        tmpInt.PicbBonusRet(3) = COMP3ToVar(sHPInt.PicbBonusRet_4, 5, 2)
                        tmpInt.PicbBonusRet(4) = COMP3ToVar(sHPInt.PicbBonusRet_5, 5, 2)
                        tmpInt.PicbBonusRet(5) = COMP3ToVar(sHPInt.PicbBonusRet_6, 5, 2)
                        tmpInt.PicbBonusRet(6) = COMP3ToVar(sHPInt.PicbBonusRet_7, 5, 2)
                        tmpInt.PicbBonusRet(7) = COMP3ToVar(sHPInt.PicbBonusRet_8, 5, 2)
                        tmpInt.PicbBonusRet(8) = COMP3ToVar(sHPInt.PicbBonusRet_9, 5, 2)
                        tmpInt.PicbBonusRet(9) = COMP3ToVar(sHPInt.PicbBonusRet_10, 5, 2)
                        tmpInt.PicbAuditId = HPStrToVBStr(sHPInt.PicbAuditId)
                        ' The audit date goes through the date helper, but the audit time is read
                        ' with COMPToVar and a second argument of 0. The time therefore stays a
                        ' separate number and is not merged into PicbAuditDate.
                        tmpInt.PicbAuditDate = COMPToVBDate(sHPInt.PicbAuditDate)
                        tmpInt.PicbAuditTime = COMPToVar(sHPInt.PicbAuditTime, 0)
                        ' Return appears only in the Case Else branch, and the QDBI branch leaves
                        ' by its throw. Because every exception is rethrown, no path hands back a
                        ' partly filled value.
                        Return tmpInt
                End Select
            Catch ex As System.Exception
                ' MsgBox shows a modal message box before the rethrow, so a failing call waits
                ' until a user dismisses it. The text joins the caught exception's message and its
                ' stack trace.
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>XPI_D_BELRERA_RET_PCB.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                ' The new exception carries the same text but no InnerException, so only the
                ' embedded message and stack trace of the original remain. In the QDBI case the
                ' text nests the "not yet supported" message with the format name exactly as it
                ' was passed.
                Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>XPI_D_BELRERA_RET_PCB.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
            End Try
        End Function

        ''' <summary>
        ''' The obj argument is ignored. The text comes from AsString on the instance this method is
        ''' called on, with DataFormatString passed through unchanged.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As LorroZo.TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Forwards to FromString on this instance, so the same format rules, message box and
        ''' wrapped exception apply. The returned structure is boxed into the interface type, so
        ''' changes made through that reference do not reach any other copy of the value.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As LorroZo.TELTANORNetBase.IMasterfileRetriever Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function
    End Structure
End Class
