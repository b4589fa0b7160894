' Serializes one D_PAY_PAYMENT record into a fixed-layout string in one of two interface formats,
' chosen by the format argument passed to AsString. Each member of the structure is converted by a
' QSSHPNET helper and stored into a matching member of either sQDBIInt or sHPInt. That interface
' structure's own AsString then produces the returned text. String members are first brought to a
' fixed width, with Nothing replaced by spaces, so each string helper receives at least the
' declared number of characters. Any conversion failure is shown in a message box and then raised
' again as an ApplicationException.
Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY


    Partial Public Structure D_PAY_PAYMENT
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Besides the format argument, the only inputs are the structure's own members. The return
        ''' value is whatever the selected interface structure's AsString yields once all of its
        ''' members have been assigned.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.AsString
            Dim ModifiedDataFormatString As String
            ' Trimming and upper-casing make the comparison ignore case and surrounding blanks, so
            ' " qdbi " and "Qdbi" both select the QDBI layout.
            ModifiedDataFormatString = Trim(UCase(DataFormatString))

            ' Only the text QDBI, after normalization, takes this branch. Any other value,
            ' including an empty or null argument, falls through to the sHPInt layout below, so an
            ' unrecognised format name produces the second layout rather than an error.
            If ModifiedDataFormatString = "QDBI" Then

                ' The whole assembly sits in one Try, so the first helper that throws abandons the
                ' remaining members and no string is returned. Members already assigned to
                ' sQDBIInt keep the values written before the failure.
                Try
                    ' With sQDBIInt assigns into that variable in place, so after the call it
                    ' still holds the values built from this record. A later call overwrites them.
                    With sQDBIInt
                        ' Each string member is checked for Nothing before PadRight, because
                        ' calling PadRight on Nothing would throw. The Else branch supplies an
                        ' all-space value of the same width instead.
                        If PppDiSsn IsNot Nothing Then
                            ' This layout makes the member three characters wide through
                            ' InflateString with a "0" argument, while the second layout uses two
                            ' characters through VBStrToHPStr. PadRight only lengthens a value:
                            ' "7" becomes "7  ", but a four-character value is passed at full
                            ' length, and the helper decides what happens to the excess.
                            .PppDiSsn = QSSHPNET.InflateString(PppDiSsn.PadRight(3), 3, "0", False)
                        Else
                            .PppDiSsn = QSSHPNET.InflateString(Space(3), 3, "0", False)
                        End If
                        ' Numeric members get no Nothing check. The value goes straight to the
                        ' helper with a digit count and a decimal count, so a null or
                        ' unconvertible value is handled by, or raised from, the helper and then
                        ' caught below.
                        .PppSsn = QSSHPNET.VarToHPUnsignedNum(PppSsn, 9, 0)
                        If PppYrNo IsNot Nothing Then
                            ' The year is padded to four characters and converted by a
                            ' year-specific helper with a "XXXX" argument, whereas the second
                            ' layout stores only two characters as plain text. For example, "2"
                            ' becomes "2   " before conversion here.
                            .PppYrNo = QSSHPNET.VBStrToQDBIYear(PppYrNo.PadRight(4), "XXXX")
                        Else
                            .PppYrNo = QSSHPNET.VBStrToQDBIYear(Space(4), "XXXX")
                        End If
                        ' Dates in this layout go through VBDateToHPUnsignedNum. The same three
                        ' date members (audit, begin and end) use VBDateToCOMP in the other
                        ' layout.
                        .PppAuditDate = QSSHPNET.VBDateToHPUnsignedNum(PppAuditDate)
                        ' Audit time, contract number and contract event use the unsigned-number
                        ' helper here but the COMP helper in the other layout. The digit and
                        ' decimal counts are the same in both layouts.
                        .PppAuditTime = QSSHPNET.VarToHPUnsignedNum(PppAuditTime, 8, 0)
                        If PppAuditId IsNot Nothing Then
                            ' The audit id is eight characters wide here and four in the second
                            ' layout, so "AB12" becomes "AB12    " here but stays "AB12" there.
                            .PppAuditId = QSSHPNET.VBStrToHPStr(PppAuditId.PadRight(8), 8)
                        Else
                            .PppAuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        .PppPosition = QSSHPNET.VarToHPUnsignedNum(PppPosition, 6, 0)
                        If PppContractType IsNot Nothing Then
                            .PppContractType = QSSHPNET.VBStrToHPStr(PppContractType.PadRight(2), 2)
                        Else
                            .PppContractType = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        .PppContractNum = QSSHPNET.VarToHPUnsignedNum(PppContractNum, 4, 0)
                        .PppContractEvent = QSSHPNET.VarToHPUnsignedNum(PppContractEvent, 4, 0)
                        .PppSeqNo = QSSHPNET.VarToHPUnsignedNum(PppSeqNo, 2, 0)
                        ' Signed amounts use VarToQDBISignedNum here and VarToCOMP3 in the other
                        ' layout. The digit and decimal pair, (5, 2) for rate and units, is
                        ' identical in both, so keeping the layouts aligned means editing the pair
                        ' in both branches.
                        .PppRate = QSSHPNET.VarToQDBISignedNum(PppRate, 5, 2)
                        .PppUnits = QSSHPNET.VarToQDBISignedNum(PppUnits, 5, 2)
                        ' The one-character code members all follow the same pattern. Nothing
                        ' becomes a single space, and any other value is padded to at least one
                        ' character, so an empty string also becomes " ".
                        If PppRateType IsNot Nothing Then
                            .PppRateType = QSSHPNET.VBStrToHPStr(PppRateType.PadRight(1), 1)
                        Else
                            .PppRateType = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If PppUnitType IsNot Nothing Then
                            .PppUnitType = QSSHPNET.VBStrToHPStr(PppUnitType.PadRight(1), 1)
                        Else
                            .PppUnitType = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If PppPayType IsNot Nothing Then
                            .PppPayType = QSSHPNET.VBStrToHPStr(PppPayType.PadRight(4), 4)
                        Else
                            .PppPayType = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If
                        If PppStaDedProfile IsNot Nothing Then
                            .PppStaDedProfile = QSSHPNET.VBStrToHPStr(PppStaDedProfile.PadRight(6), 6)
                        Else
                            .PppStaDedProfile = QSSHPNET.VBStrToHPStr(Space(6), 6)
                        End If
                        If PppPaySchedule IsNot Nothing Then
                            .PppPaySchedule = QSSHPNET.VBStrToHPStr(PppPaySchedule.PadRight(6), 6)
                        Else
                            .PppPaySchedule = QSSHPNET.VBStrToHPStr(Space(6), 6)
                        End If
                        If PppPayrollBeg IsNot Nothing Then
                            .PppPayrollBeg = QSSHPNET.VBStrToHPStr(PppPayrollBeg.PadRight(2), 2)
                        Else
                            .PppPayrollBeg = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If PppPayrollEnd IsNot Nothing Then
                            .PppPayrollEnd = QSSHPNET.VBStrToHPStr(PppPayrollEnd.PadRight(2), 2)
                        Else
                            .PppPayrollEnd = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        ' The larger amount members (retirement base, contract pay and contract
                        ' adjustment) pass (9, 2) instead of (5, 2), in both layouts.
                        .PppRetBase = QSSHPNET.VarToQDBISignedNum(PppRetBase, 9, 2)
                        If PppRetCodes IsNot Nothing Then
                            .PppRetCodes = QSSHPNET.VBStrToHPStr(PppRetCodes.PadRight(8), 8)
                        Else
                            .PppRetCodes = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        ' Begin and end dates have no Nothing check. Whatever they hold is handed
                        ' to the date helper unchanged.
                        .PppDateBegin = QSSHPNET.VBDateToHPUnsignedNum(PppDateBegin)
                        .PppDateEnd = QSSHPNET.VBDateToHPUnsignedNum(PppDateEnd)
                        .PppContractPay = QSSHPNET.VarToQDBISignedNum(PppContractPay, 9, 2)
                        ' This member uses the unsigned-number helper with (2, 0) in both layouts,
                        ' unlike contract number and event, which switch helpers between layouts.
                        .PppControlCtrl = QSSHPNET.VarToHPUnsignedNum(PppControlCtrl, 2, 0)
                        .PppContractAdj = QSSHPNET.VarToQDBISignedNum(PppContractAdj, 9, 2)
                        If PppWorkSched IsNot Nothing Then
                            .PppWorkSched = QSSHPNET.VBStrToHPStr(PppWorkSched.PadRight(4), 4)
                        Else
                            .PppWorkSched = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If
                        If PppUserField IsNot Nothing Then
                            .PppUserField = QSSHPNET.VBStrToHPStr(PppUserField.PadRight(6), 6)
                        Else
                            .PppUserField = QSSHPNET.VBStrToHPStr(Space(6), 6)
                        End If
                        ' Both overtime rates use (5, 2), matching rate and units above.
                        .PppOvertimeRate1 = QSSHPNET.VarToQDBISignedNum(PppOvertimeRate1, 5, 2)
                        .PppOvertimeRate2 = QSSHPNET.VarToQDBISignedNum(PppOvertimeRate2, 5, 2)
                        If PppActive IsNot Nothing Then
                            .PppActive = QSSHPNET.VBStrToHPStr(PppActive.PadRight(1), 1)
                        Else
                            .PppActive = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If PppDisposition IsNot Nothing Then
                            .PppDisposition = QSSHPNET.VBStrToHPStr(PppDisposition.PadRight(1), 1)
                        Else
                            .PppDisposition = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If PppSui IsNot Nothing Then
                            .PppSui = QSSHPNET.VBStrToHPStr(PppSui.PadRight(1), 1)
                        Else
                            .PppSui = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If PppBen IsNot Nothing Then
                            .PppBen = QSSHPNET.VBStrToHPStr(PppBen.PadRight(1), 1)
                        Else
                            .PppBen = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If PppFicaGroup IsNot Nothing Then
                            .PppFicaGroup = QSSHPNET.VBStrToHPStr(PppFicaGroup.PadRight(1), 1)
                        Else
                            .PppFicaGroup = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If PppPosFlag IsNot Nothing Then
                            .PppPosFlag = QSSHPNET.VBStrToHPStr(PppPosFlag.PadRight(1), 1)
                        Else
                            .PppPosFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If PppOvertimeType IsNot Nothing Then
                            .PppOvertimeType = QSSHPNET.VBStrToHPStr(PppOvertimeType.PadRight(1), 1)
                        Else
                            .PppOvertimeType = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If PppPU IsNot Nothing Then
                            .PppPU = QSSHPNET.VBStrToHPStr(PppPU.PadRight(1), 1)
                        Else
                            .PppPU = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If PppSource IsNot Nothing Then
                            .PppSource = QSSHPNET.VBStrToHPStr(PppSource.PadRight(1), 1)
                        Else
                            .PppSource = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If PppCopied IsNot Nothing Then
                            .PppCopied = QSSHPNET.VBStrToHPStr(PppCopied.PadRight(1), 1)
                        Else
                            .PppCopied = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If PppRetOverAdj IsNot Nothing Then
                            .PppRetOverAdj = QSSHPNET.VBStrToHPStr(PppRetOverAdj.PadRight(1), 1)
                        Else
                            .PppRetOverAdj = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If PppPppcalcOverride IsNot Nothing Then
                            .PppPppcalcOverride = QSSHPNET.VBStrToHPStr(PppPppcalcOverride.PadRight(1), 1)
                        Else
                            .PppPppcalcOverride = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        ' PppMf is the only eight-character member among the trailing group of
                        ' codes, and it has the same width in both layouts.
                        If PppMf IsNot Nothing Then
                            .PppMf = QSSHPNET.VBStrToHPStr(PppMf.PadRight(8), 8)
                        Else
                            .PppMf = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        ' The last three amounts use (5, 2). They are the final assignments, so
                        ' every member has been set before the interface structure is rendered.
                        .PppStateMinSalary = QSSHPNET.VarToQDBISignedNum(PppStateMinSalary, 5, 2)
                        .PppFtdAccruedAmount = QSSHPNET.VarToQDBISignedNum(PppFtdAccruedAmount, 5, 2)
                        .PppFtdEarnedAmount = QSSHPNET.VarToQDBISignedNum(PppFtdEarnedAmount, 5, 2)
                        ' The returned text comes entirely from sQDBIInt.AsString(), so the output
                        ' layout is decided by that structure, not by the order of the assignments
                        ' above.
                        AsString = sQDBIInt.AsString()

                    End With
                Catch ex As Exception
                    ' MsgBox shows a modal box with the original message and stack trace.
                    ' Execution waits until the box is closed, and only then is the exception
                    ' below raised.
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>D_PAY_PAYMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    ' Callers receive an ApplicationException whose message repeats the original
                    ' message and stack trace as text. The original exception object is not passed
                    ' along as InnerException.
                    Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>D_PAY_PAYMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            Else


                ' The second layout handles every format value other than QDBI and assigns into
                ' sHPInt, with the same try-and-rethrow handling as the first branch.
                Try
                    With sHPInt
                        If PppDiSsn IsNot Nothing Then
                            ' This member is two characters wide here, versus three in the QDBI
                            ' layout, and uses plain text conversion instead of InflateString. For
                            ' example, "7" becomes "7 ".
                            .PppDiSsn = QSSHPNET.VBStrToHPStr(PppDiSsn.PadRight(2), 2)
                        Else
                            .PppDiSsn = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        ' PppSsn0 appears only in this layout. The QDBI branch never reads it, so
                        ' its value has no effect on QDBI output.
                        .PppSsn0 = QSSHPNET.VarToHPUnsignedNum(PppSsn0, 1, 0)
                        .PppSsn = QSSHPNET.VarToHPUnsignedNum(PppSsn, 9, 0)
                        ' The year is padded to two characters and passed to the plain text helper
                        ' with width 2. A longer value is passed at full length, and VBStrToHPStr
                        ' decides how it fits the two-character width.
                        If PppYrNo IsNot Nothing Then
                            .PppYrNo = QSSHPNET.VBStrToHPStr(PppYrNo.PadRight(2), 2)
                        Else
                            .PppYrNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        ' This layout converts dates with VBDateToCOMP, where the QDBI layout uses
                        ' VBDateToHPUnsignedNum.
                        .PppAuditDate = QSSHPNET.VBDateToCOMP(PppAuditDate)
                        ' Audit time keeps the (8, 0) pair from the QDBI branch but switches to
                        ' the COMP helper.
                        .PppAuditTime = QSSHPNET.VarToCOMP(PppAuditTime, 8, 0)
                        If PppAuditId IsNot Nothing Then
                            ' Four characters here against eight in the QDBI layout, so "AB12CD"
                            ' is passed at its full six characters, while "AB" becomes "AB  ".
                            .PppAuditId = QSSHPNET.VBStrToHPStr(PppAuditId.PadRight(4), 4)
                        Else
                            .PppAuditId = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If
                        .PppPosition = QSSHPNET.VarToHPUnsignedNum(PppPosition, 6, 0)
                        If PppContractType IsNot Nothing Then
                            .PppContractType = QSSHPNET.VBStrToHPStr(PppContractType.PadRight(2), 2)
                        Else
                            .PppContractType = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        ' Contract number and event use VarToCOMP with (4, 0), where the QDBI
                        ' branch uses the unsigned-number helper with the same pair.
                        .PppContractNum = QSSHPNET.VarToCOMP(PppContractNum, 4, 0)
                        .PppContractEvent = QSSHPNET.VarToCOMP(PppContractEvent, 4, 0)
                        .PppSeqNo = QSSHPNET.VarToHPUnsignedNum(PppSeqNo, 2, 0)
                        ' Signed amounts in this layout go through VarToCOMP3 with the same digit
                        ' and decimal pairs as the QDBI branch.
                        .PppRate = QSSHPNET.VarToCOMP3(PppRate, 5, 2)
                        .PppUnits = QSSHPNET.VarToCOMP3(PppUnits, 5, 2)
                        If PppRateType IsNot Nothing Then
                            .PppRateType = QSSHPNET.VBStrToHPStr(PppRateType.PadRight(1), 1)
                        Else
                            .PppRateType = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If PppUnitType IsNot Nothing Then
                            .PppUnitType = QSSHPNET.VBStrToHPStr(PppUnitType.PadRight(1), 1)
                        Else
                            .PppUnitType = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If PppPayType IsNot Nothing Then
                            .PppPayType = QSSHPNET.VBStrToHPStr(PppPayType.PadRight(4), 4)
                        Else
                            .PppPayType = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If
                        If PppStaDedProfile IsNot Nothing Then
                            .PppStaDedProfile = QSSHPNET.VBStrToHPStr(PppStaDedProfile.PadRight(6), 6)
                        Else
                            .PppStaDedProfile = QSSHPNET.VBStrToHPStr(Space(6), 6)
                        End If
                        If PppPaySchedule IsNot Nothing Then
                            .PppPaySchedule = QSSHPNET.VBStrToHPStr(PppPaySchedule.PadRight(6), 6)
                        Else
                            .PppPaySchedule = QSSHPNET.VBStrToHPStr(Space(6), 6)
                        End If
                        If PppPayrollBeg IsNot Nothing Then
                            .PppPayrollBeg = QSSHPNET.VBStrToHPStr(PppPayrollBeg.PadRight(2), 2)
                        Else
                            .PppPayrollBeg = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If PppPayrollEnd IsNot Nothing Then
                            .PppPayrollEnd = QSSHPNET.VBStrToHPStr(PppPayrollEnd.PadRight(2), 2)
                        Else
                            .PppPayrollEnd = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        ' The retirement base keeps the wider (9, 2) pair, as in the QDBI branch.
                        .PppRetBase = QSSHPNET.VarToCOMP3(PppRetBase, 9, 2)
                        If PppRetCodes IsNot Nothing Then
                            .PppRetCodes = QSSHPNET.VBStrToHPStr(PppRetCodes.PadRight(8), 8)
                        Else
                            .PppRetCodes = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        ' Begin and end dates are passed to VBDateToCOMP without a Nothing check,
                        ' as in the first branch.
                        .PppDateBegin = QSSHPNET.VBDateToCOMP(PppDateBegin)
                        .PppDateEnd = QSSHPNET.VBDateToCOMP(PppDateEnd)
                        .PppContractPay = QSSHPNET.VarToCOMP3(PppContractPay, 9, 2)
                        .PppControlCtrl = QSSHPNET.VarToHPUnsignedNum(PppControlCtrl, 2, 0)
                        .PppContractAdj = QSSHPNET.VarToCOMP3(PppContractAdj, 9, 2)
                        If PppWorkSched IsNot Nothing Then
                            .PppWorkSched = QSSHPNET.VBStrToHPStr(PppWorkSched.PadRight(4), 4)
                        Else
                            .PppWorkSched = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If
                        If PppUserField IsNot Nothing Then
                            .PppUserField = QSSHPNET.VBStrToHPStr(PppUserField.PadRight(6), 6)
                        Else
                            .PppUserField = QSSHPNET.VBStrToHPStr(Space(6), 6)
                        End If
                        ' The overtime rates mirror the QDBI branch's (5, 2) but use VarToCOMP3.
                        .PppOvertimeRate1 = QSSHPNET.VarToCOMP3(PppOvertimeRate1, 5, 2)
                        .PppOvertimeRate2 = QSSHPNET.VarToCOMP3(PppOvertimeRate2, 5, 2)
                        If PppActive IsNot Nothing Then
                            .PppActive = QSSHPNET.VBStrToHPStr(PppActive.PadRight(1), 1)
                        Else
                            .PppActive = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If PppDisposition IsNot Nothing Then
                            .PppDisposition = QSSHPNET.VBStrToHPStr(PppDisposition.PadRight(1), 1)
                        Else
                            .PppDisposition = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If PppSui IsNot Nothing Then
                            .PppSui = QSSHPNET.VBStrToHPStr(PppSui.PadRight(1), 1)
                        Else
                            .PppSui = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If PppBen IsNot Nothing Then
                            .PppBen = QSSHPNET.VBStrToHPStr(PppBen.PadRight(1), 1)
                        Else
                            .PppBen = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If PppFicaGroup IsNot Nothing Then
                            .PppFicaGroup = QSSHPNET.VBStrToHPStr(PppFicaGroup.PadRight(1), 1)
                        Else
                            .PppFicaGroup = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If PppPosFlag IsNot Nothing Then
                            .PppPosFlag = QSSHPNET.VBStrToHPStr(PppPosFlag.PadRight(1), 1)
                        Else
                            .PppPosFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If PppOvertimeType IsNot Nothing Then
                            .PppOvertimeType = QSSHPNET.VBStrToHPStr(PppOvertimeType.PadRight(1), 1)
                        Else
                            .PppOvertimeType = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If PppPU IsNot Nothing Then
                            .PppPU = QSSHPNET.VBStrToHPStr(PppPU.PadRight(1), 1)
                        Else
                            .PppPU = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If PppSource IsNot Nothing Then
                            .PppSource = QSSHPNET.VBStrToHPStr(PppSource.PadRight(1), 1)
                        Else
                            .PppSource = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If PppCopied IsNot Nothing Then
                            .PppCopied = QSSHPNET.VBStrToHPStr(PppCopied.PadRight(1), 1)
                        Else
                            .PppCopied = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If PppRetOverAdj IsNot Nothing Then
                            .PppRetOverAdj = QSSHPNET.VBStrToHPStr(PppRetOverAdj.PadRight(1), 1)
                        Else
                            .PppRetOverAdj = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If PppPppcalcOverride IsNot Nothing Then
                            .PppPppcalcOverride = QSSHPNET.VBStrToHPStr(PppPppcalcOverride.PadRight(1), 1)
                        Else
                            .PppPppcalcOverride = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If PppMf IsNot Nothing Then
                            .PppMf = QSSHPNET.VBStrToHPStr(PppMf.PadRight(8), 8)
                        Else
                            .PppMf = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        ' These are the last assignments in this layout, so sHPInt is fully
                        ' populated before it is rendered below.
                        .PppStateMinSalary = QSSHPNET.VarToCOMP3(PppStateMinSalary, 5, 2)
                        .PppFtdAccruedAmount = QSSHPNET.VarToCOMP3(PppFtdAccruedAmount, 5, 2)
                        .PppFtdEarnedAmount = QSSHPNET.VarToCOMP3(PppFtdEarnedAmount, 5, 2)
                        ' The returned text comes from sHPInt.AsString(), so the output layout is
                        ' decided by that structure rather than by the assignment order above.
                        AsString = sHPInt.AsString()

                    End With
                Catch ex As Exception
                    ' The same modal message box as the QDBI branch is shown here, and it blocks
                    ' until it is closed before the rethrow.
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>D_PAY_PAYMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    ' The message text is identical in both branches, so the exception alone does
                    ' not reveal which layout was being built when the failure occurred.
                    Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>D_PAY_PAYMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End If

        End Function
    End Structure
End Class
