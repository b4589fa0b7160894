' Converts one PCBREC value into a string in one of two layouts, picked by a format code. For the
' code "QDBI" (case and surrounding blanks ignored), every field of the structure is converted by
' a QSSHPNET helper and stored in the matching member of sQDBIInt. The result is then
' sQDBIInt.AsString. For any other code, only PcbDiNo is copied into sHPInt and sHPInt.AsString is
' returned. String fields are padded to a fixed width with blanks standing in for Nothing, numbers
' go through signed or unsigned helpers with per-field size arguments, and dates go through a date
' helper. A failure in either branch is shown in a message box and rethrown as an
' ApplicationException.
Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY

    Partial Public Structure PCBREC
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever
        ''' <summary>
        ''' Implements IMasterfileRetriever.AsString, so callers reach this method through that
        ''' interface. Its only input is the format code; all the data comes from the structure's
        ''' own fields.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString

            ' The result starts empty and is set only on success. Both Catch blocks rethrow, so
            ' the empty value is never actually returned.
            Dim sTemp As String = ""

            ' The code is upper-cased and trimmed before it is compared, so " qdbi " selects the
            ' QDBI branch just as "QDBI" does. A Nothing or empty code falls through to the other
            ' branch, because VB string equality treats Nothing as an empty string.
            Dim sDataFormatString As String = Trim(UCase(DataFormatString))
            If sDataFormatString = "QDBI" Then
                Try
                    ' Option Strict is Off, so the assignments in this block accept implicit
                    ' narrowing conversions from the helper results into sQDBIInt members. A type
                    ' mismatch therefore shows up at run time inside this Try, not at compile
                    ' time.
                    With sQDBIInt
                        ' PcbDiNo is the only field that goes through InflateString, with width 3
                        ' and fill character "0". The HP branch below converts the same field with
                        ' VarToHPUnsignedNum and width 2 instead, so the two layouts do not share
                        ' this conversion.
                        .PcbDiNo = QSSHPNET.InflateString(PcbDiNo, 3, "0", False)
                        ' Unsigned numeric fields pass two size numbers after the value, here 9
                        ' and 0. Each field has its own pair, and changing a pair changes what is
                        ' stored in the matching sQDBIInt member.
                        .PcbSsn = QSSHPNET.VarToHPUnsignedNum(PcbSsn, 9, 0)
                        .PcbRecNumber = QSSHPNET.VarToHPUnsignedNum(PcbRecNumber, 9, 0)
                        ' This Nothing check repeats for every string field. A Nothing field is
                        ' replaced by blanks of the field's width rather than passed on, so
                        ' PadRight is never called on Nothing. Removing a check would raise a
                        ' NullReferenceException, which the Catch would then turn into an
                        ' ApplicationException.
                        If Not PcbRecType Is Nothing Then
                            ' PadRight widens short values but never cuts long ones. For example,
                            ' "A" becomes "A " before the call, while "ABC" is passed to
                            ' VBStrToHPStr unchanged as three characters, with width 2 as the
                            ' separate argument.
                            .PcbRecType = QSSHPNET.VBStrToHPStr(PcbRecType.PadRight(2), 2)
                        Else
                            ' For a Nothing PcbRecType, Space(2) supplies "  ". This gives the
                            ' same result as padding an empty string to two characters.
                            .PcbRecType = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        ' Count-like fields use VarToHPUnsignedNum, while rates, units and money
                        ' amounts further down use VarToQDBISignedNum. Keep each field on its
                        ' current helper when editing, because the two helpers are separate
                        ' conversions.
                        .PcbCRecCnt = QSSHPNET.VarToHPUnsignedNum(PcbCRecCnt, 4, 0)
                        If Not PcbVersion Is Nothing Then
                            .PcbVersion = QSSHPNET.VBStrToHPStr(PcbVersion.PadRight(1), 1)
                        Else
                            .PcbVersion = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        ' Unsigned widths vary by field: 6 for PcbPosition, 4 for the contract
                        ' number and event, 2 for PcbSeqNo.
                        .PcbPosition = QSSHPNET.VarToHPUnsignedNum(PcbPosition, 6, 0)
                        If Not PcbContractType Is Nothing Then
                            .PcbContractType = QSSHPNET.VBStrToHPStr(PcbContractType.PadRight(2), 2)
                        Else
                            .PcbContractType = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        .PcbContractNum = QSSHPNET.VarToHPUnsignedNum(PcbContractNum, 4, 0)
                        .PcbContractEvent = QSSHPNET.VarToHPUnsignedNum(PcbContractEvent, 4, 0)
                        .PcbSeqNo = QSSHPNET.VarToHPUnsignedNum(PcbSeqNo, 2, 0)
                        ' Signed fields also take two size numbers. PcbRate and PcbUnits both use
                        ' 5 and 2, and the larger amounts such as PcbRetBase and PcbContractPay
                        ' use 9 and 2.
                        .PcbRate = QSSHPNET.VarToQDBISignedNum(PcbRate, 5, 2)
                        .PcbUnits = QSSHPNET.VarToQDBISignedNum(PcbUnits, 5, 2)
                        If Not PcbRateType Is Nothing Then
                            .PcbRateType = QSSHPNET.VBStrToHPStr(PcbRateType.PadRight(1), 1)
                        Else
                            .PcbRateType = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not PcbUnitType Is Nothing Then
                            .PcbUnitType = QSSHPNET.VBStrToHPStr(PcbUnitType.PadRight(1), 1)
                        Else
                            .PcbUnitType = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not PcbPayType Is Nothing Then
                            ' PcbPayType is one of the wider text fields at four characters.
                            ' PcbStaDedProfile and PcbPaySchedule below use six.
                            .PcbPayType = QSSHPNET.VBStrToHPStr(PcbPayType.PadRight(4), 4)
                        Else
                            .PcbPayType = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If
                        If Not PcbStaDedProfile Is Nothing Then
                            .PcbStaDedProfile = QSSHPNET.VBStrToHPStr(PcbStaDedProfile.PadRight(6), 6)
                        Else
                            .PcbStaDedProfile = QSSHPNET.VBStrToHPStr(Space(6), 6)
                        End If
                        If Not PcbPaySchedule Is Nothing Then
                            .PcbPaySchedule = QSSHPNET.VBStrToHPStr(PcbPaySchedule.PadRight(6), 6)
                        Else
                            .PcbPaySchedule = QSSHPNET.VBStrToHPStr(Space(6), 6)
                        End If
                        If Not PcbPayrollBeg Is Nothing Then
                            .PcbPayrollBeg = QSSHPNET.VBStrToHPStr(PcbPayrollBeg.PadRight(2), 2)
                        Else
                            .PcbPayrollBeg = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not PcbPayrollEnd Is Nothing Then
                            .PcbPayrollEnd = QSSHPNET.VBStrToHPStr(PcbPayrollEnd.PadRight(2), 2)
                        Else
                            .PcbPayrollEnd = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        .PcbRetBase = QSSHPNET.VarToQDBISignedNum(PcbRetBase, 9, 2)
                        If Not PcbRetCodes Is Nothing Then
                            .PcbRetCodes = QSSHPNET.VBStrToHPStr(PcbRetCodes.PadRight(8), 8)
                        Else
                            .PcbRetCodes = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        ' Date fields go through VBDateToHPUnsignedNum, which takes no width
                        ' arguments, unlike the other converters. The same helper is used again
                        ' for PcbAuditDate near the end.
                        .PcbDateBeginMdcy = QSSHPNET.VBDateToHPUnsignedNum(PcbDateBeginMdcy)
                        .PcbDateEndMdcy = QSSHPNET.VBDateToHPUnsignedNum(PcbDateEndMdcy)
                        .PcbContractPay = QSSHPNET.VarToQDBISignedNum(PcbContractPay, 9, 2)
                        ' PcbContractCtrl is an unsigned two-digit-width field placed between two
                        ' signed amounts, so it keeps the unsigned helper even though its
                        ' neighbours use the signed one.
                        .PcbContractCtrl = QSSHPNET.VarToHPUnsignedNum(PcbContractCtrl, 2, 0)
                        .PcbContractAdj = QSSHPNET.VarToQDBISignedNum(PcbContractAdj, 9, 2)
                        If Not PcbWorkSched Is Nothing Then
                            .PcbWorkSched = QSSHPNET.VBStrToHPStr(PcbWorkSched.PadRight(4), 4)
                        Else
                            .PcbWorkSched = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If
                        If Not PcbUserField Is Nothing Then
                            .PcbUserField = QSSHPNET.VBStrToHPStr(PcbUserField.PadRight(6), 6)
                        Else
                            .PcbUserField = QSSHPNET.VBStrToHPStr(Space(6), 6)
                        End If
                        If Not PcbActive Is Nothing Then
                            .PcbActive = QSSHPNET.VBStrToHPStr(PcbActive.PadRight(1), 1)
                        Else
                            .PcbActive = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not PcbDisposition Is Nothing Then
                            .PcbDisposition = QSSHPNET.VBStrToHPStr(PcbDisposition.PadRight(1), 1)
                        Else
                            .PcbDisposition = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not PcbSui Is Nothing Then
                            .PcbSui = QSSHPNET.VBStrToHPStr(PcbSui.PadRight(1), 1)
                        Else
                            .PcbSui = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not PcbBen Is Nothing Then
                            .PcbBen = QSSHPNET.VBStrToHPStr(PcbBen.PadRight(1), 1)
                        Else
                            .PcbBen = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not PcbFicaGroup Is Nothing Then
                            .PcbFicaGroup = QSSHPNET.VBStrToHPStr(PcbFicaGroup.PadRight(1), 1)
                        Else
                            .PcbFicaGroup = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not PcbPosFlag Is Nothing Then
                            .PcbPosFlag = QSSHPNET.VBStrToHPStr(PcbPosFlag.PadRight(1), 1)
                        Else
                            .PcbPosFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not PcbOvertimeType Is Nothing Then
                            .PcbOvertimeType = QSSHPNET.VBStrToHPStr(PcbOvertimeType.PadRight(1), 1)
                        Else
                            .PcbOvertimeType = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not PcbPU Is Nothing Then
                            .PcbPU = QSSHPNET.VBStrToHPStr(PcbPU.PadRight(1), 1)
                        Else
                            .PcbPU = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not PcbSource Is Nothing Then
                            .PcbSource = QSSHPNET.VBStrToHPStr(PcbSource.PadRight(1), 1)
                        Else
                            .PcbSource = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not PcbCopied Is Nothing Then
                            .PcbCopied = QSSHPNET.VBStrToHPStr(PcbCopied.PadRight(1), 1)
                        Else
                            .PcbCopied = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not PcbRetOverAdj Is Nothing Then
                            .PcbRetOverAdj = QSSHPNET.VBStrToHPStr(PcbRetOverAdj.PadRight(1), 1)
                        Else
                            .PcbRetOverAdj = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not PcbPppcalcOverride Is Nothing Then
                            .PcbPppcalcOverride = QSSHPNET.VBStrToHPStr(PcbPppcalcOverride.PadRight(1), 1)
                        Else
                            .PcbPppcalcOverride = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not PcbLink2PcSeq Is Nothing Then
                            .PcbLink2PcSeq = QSSHPNET.VBStrToHPStr(PcbLink2PcSeq.PadRight(1), 1)
                        Else
                            .PcbLink2PcSeq = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not PcbCapersScType Is Nothing Then
                            ' PcbCapersScType is four characters wide and PcbMf is three, while
                            ' most of the flags around them are single characters.
                            .PcbCapersScType = QSSHPNET.VBStrToHPStr(PcbCapersScType.PadRight(4), 4)
                        Else
                            .PcbCapersScType = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If
                        If Not PcbMf Is Nothing Then
                            .PcbMf = QSSHPNET.VBStrToHPStr(PcbMf.PadRight(3), 3)
                        Else
                            .PcbMf = QSSHPNET.VBStrToHPStr(Space(3), 3)
                        End If
                        ' The extended gross, adjustment amount and adjusted gross fields all use
                        ' the signed helper with 7 and 2. This is a smaller pair than the 9 and 2
                        ' used for the contract pay and adjustment amounts above.
                        .PcbExtGross = QSSHPNET.VarToQDBISignedNum(PcbExtGross, 7, 2)
                        .PcbAdjAmt = QSSHPNET.VarToQDBISignedNum(PcbAdjAmt, 7, 2)
                        .PcbAdjGross = QSSHPNET.VarToQDBISignedNum(PcbAdjGross, 7, 2)
                        If Not PcbPayCycle Is Nothing Then
                            .PcbPayCycle = QSSHPNET.VBStrToHPStr(PcbPayCycle.PadRight(2), 2)
                        Else
                            .PcbPayCycle = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not PcbPayDefer Is Nothing Then
                            .PcbPayDefer = QSSHPNET.VBStrToHPStr(PcbPayDefer.PadRight(1), 1)
                        Else
                            .PcbPayDefer = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not PcbPayClass Is Nothing Then
                            .PcbPayClass = QSSHPNET.VBStrToHPStr(PcbPayClass.PadRight(1), 1)
                        Else
                            .PcbPayClass = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not PcbPayrollNumber Is Nothing Then
                            .PcbPayrollNumber = QSSHPNET.VBStrToHPStr(PcbPayrollNumber.PadRight(2), 2)
                        Else
                            .PcbPayrollNumber = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        ' PcbNoPaid, PcbNoWork and PcbMaxSubj are unsigned, with widths 2, 2 and
                        ' 4.
                        .PcbNoPaid = QSSHPNET.VarToHPUnsignedNum(PcbNoPaid, 2, 0)
                        .PcbNoWork = QSSHPNET.VarToHPUnsignedNum(PcbNoWork, 2, 0)
                        .PcbMaxSubj = QSSHPNET.VarToHPUnsignedNum(PcbMaxSubj, 4, 0)
                        ' PcbSubj is read by index 0 through 19 into the sQDBIInt members numbered
                        ' _1 through _20, so element k goes to suffix k+1. If PcbSubj is Nothing
                        ' or has fewer than 20 elements, indexing throws, and the Catch rethrows
                        ' that error as an ApplicationException.
                        If Not PcbSubj(0) Is Nothing Then
                            .PcbSubj_1 = QSSHPNET.VBStrToHPStr(PcbSubj(0).PadRight(2), 2)
                        Else
                            .PcbSubj_1 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not PcbSubj(1) Is Nothing Then
                            .PcbSubj_2 = QSSHPNET.VBStrToHPStr(PcbSubj(1).PadRight(2), 2)
                        Else
                            .PcbSubj_2 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not PcbSubj(2) Is Nothing Then
                            .PcbSubj_3 = QSSHPNET.VBStrToHPStr(PcbSubj(2).PadRight(2), 2)
                        Else
                            .PcbSubj_3 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not PcbSubj(3) Is Nothing Then
                            .PcbSubj_4 = QSSHPNET.VBStrToHPStr(PcbSubj(3).PadRight(2), 2)
                        Else
                            .PcbSubj_4 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not PcbSubj(4) Is Nothing Then
                            .PcbSubj_5 = QSSHPNET.VBStrToHPStr(PcbSubj(4).PadRight(2), 2)
                        Else
                            .PcbSubj_5 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not PcbSubj(5) Is Nothing Then
                            .PcbSubj_6 = QSSHPNET.VBStrToHPStr(PcbSubj(5).PadRight(2), 2)
                        Else
                            .PcbSubj_6 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not PcbSubj(6) Is Nothing Then
                            .PcbSubj_7 = QSSHPNET.VBStrToHPStr(PcbSubj(6).PadRight(2), 2)
                        Else
                            .PcbSubj_7 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not PcbSubj(7) Is Nothing Then
                            .PcbSubj_8 = QSSHPNET.VBStrToHPStr(PcbSubj(7).PadRight(2), 2)
                        Else
                            .PcbSubj_8 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        ' This follows the same index-to-suffix shift: PcbSubj(8) fills PcbSubj_9.
                        If Not PcbSubj(8) Is Nothing Then
                            .PcbSubj_9 = QSSHPNET.VBStrToHPStr(PcbSubj(8).PadRight(2), 2)
                        Else
                            .PcbSubj_9 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not PcbSubj(9) Is Nothing Then
                            .PcbSubj_10 = QSSHPNET.VBStrToHPStr(PcbSubj(9).PadRight(2), 2)
                        Else
                            .PcbSubj_10 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not PcbSubj(10) Is Nothing Then
                            .PcbSubj_11 = QSSHPNET.VBStrToHPStr(PcbSubj(10).PadRight(2), 2)
                        Else
                            .PcbSubj_11 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not PcbSubj(11) Is Nothing Then
                            .PcbSubj_12 = QSSHPNET.VBStrToHPStr(PcbSubj(11).PadRight(2), 2)
                        Else
                            .PcbSubj_12 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not PcbSubj(12) Is Nothing Then
                            .PcbSubj_13 = QSSHPNET.VBStrToHPStr(PcbSubj(12).PadRight(2), 2)
                        Else
                            .PcbSubj_13 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not PcbSubj(13) Is Nothing Then
                            .PcbSubj_14 = QSSHPNET.VBStrToHPStr(PcbSubj(13).PadRight(2), 2)
                        Else
                            .PcbSubj_14 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not PcbSubj(14) Is Nothing Then
                            .PcbSubj_15 = QSSHPNET.VBStrToHPStr(PcbSubj(14).PadRight(2), 2)
                        Else
                            .PcbSubj_15 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not PcbSubj(15) Is Nothing Then
                            .PcbSubj_16 = QSSHPNET.VBStrToHPStr(PcbSubj(15).PadRight(2), 2)
                        Else
                            .PcbSubj_16 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not PcbSubj(16) Is Nothing Then
                            .PcbSubj_17 = QSSHPNET.VBStrToHPStr(PcbSubj(16).PadRight(2), 2)
                        Else
                            .PcbSubj_17 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not PcbSubj(17) Is Nothing Then
                            .PcbSubj_18 = QSSHPNET.VBStrToHPStr(PcbSubj(17).PadRight(2), 2)
                        Else
                            .PcbSubj_18 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not PcbSubj(18) Is Nothing Then
                            .PcbSubj_19 = QSSHPNET.VBStrToHPStr(PcbSubj(18).PadRight(2), 2)
                        Else
                            .PcbSubj_19 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        ' PcbSubj(19) is the last element read, so any elements beyond index 19
                        ' are ignored.
                        If Not PcbSubj(19) Is Nothing Then
                            .PcbSubj_20 = QSSHPNET.VBStrToHPStr(PcbSubj(19).PadRight(2), 2)
                        Else
                            .PcbSubj_20 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        ' PcbRetAdj is the only field that uses 1 and 6 as its size pair. Unlike
                        ' its neighbours, it is not an array element.
                        .PcbRetAdj = QSSHPNET.VarToQDBISignedNum(PcbRetAdj, 1, 6)
                        ' PcbRetRule, PcbRetOpt and every PcbRetS* and PcbRetroSGross array below
                        ' are read only at indexes 0 and 1, into members _1 and _2. Each of these
                        ' arrays must have at least two elements, or the conversion fails inside
                        ' this Try.
                        .PcbRetRule_1 = QSSHPNET.VarToHPUnsignedNum(PcbRetRule(0), 2, 0)
                        .PcbRetRule_2 = QSSHPNET.VarToHPUnsignedNum(PcbRetRule(1), 2, 0)
                        ' The two PcbRetOpt elements get the same Nothing-to-blanks handling as
                        ' the scalar string fields, each two characters wide.
                        If Not PcbRetOpt(0) Is Nothing Then
                            .PcbRetOpt_1 = QSSHPNET.VBStrToHPStr(PcbRetOpt(0).PadRight(2), 2)
                        Else
                            .PcbRetOpt_1 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not PcbRetOpt(1) Is Nothing Then
                            .PcbRetOpt_2 = QSSHPNET.VBStrToHPStr(PcbRetOpt(1).PadRight(2), 2)
                        Else
                            .PcbRetOpt_2 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        ' Eight array pairs follow in one fixed order: gross, paid, the STs
                        ' values, employer, retro gross, employer-employer, and the two rate
                        ' pairs. Each pair writes element 0 to _1 and element 1 to _2.
                        .PcbRetSGross_1 = QSSHPNET.VarToQDBISignedNum(PcbRetSGross(0), 7, 2)
                        .PcbRetSGross_2 = QSSHPNET.VarToQDBISignedNum(PcbRetSGross(1), 7, 2)
                        .PcbRetSPaid_1 = QSSHPNET.VarToQDBISignedNum(PcbRetSPaid(0), 7, 2)
                        .PcbRetSPaid_2 = QSSHPNET.VarToQDBISignedNum(PcbRetSPaid(1), 7, 2)
                        .PcbRetSTs_1 = QSSHPNET.VarToQDBISignedNum(PcbRetSTs(0), 7, 2)
                        .PcbRetSTs_2 = QSSHPNET.VarToQDBISignedNum(PcbRetSTs(1), 7, 2)
                        .PcbRetSEmpr_1 = QSSHPNET.VarToQDBISignedNum(PcbRetSEmpr(0), 7, 2)
                        .PcbRetSEmpr_2 = QSSHPNET.VarToQDBISignedNum(PcbRetSEmpr(1), 7, 2)
                        .PcbRetroSGross_1 = QSSHPNET.VarToQDBISignedNum(PcbRetroSGross(0), 7, 2)
                        .PcbRetroSGross_2 = QSSHPNET.VarToQDBISignedNum(PcbRetroSGross(1), 7, 2)
                        .PcbRetSEmprEmpr_1 = QSSHPNET.VarToQDBISignedNum(PcbRetSEmprEmpr(0), 7, 2)
                        .PcbRetSEmprEmpr_2 = QSSHPNET.VarToQDBISignedNum(PcbRetSEmprEmpr(1), 7, 2)
                        ' The employee and employer rate pairs use 0 and 7, the only places with a
                        ' zero as the first size number. This is unlike the money pairs just
                        ' above, which use 7 and 2.
                        .PcbRetSEeRate_1 = QSSHPNET.VarToQDBISignedNum(PcbRetSEeRate(0), 0, 7)
                        .PcbRetSEeRate_2 = QSSHPNET.VarToQDBISignedNum(PcbRetSEeRate(1), 0, 7)
                        .PcbRetSErRate_1 = QSSHPNET.VarToQDBISignedNum(PcbRetSErRate(0), 0, 7)
                        .PcbRetSErRate_2 = QSSHPNET.VarToQDBISignedNum(PcbRetSErRate(1), 0, 7)
                        If Not PcbBalOfContract Is Nothing Then
                            .PcbBalOfContract = QSSHPNET.VBStrToHPStr(PcbBalOfContract.PadRight(1), 1)
                        Else
                            .PcbBalOfContract = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not PcbDateGenFlag Is Nothing Then
                            .PcbDateGenFlag = QSSHPNET.VBStrToHPStr(PcbDateGenFlag.PadRight(1), 1)
                        Else
                            .PcbDateGenFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        ' PcbWorkDays uses the signed helper with 5 and 2, the same pair as
                        ' PcbRate and PcbUnits.
                        .PcbWorkDays = QSSHPNET.VarToQDBISignedNum(PcbWorkDays, 5, 2)
                        If Not PcbAuditValidFlag Is Nothing Then
                            .PcbAuditValidFlag = QSSHPNET.VBStrToHPStr(PcbAuditValidFlag.PadRight(1), 1)
                        Else
                            .PcbAuditValidFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not PcbAuditId Is Nothing Then
                            ' PcbAuditId is eight characters wide, the same as PcbRetCodes.
                            .PcbAuditId = QSSHPNET.VBStrToHPStr(PcbAuditId.PadRight(8), 8)
                        Else
                            .PcbAuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        .PcbAuditDate = QSSHPNET.VBDateToHPUnsignedNum(PcbAuditDate)
                        If Not PcbRfu Is Nothing Then
                            ' PcbRfu is the widest text field, at 57 characters. A Nothing value
                            ' becomes 57 blanks.
                            .PcbRfu = QSSHPNET.VBStrToHPStr(PcbRfu.PadRight(57), 57)
                        Else
                            .PcbRfu = QSSHPNET.VBStrToHPStr(Space(57), 57)
                        End If
                    End With
                    ' The string is produced only after every member of sQDBIInt has been assigned
                    ' in the With block. Any converter failure above therefore skips this line,
                    ' and no partial string is returned.
                    sTemp = sQDBIInt.AsString
                Catch ex As Exception
                    ' The error text joins the original message and stack trace into one string. A
                    ' modal message box appears first, so the caller receives the exception only
                    ' after the box is dismissed.
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>PCBREC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    ' The new ApplicationException carries the original message and stack trace as
                    ' text only, without the caught exception as its inner exception. Callers
                    ' therefore see ApplicationException rather than the original exception type.
                    Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>PCBREC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                ' For any code other than "QDBI", this branch sets only PcbDiNo. Every other
                ' sHPInt member keeps whatever value it already held when its AsString is called.
                Try
                    With sHPInt
                        ' Here PcbDiNo uses the unsigned helper with 2 and 0, not the
                        ' three-character zero fill used in the QDBI branch.
                        .PcbDiNo = QSSHPNET.VarToHPUnsignedNum(PcbDiNo, 2, 0)
                        ' The result is taken from sHPInt right after PcbDiNo is assigned, inside
                        ' the same With block.
                        sTemp = sHPInt.AsString
                    End With
                Catch ex As Exception
                    ' This uses the same report-then-rethrow handling as the QDBI branch, with
                    ' identical text, so the message alone does not show which branch failed.
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>PCBREC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>PCBREC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
            ' This is reached only when the chosen branch completed without an exception. It
            ' returns whichever AsString result that branch produced.
            Return sTemp
        End Function

    End Structure

End Class
