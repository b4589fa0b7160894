' Serializes one record of this structure into a single string by copying each of its fields into
' the sHPInt layout and then returning that layout's own AsString text. Text fields are
' right-padded with spaces to a fixed width, and a Nothing text field becomes that many spaces.
' Numeric fields are handed to VarToCOMP3, VarToCOMP or VarToHPUnsignedNum, and dates to
' VBDateToCOMP. Array members are unrolled element by element into numbered fields, with
' zero-based element 0 feeding the _1 field. sHPInt is state held outside this method, and every
' field assigned here is overwritten on each call. A format name of QDBI is refused before any
' field is touched.
Imports System
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase.QSSHPNET
Imports LorroZo.TELTANORNetBase
Partial Public Class PERPAY

    Partial Public Structure XPI_D_BELRERA_RET_PCB
        Implements TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Implements the retriever interface's AsString. DataFormatString only decides whether the
        ''' call is refused. The record built below does not read it, so every accepted value
        ''' produces the same output. For example, "qdbi " is trimmed and upper-cased to QDBI and
        ''' throws, while "" or "XYZ" falls through and builds the record.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.AsString

            ' The value is upper-cased and trimmed before the match, so letter case and leading or
            ' trailing blanks do not matter.
            Select Case Trim(UCase(DataFormatString))

                Case "QDBI"

                    ' This throw sits before the Try block, so the rejection skips the message box
                    ' below. It reaches the caller as this plain ApplicationException, unlike
                    ' failures during the build, which are both displayed and rewrapped.
                    Throw New ApplicationException("This Data format " & DataFormatString & " is not yet supported")


            End Select

            ' Everything from here on runs under one handler. A failure in any conversion helper,
            ' a Nothing array, or an array with too few elements aborts the whole record, and no
            ' partial string is returned.
            Try

                '====================================
                'Create the HPLI structure.
                '====================================

                With sHPInt
                    '=====================================
                    'Load the simple information
                    '====================================
                    If PicbDiNo IsNot Nothing Then
                        ' Each text field follows the same pattern: PadRight lengthens a short
                        ' value with trailing spaces up to the field width, and the same width
                        ' goes to VBStrToHPStr. For example, "7" in this two-character field is
                        ' sent as "7" plus one space. PadRight never shortens a string, so a value
                        ' longer than the width reaches VBStrToHPStr at full length, and any
                        ' cutting is left to that helper.
                        .PicbDiNo = VBStrToHPStr(PicbDiNo.PadRight(2), 2)
                    Else
                        ' A Nothing value is replaced by spaces of the field width. An empty
                        ' string ends up identical, since PadRight(2) turns "" into two spaces, so
                        ' unset and blank fields give the same output.
                        .PicbDiNo = VBStrToHPStr(Space(2), 2)
                    End If
                    If PicbYrNo IsNot Nothing Then
                        .PicbYrNo = VBStrToHPStr(PicbYrNo.PadRight(2), 2)
                    Else
                        .PicbYrNo = VBStrToHPStr(Space(2), 2)
                    End If
                    If PicbIdNo IsNot Nothing Then
                        .PicbIdNo = VBStrToHPStr(PicbIdNo.PadRight(4), 4)
                    Else
                        .PicbIdNo = VBStrToHPStr(Space(4), 4)
                    End If
                    If PicbSsn0 IsNot Nothing Then
                        ' One-character fields use the same pattern with width 1. Any non-empty
                        ' value is passed through unchanged in length, and Nothing or "" becomes a
                        ' single space.
                        .PicbSsn0 = VBStrToHPStr(PicbSsn0.PadRight(1), 1)
                    Else
                        .PicbSsn0 = VBStrToHPStr(Space(1), 1)
                    End If
                    If PicbSsn IsNot Nothing Then
                        .PicbSsn = VBStrToHPStr(PicbSsn.PadRight(9), 9)
                    Else
                        .PicbSsn = VBStrToHPStr(Space(9), 9)
                    End If
                    If PicbWrNo IsNot Nothing Then
                        ' Worked case at width 8: a value of "ABC" becomes "ABC" followed by five
                        ' spaces before conversion. The width passed to PadRight and the width
                        ' passed to VBStrToHPStr must stay equal when either is edited.
                        .PicbWrNo = VBStrToHPStr(PicbWrNo.PadRight(8), 8)
                    Else
                        .PicbWrNo = VBStrToHPStr(Space(8), 8)
                    End If
                    If PicbDist IsNot Nothing Then
                        .PicbDist = VBStrToHPStr(PicbDist.PadRight(2), 2)
                    Else
                        .PicbDist = VBStrToHPStr(Space(2), 2)
                    End If
                    If PicbSsn20 IsNot Nothing Then
                        .PicbSsn20 = VBStrToHPStr(PicbSsn20.PadRight(1), 1)
                    Else
                        .PicbSsn20 = VBStrToHPStr(Space(1), 1)
                    End If
                    If PicbSsn2 IsNot Nothing Then
                        .PicbSsn2 = VBStrToHPStr(PicbSsn2.PadRight(9), 9)
                    Else
                        .PicbSsn2 = VBStrToHPStr(Space(9), 9)
                    End If
                    If PicbWarrant IsNot Nothing Then
                        .PicbWarrant = VBStrToHPStr(PicbWarrant.PadRight(8), 8)
                    Else
                        .PicbWarrant = VBStrToHPStr(Space(8), 8)
                    End If
                    If PicbPosition IsNot Nothing Then
                        .PicbPosition = VBStrToHPStr(PicbPosition.PadRight(6), 6)
                    Else
                        .PicbPosition = VBStrToHPStr(Space(6), 6)
                    End If
                    If PicbJobCode IsNot Nothing Then
                        .PicbJobCode = VBStrToHPStr(PicbJobCode.PadRight(6), 6)
                    Else
                        .PicbJobCode = VBStrToHPStr(Space(6), 6)
                    End If
                    If PicbSeqNo IsNot Nothing Then
                        .PicbSeqNo = VBStrToHPStr(PicbSeqNo.PadRight(2), 2)
                    Else
                        .PicbSeqNo = VBStrToHPStr(Space(2), 2)
                    End If
                    ' Numeric fields skip the Nothing check and go straight to the packing helper,
                    ' so the encoding of an empty or Nothing value is decided inside VarToCOMP3.
                    ' The two trailing arguments give the packed field's size and must stay in
                    ' step with the sHPInt field. Rate and units share the pair (5, 2).
                    .PicbRate = VarToCOMP3(PicbRate, 5, 2)
                    .PicbUnits = VarToCOMP3(PicbUnits, 5, 2)
                    If PicbRateType IsNot Nothing Then
                        .PicbRateType = VBStrToHPStr(PicbRateType.PadRight(1), 1)
                    Else
                        .PicbRateType = VBStrToHPStr(Space(1), 1)
                    End If
                    If PicbUnitType IsNot Nothing Then
                        .PicbUnitType = VBStrToHPStr(PicbUnitType.PadRight(1), 1)
                    Else
                        .PicbUnitType = VBStrToHPStr(Space(1), 1)
                    End If
                    If PicbPayType IsNot Nothing Then
                        ' A four-character code. Width 4 is used the same way for the later work
                        ' schedule, calendar, location, range and audit id fields.
                        .PicbPayType = VBStrToHPStr(PicbPayType.PadRight(4), 4)
                    Else
                        .PicbPayType = VBStrToHPStr(Space(4), 4)
                    End If
                    If PicbStaDedProfile IsNot Nothing Then
                        .PicbStaDedProfile = VBStrToHPStr(PicbStaDedProfile.PadRight(6), 6)
                    Else
                        .PicbStaDedProfile = VBStrToHPStr(Space(6), 6)
                    End If
                    If PicbPaySchedule IsNot Nothing Then
                        .PicbPaySchedule = VBStrToHPStr(PicbPaySchedule.PadRight(6), 6)
                    Else
                        .PicbPaySchedule = VBStrToHPStr(Space(6), 6)
                    End If
                    If PicbPayrollBeg IsNot Nothing Then
                        .PicbPayrollBeg = VBStrToHPStr(PicbPayrollBeg.PadRight(2), 2)
                    Else
                        .PicbPayrollBeg = VBStrToHPStr(Space(2), 2)
                    End If
                    If PicbPayrollEnd IsNot Nothing Then
                        .PicbPayrollEnd = VBStrToHPStr(PicbPayrollEnd.PadRight(2), 2)
                    Else
                        .PicbPayrollEnd = VBStrToHPStr(Space(2), 2)
                    End If
                    ' This field uses (9, 2) rather than the (5, 2) of most amount fields, and so
                    ' do the contract pay and adjustment fields below. Copying the pair from a
                    ' neighbouring line would change the size passed for this field.
                    .PicbRetBase = VarToCOMP3(PicbRetBase, 9, 2)
                    If PicbRetCodes IsNot Nothing Then
                        .PicbRetCodes = VBStrToHPStr(PicbRetCodes.PadRight(8), 8)
                    Else
                        .PicbRetCodes = VBStrToHPStr(Space(8), 8)
                    End If
                    ' Dates go through VBDateToCOMP with only the value as argument, so every date
                    ' field in the record is converted the same way. Any handling of an unset date
                    ' lies in that helper, because no check is made here.
                    .PicbDateBegin = VBDateToCOMP(PicbDateBegin)
                    .PicbDateEnd = VBDateToCOMP(PicbDateEnd)
                    ' Contract pay shares the (9, 2) sizing of the base amount above. The contract
                    ' control code between the two contract amounts is ordinary two-character
                    ' text.
                    .PicbContractPay = VarToCOMP3(PicbContractPay, 9, 2)
                    If PicbContractCtrl IsNot Nothing Then
                        .PicbContractCtrl = VBStrToHPStr(PicbContractCtrl.PadRight(2), 2)
                    Else
                        .PicbContractCtrl = VBStrToHPStr(Space(2), 2)
                    End If
                    .PicbContractAdj = VarToCOMP3(PicbContractAdj, 9, 2)
                    If PicbWorkSched IsNot Nothing Then
                        .PicbWorkSched = VBStrToHPStr(PicbWorkSched.PadRight(4), 4)
                    Else
                        .PicbWorkSched = VBStrToHPStr(Space(4), 4)
                    End If
                    If PicbUserField IsNot Nothing Then
                        .PicbUserField = VBStrToHPStr(PicbUserField.PadRight(6), 6)
                    Else
                        .PicbUserField = VBStrToHPStr(Space(6), 6)
                    End If
                    If PicbActive IsNot Nothing Then
                        .PicbActive = VBStrToHPStr(PicbActive.PadRight(1), 1)
                    Else
                        .PicbActive = VBStrToHPStr(Space(1), 1)
                    End If
                    If PicbDisposition IsNot Nothing Then
                        .PicbDisposition = VBStrToHPStr(PicbDisposition.PadRight(1), 1)
                    Else
                        .PicbDisposition = VBStrToHPStr(Space(1), 1)
                    End If
                    If PicbSui IsNot Nothing Then
                        .PicbSui = VBStrToHPStr(PicbSui.PadRight(1), 1)
                    Else
                        .PicbSui = VBStrToHPStr(Space(1), 1)
                    End If
                    If PicbBen IsNot Nothing Then
                        .PicbBen = VBStrToHPStr(PicbBen.PadRight(1), 1)
                    Else
                        .PicbBen = VBStrToHPStr(Space(1), 1)
                    End If
                    If PicbFicaGroup IsNot Nothing Then
                        .PicbFicaGroup = VBStrToHPStr(PicbFicaGroup.PadRight(1), 1)
                    Else
                        .PicbFicaGroup = VBStrToHPStr(Space(1), 1)
                    End If
                    If PicbPosFlag IsNot Nothing Then
                        .PicbPosFlag = VBStrToHPStr(PicbPosFlag.PadRight(1), 1)
                    Else
                        .PicbPosFlag = VBStrToHPStr(Space(1), 1)
                    End If
                    If PicbOvertimeType IsNot Nothing Then
                        .PicbOvertimeType = VBStrToHPStr(PicbOvertimeType.PadRight(1), 1)
                    Else
                        .PicbOvertimeType = VBStrToHPStr(Space(1), 1)
                    End If
                    If PicbPU IsNot Nothing Then
                        .PicbPU = VBStrToHPStr(PicbPU.PadRight(1), 1)
                    Else
                        .PicbPU = VBStrToHPStr(Space(1), 1)
                    End If
                    If PicbSource IsNot Nothing Then
                        .PicbSource = VBStrToHPStr(PicbSource.PadRight(1), 1)
                    Else
                        .PicbSource = VBStrToHPStr(Space(1), 1)
                    End If
                    If PicbMf IsNot Nothing Then
                        ' At 11 characters, this is the widest text field written in this method.
                        ' A value of "X" is sent as "X" plus ten spaces.
                        .PicbMf = VBStrToHPStr(PicbMf.PadRight(11), 11)
                    Else
                        .PicbMf = VBStrToHPStr(Space(11), 11)
                    End If
                    ' The extended gross, adjustment amount and adjusted gross fields are packed
                    ' exactly as stored, each with (5, 2). No gross is calculated from the others
                    ' here, so keeping them consistent is up to whoever fills these fields.
                    .PicbExtGross = VarToCOMP3(PicbExtGross, 5, 2)
                    .PicbAdjAmt = VarToCOMP3(PicbAdjAmt, 5, 2)
                    .PicbAdjGross = VarToCOMP3(PicbAdjGross, 5, 2)
                    If PicbPayCycle IsNot Nothing Then
                        .PicbPayCycle = VBStrToHPStr(PicbPayCycle.PadRight(2), 2)
                    Else
                        .PicbPayCycle = VBStrToHPStr(Space(2), 2)
                    End If
                    If PicbPayDefer IsNot Nothing Then
                        .PicbPayDefer = VBStrToHPStr(PicbPayDefer.PadRight(1), 1)
                    Else
                        .PicbPayDefer = VBStrToHPStr(Space(1), 1)
                    End If
                    If PicbPayClass IsNot Nothing Then
                        .PicbPayClass = VBStrToHPStr(PicbPayClass.PadRight(1), 1)
                    Else
                        .PicbPayClass = VBStrToHPStr(Space(1), 1)
                    End If
                    If PicbPayrollNumber IsNot Nothing Then
                        .PicbPayrollNumber = VBStrToHPStr(PicbPayrollNumber.PadRight(2), 2)
                    Else
                        .PicbPayrollNumber = VBStrToHPStr(Space(2), 2)
                    End If
                    If PicbNoPaid IsNot Nothing Then
                        .PicbNoPaid = VBStrToHPStr(PicbNoPaid.PadRight(2), 2)
                    Else
                        .PicbNoPaid = VBStrToHPStr(Space(2), 2)
                    End If
                    If PicbNoWork IsNot Nothing Then
                        .PicbNoWork = VBStrToHPStr(PicbNoWork.PadRight(2), 2)
                    Else
                        .PicbNoWork = VBStrToHPStr(Space(2), 2)
                    End If
                    ' This field uses VarToCOMP rather than VarToCOMP3, with (4, 0). Each field's
                    ' helper is chosen to match what the sHPInt field receives, so keep the helper
                    ' when editing a line, not just the numbers.
                    .PicbMaxSubj = VarToCOMP(PicbMaxSubj, 4, 0)
                    '===========================
                    'Save Unloaded Scalars
                    '===========================
                    '===========================
                    'Save Unloaded Arrays
                    '===========================
                    'PicbSubj
                    If PicbSubj(0) IsNot Nothing Then
                        ' Arrays are unrolled by hand. Zero-based element n goes to field n+1, so
                        ' PicbSubj(0) fills PicbSubj_1 and PicbSubj(19) fills PicbSubj_20. If
                        ' PicbSubj is Nothing or holds fewer than 20 elements, the indexing
                        ' throws, and the Catch below turns that into an ApplicationException. A
                        ' Nothing element, unlike a Nothing array, just becomes one space.
                        .PicbSubj_1 = VBStrToHPStr(PicbSubj(0).PadRight(1), 1)
                    Else
                        .PicbSubj_1 = VBStrToHPStr(Space(1), 1)
                    End If
                    If PicbSubj(1) IsNot Nothing Then
                        .PicbSubj_2 = VBStrToHPStr(PicbSubj(1).PadRight(1), 1)
                    Else
                        .PicbSubj_2 = VBStrToHPStr(Space(1), 1)
                    End If
                    If PicbSubj(2) IsNot Nothing Then
                        .PicbSubj_3 = VBStrToHPStr(PicbSubj(2).PadRight(1), 1)
                    Else
                        .PicbSubj_3 = VBStrToHPStr(Space(1), 1)
                    End If
                    If PicbSubj(3) IsNot Nothing Then
                        .PicbSubj_4 = VBStrToHPStr(PicbSubj(3).PadRight(1), 1)
                    Else
                        .PicbSubj_4 = VBStrToHPStr(Space(1), 1)
                    End If
                    If PicbSubj(4) IsNot Nothing Then
                        .PicbSubj_5 = VBStrToHPStr(PicbSubj(4).PadRight(1), 1)
                    Else
                        .PicbSubj_5 = VBStrToHPStr(Space(1), 1)
                    End If
                    If PicbSubj(5) IsNot Nothing Then
                        .PicbSubj_6 = VBStrToHPStr(PicbSubj(5).PadRight(1), 1)
                    Else
                        .PicbSubj_6 = VBStrToHPStr(Space(1), 1)
                    End If
                    If PicbSubj(6) IsNot Nothing Then
                        .PicbSubj_7 = VBStrToHPStr(PicbSubj(6).PadRight(1), 1)
                    Else
                        .PicbSubj_7 = VBStrToHPStr(Space(1), 1)
                    End If
                    If PicbSubj(7) IsNot Nothing Then
                        .PicbSubj_8 = VBStrToHPStr(PicbSubj(7).PadRight(1), 1)
                    Else
                        .PicbSubj_8 = VBStrToHPStr(Space(1), 1)
                    End If
                    If PicbSubj(8) IsNot Nothing Then
                        .PicbSubj_9 = VBStrToHPStr(PicbSubj(8).PadRight(1), 1)
                    Else
                        .PicbSubj_9 = VBStrToHPStr(Space(1), 1)
                    End If
                    If PicbSubj(9) IsNot Nothing Then
                        ' Index 9 feeds field _10. The suffix is always one more than the index,
                        ' which is easy to break when adding or removing a line in these runs.
                        .PicbSubj_10 = VBStrToHPStr(PicbSubj(9).PadRight(1), 1)
                    Else
                        .PicbSubj_10 = VBStrToHPStr(Space(1), 1)
                    End If
                    If PicbSubj(10) IsNot Nothing Then
                        .PicbSubj_11 = VBStrToHPStr(PicbSubj(10).PadRight(1), 1)
                    Else
                        .PicbSubj_11 = VBStrToHPStr(Space(1), 1)
                    End If
                    If PicbSubj(11) IsNot Nothing Then
                        .PicbSubj_12 = VBStrToHPStr(PicbSubj(11).PadRight(1), 1)
                    Else
                        .PicbSubj_12 = VBStrToHPStr(Space(1), 1)
                    End If
                    If PicbSubj(12) IsNot Nothing Then
                        .PicbSubj_13 = VBStrToHPStr(PicbSubj(12).PadRight(1), 1)
                    Else
                        .PicbSubj_13 = VBStrToHPStr(Space(1), 1)
                    End If
                    If PicbSubj(13) IsNot Nothing Then
                        .PicbSubj_14 = VBStrToHPStr(PicbSubj(13).PadRight(1), 1)
                    Else
                        .PicbSubj_14 = VBStrToHPStr(Space(1), 1)
                    End If
                    If PicbSubj(14) IsNot Nothing Then
                        .PicbSubj_15 = VBStrToHPStr(PicbSubj(14).PadRight(1), 1)
                    Else
                        .PicbSubj_15 = VBStrToHPStr(Space(1), 1)
                    End If
                    If PicbSubj(15) IsNot Nothing Then
                        .PicbSubj_16 = VBStrToHPStr(PicbSubj(15).PadRight(1), 1)
                    Else
                        .PicbSubj_16 = VBStrToHPStr(Space(1), 1)
                    End If
                    If PicbSubj(16) IsNot Nothing Then
                        .PicbSubj_17 = VBStrToHPStr(PicbSubj(16).PadRight(1), 1)
                    Else
                        .PicbSubj_17 = VBStrToHPStr(Space(1), 1)
                    End If
                    If PicbSubj(17) IsNot Nothing Then
                        .PicbSubj_18 = VBStrToHPStr(PicbSubj(17).PadRight(1), 1)
                    Else
                        .PicbSubj_18 = VBStrToHPStr(Space(1), 1)
                    End If
                    If PicbSubj(18) IsNot Nothing Then
                        .PicbSubj_19 = VBStrToHPStr(PicbSubj(18).PadRight(1), 1)
                    Else
                        .PicbSubj_19 = VBStrToHPStr(Space(1), 1)
                    End If
                    If PicbSubj(19) IsNot Nothing Then
                        ' This is the last of the twenty one-character entries. Elements past
                        ' index 19, if the array has any, are never written into the record.
                        .PicbSubj_20 = VBStrToHPStr(PicbSubj(19).PadRight(1), 1)
                    Else
                        .PicbSubj_20 = VBStrToHPStr(Space(1), 1)
                    End If
                    '===========================
                    'Save Unloaded Scalars
                    '===========================
                    .PicbRetAdj = VarToCOMP3(PicbRetAdj, 1, 6)
                    ' The two rule entries are the only fields in this method that go through
                    ' VarToHPUnsignedNum, each with (2, 0). PicbRetRule must therefore hold at
                    ' least two elements.
                    .PicbRetRule_1 = VarToHPUnsignedNum(PicbRetRule(0), 2, 0)
                    .PicbRetRule_2 = VarToHPUnsignedNum(PicbRetRule(1), 2, 0)
                    '===========================
                    'Save Unloaded Arrays
                    '===========================
                    'PicbRetOpt
                    If PicbRetOpt(0) IsNot Nothing Then
                        ' Two-character option codes are padded and blank-filled like the scalar
                        ' text fields. PicbRetOpt must have at least two elements, or the Catch
                        ' below reports an index failure.
                        .PicbRetOpt_1 = VBStrToHPStr(PicbRetOpt(0).PadRight(2), 2)
                    Else
                        .PicbRetOpt_1 = VBStrToHPStr(Space(2), 2)
                    End If
                    If PicbRetOpt(1) IsNot Nothing Then
                        .PicbRetOpt_2 = VBStrToHPStr(PicbRetOpt(1).PadRight(2), 2)
                    Else
                        .PicbRetOpt_2 = VBStrToHPStr(Space(2), 2)
                    End If
                    '===========================
                    'Save Unloaded Scalars
                    '===========================
                    '===========================
                    'Save Unloaded Arrays
                    '===========================
                    'PicbRetSGross
                    .PicbRetSGross_1 = VarToCOMP3(PicbRetSGross(0), 5, 2)
                    ' Every paired amount array from PicbRetSGross through PicbUnmodSPaid is read
                    ' only at indexes 0 and 1, all with (5, 2). Each of those arrays therefore
                    ' needs at least two elements, and any further elements are ignored.
                    .PicbRetSGross_2 = VarToCOMP3(PicbRetSGross(1), 5, 2)
                    'PicbRetSPaid
                    .PicbRetSPaid_1 = VarToCOMP3(PicbRetSPaid(0), 5, 2)
                    .PicbRetSPaid_2 = VarToCOMP3(PicbRetSPaid(1), 5, 2)
                    'PicbRetSTs
                    .PicbRetSTs_1 = VarToCOMP3(PicbRetSTs(0), 5, 2)
                    .PicbRetSTs_2 = VarToCOMP3(PicbRetSTs(1), 5, 2)
                    'PicbRetSEmpr
                    .PicbRetSEmpr_1 = VarToCOMP3(PicbRetSEmpr(0), 5, 2)
                    .PicbRetSEmpr_2 = VarToCOMP3(PicbRetSEmpr(1), 5, 2)
                    'PicbRetroSGross
                    .PicbRetroSGross_1 = VarToCOMP3(PicbRetroSGross(0), 5, 2)
                    .PicbRetroSGross_2 = VarToCOMP3(PicbRetroSGross(1), 5, 2)
                    'PicbRetroSPaid
                    .PicbRetroSPaid_1 = VarToCOMP3(PicbRetroSPaid(0), 5, 2)
                    ' Retro paid follows the same two-element rule. Because the numeric array
                    ' elements have no Nothing check, a Nothing element is passed straight to
                    ' VarToCOMP3.
                    .PicbRetroSPaid_2 = VarToCOMP3(PicbRetroSPaid(1), 5, 2)
                    'PicbUnmodSGross
                    .PicbUnmodSGross_1 = VarToCOMP3(PicbUnmodSGross(0), 5, 2)
                    .PicbUnmodSGross_2 = VarToCOMP3(PicbUnmodSGross(1), 5, 2)
                    'PicbUnmodSPaid
                    .PicbUnmodSPaid_1 = VarToCOMP3(PicbUnmodSPaid(0), 5, 2)
                    .PicbUnmodSPaid_2 = VarToCOMP3(PicbUnmodSPaid(1), 5, 2)
                    '===========================
                    'Save Unloaded Scalars
                    '===========================
                    If PicbBalOfContract IsNot Nothing Then
                        .PicbBalOfContract = VBStrToHPStr(PicbBalOfContract.PadRight(1), 1)
                    Else
                        .PicbBalOfContract = VBStrToHPStr(Space(1), 1)
                    End If
                    If PicbRfu1 IsNot Nothing Then
                        .PicbRfu1 = VBStrToHPStr(PicbRfu1.PadRight(1), 1)
                    Else
                        .PicbRfu1 = VBStrToHPStr(Space(1), 1)
                    End If
                    If PicbPosSeqNo IsNot Nothing Then
                        ' The position sequence number is two-character text, distinct from the
                        ' PicbSeqNo written earlier. Each is padded separately to width 2.
                        .PicbPosSeqNo = VBStrToHPStr(PicbPosSeqNo.PadRight(2), 2)
                    Else
                        .PicbPosSeqNo = VBStrToHPStr(Space(2), 2)
                    End If
                    If PicbJobCodePcf IsNot Nothing Then
                        ' The six-character job code here is separate from PicbJobCode above. Both
                        ' use width 6, so "AB" becomes "AB" plus four spaces in either one.
                        .PicbJobCodePcf = VBStrToHPStr(PicbJobCodePcf.PadRight(6), 6)
                    Else
                        .PicbJobCodePcf = VBStrToHPStr(Space(6), 6)
                    End If
                    If PicbPayBaseOver IsNot Nothing Then
                        .PicbPayBaseOver = VBStrToHPStr(PicbPayBaseOver.PadRight(1), 1)
                    Else
                        .PicbPayBaseOver = VBStrToHPStr(Space(1), 1)
                    End If
                    If PicbRetBaseOver IsNot Nothing Then
                        .PicbRetBaseOver = VBStrToHPStr(PicbRetBaseOver.PadRight(1), 1)
                    Else
                        .PicbRetBaseOver = VBStrToHPStr(Space(1), 1)
                    End If
                    ' Hourly and daily rates share the (5, 2) packing used for most amounts.
                    .PicbRateHr = VarToCOMP3(PicbRateHr, 5, 2)
                    .PicbRateDa = VarToCOMP3(PicbRateDa, 5, 2)
                    If PicbSched IsNot Nothing Then
                        .PicbSched = VBStrToHPStr(PicbSched.PadRight(2), 2)
                    Else
                        .PicbSched = VBStrToHPStr(Space(2), 2)
                    End If
                    If PicbRange IsNot Nothing Then
                        .PicbRange = VBStrToHPStr(PicbRange.PadRight(4), 4)
                    Else
                        .PicbRange = VBStrToHPStr(Space(4), 4)
                    End If
                    If PicbStep IsNot Nothing Then
                        .PicbStep = VBStrToHPStr(PicbStep.PadRight(2), 2)
                    Else
                        .PicbStep = VBStrToHPStr(Space(2), 2)
                    End If
                    ' Days per year, hours per day and months per year go through VarToCOMP with
                    ' (4, 2), (2, 2) and (2, 2). FTE on the next line switches to VarToCOMP3 with
                    ' (3, 4). The helper and both numbers are specific to each field, so edits
                    ' must keep them paired.
                    .PicbDaysYear = VarToCOMP(PicbDaysYear, 4, 2)
                    .PicbHoursDay = VarToCOMP(PicbHoursDay, 2, 2)
                    .PicbMonthsYear = VarToCOMP(PicbMonthsYear, 2, 2)
                    .PicbFte = VarToCOMP3(PicbFte, 3, 4)
                    If PicbWorkCalendar IsNot Nothing Then
                        .PicbWorkCalendar = VBStrToHPStr(PicbWorkCalendar.PadRight(4), 4)
                    Else
                        .PicbWorkCalendar = VBStrToHPStr(Space(4), 4)
                    End If
                    If PicbWorkLocation IsNot Nothing Then
                        .PicbWorkLocation = VBStrToHPStr(PicbWorkLocation.PadRight(4), 4)
                    Else
                        .PicbWorkLocation = VBStrToHPStr(Space(4), 4)
                    End If
                    If PicbBuNo IsNot Nothing Then
                        .PicbBuNo = VBStrToHPStr(PicbBuNo.PadRight(2), 2)
                    Else
                        .PicbBuNo = VBStrToHPStr(Space(2), 2)
                    End If
                    If PicbClass IsNot Nothing Then
                        .PicbClass = VBStrToHPStr(PicbClass.PadRight(2), 2)
                    Else
                        .PicbClass = VBStrToHPStr(Space(2), 2)
                    End If
                    If PicbLinkage IsNot Nothing Then
                        .PicbLinkage = VBStrToHPStr(PicbLinkage.PadRight(2), 2)
                    Else
                        .PicbLinkage = VBStrToHPStr(Space(2), 2)
                    End If
                    ' The second date pair is converted exactly like the begin and end dates
                    ' earlier, through VBDateToCOMP with no null check.
                    .PicbDateStartPcf = VBDateToCOMP(PicbDateStartPcf)
                    .PicbDateEndPcf = VBDateToCOMP(PicbDateEndPcf)
                    .PicbBasePay = VarToCOMP3(PicbBasePay, 5, 2)
                    ' The base and bonus pay and retirement amounts are copied as stored with (5,
                    ' 2). Nothing here adds bonuses into the bases or checks one against the
                    ' other.
                    .PicbBaseRet = VarToCOMP3(PicbBaseRet, 5, 2)
                    .PicbPayBonus = VarToCOMP3(PicbPayBonus, 5, 2)
                    .PicbRetBonus = VarToCOMP3(PicbRetBonus, 5, 2)
                    '===========================
                    'Save Unloaded Scalars
                    '===========================
                    '===========================
                    'Save Unloaded Arrays
                    '===========================
                    'PicbFteCode
                    If PicbFteCode(0) IsNot Nothing Then
                        ' Eight one-character FTE codes come from indexes 0 to 7, so PicbFteCode
                        ' needs at least eight elements. A Nothing entry becomes a space.
                        .PicbFteCode_1 = VBStrToHPStr(PicbFteCode(0).PadRight(1), 1)
                    Else
                        .PicbFteCode_1 = VBStrToHPStr(Space(1), 1)
                    End If
                    If PicbFteCode(1) IsNot Nothing Then
                        .PicbFteCode_2 = VBStrToHPStr(PicbFteCode(1).PadRight(1), 1)
                    Else
                        .PicbFteCode_2 = VBStrToHPStr(Space(1), 1)
                    End If
                    If PicbFteCode(2) IsNot Nothing Then
                        .PicbFteCode_3 = VBStrToHPStr(PicbFteCode(2).PadRight(1), 1)
                    Else
                        .PicbFteCode_3 = VBStrToHPStr(Space(1), 1)
                    End If
                    If PicbFteCode(3) IsNot Nothing Then
                        .PicbFteCode_4 = VBStrToHPStr(PicbFteCode(3).PadRight(1), 1)
                    Else
                        .PicbFteCode_4 = VBStrToHPStr(Space(1), 1)
                    End If
                    If PicbFteCode(4) IsNot Nothing Then
                        .PicbFteCode_5 = VBStrToHPStr(PicbFteCode(4).PadRight(1), 1)
                    Else
                        .PicbFteCode_5 = VBStrToHPStr(Space(1), 1)
                    End If
                    If PicbFteCode(5) IsNot Nothing Then
                        .PicbFteCode_6 = VBStrToHPStr(PicbFteCode(5).PadRight(1), 1)
                    Else
                        .PicbFteCode_6 = VBStrToHPStr(Space(1), 1)
                    End If
                    If PicbFteCode(6) IsNot Nothing Then
                        .PicbFteCode_7 = VBStrToHPStr(PicbFteCode(6).PadRight(1), 1)
                    Else
                        .PicbFteCode_7 = VBStrToHPStr(Space(1), 1)
                    End If
                    If PicbFteCode(7) IsNot Nothing Then
                        ' Index 7 feeds field _8, the last FTE code. Any ninth element is not
                        ' read.
                        .PicbFteCode_8 = VBStrToHPStr(PicbFteCode(7).PadRight(1), 1)
                    Else
                        .PicbFteCode_8 = VBStrToHPStr(Space(1), 1)
                    End If
                    '===========================
                    'Save Unloaded Scalars
                    '===========================
                    .PicbPayBonusPercent = VarToCOMP3(PicbPayBonusPercent, 3, 4)
                    ' The bonus percent above uses (3, 4), matching FTE, while the two
                    ' percentage-based amounts return to (5, 2). No amount is derived from the
                    ' percent here; each value is packed as stored.
                    .PicbPayBonusPctAmt = VarToCOMP3(PicbPayBonusPctAmt, 5, 2)
                    .PicbRetBonusPctAmt = VarToCOMP3(PicbRetBonusPctAmt, 5, 2)
                    '===========================
                    'Save Unloaded Arrays
                    '===========================
                    'PicbBonusCode
                    If PicbBonusCode(0) IsNot Nothing Then
                        ' Ten bonus codes of six characters each come from indexes 0 to 9, so
                        ' PicbBonusCode needs at least ten elements. A Nothing code becomes six
                        ' spaces.
                        .PicbBonusCode_1 = VBStrToHPStr(PicbBonusCode(0).PadRight(6), 6)
                    Else
                        .PicbBonusCode_1 = VBStrToHPStr(Space(6), 6)
                    End If
                    If PicbBonusCode(1) IsNot Nothing Then
                        .PicbBonusCode_2 = VBStrToHPStr(PicbBonusCode(1).PadRight(6), 6)
                    Else
                        .PicbBonusCode_2 = VBStrToHPStr(Space(6), 6)
                    End If
                    If PicbBonusCode(2) IsNot Nothing Then
                        .PicbBonusCode_3 = VBStrToHPStr(PicbBonusCode(2).PadRight(6), 6)
                    Else
                        .PicbBonusCode_3 = VBStrToHPStr(Space(6), 6)
                    End If
                    If PicbBonusCode(3) IsNot Nothing Then
                        .PicbBonusCode_4 = VBStrToHPStr(PicbBonusCode(3).PadRight(6), 6)
                    Else
                        .PicbBonusCode_4 = VBStrToHPStr(Space(6), 6)
                    End If
                    If PicbBonusCode(4) IsNot Nothing Then
                        .PicbBonusCode_5 = VBStrToHPStr(PicbBonusCode(4).PadRight(6), 6)
                    Else
                        .PicbBonusCode_5 = VBStrToHPStr(Space(6), 6)
                    End If
                    If PicbBonusCode(5) IsNot Nothing Then
                        .PicbBonusCode_6 = VBStrToHPStr(PicbBonusCode(5).PadRight(6), 6)
                    Else
                        .PicbBonusCode_6 = VBStrToHPStr(Space(6), 6)
                    End If
                    If PicbBonusCode(6) IsNot Nothing Then
                        .PicbBonusCode_7 = VBStrToHPStr(PicbBonusCode(6).PadRight(6), 6)
                    Else
                        .PicbBonusCode_7 = VBStrToHPStr(Space(6), 6)
                    End If
                    If PicbBonusCode(7) IsNot Nothing Then
                        .PicbBonusCode_8 = VBStrToHPStr(PicbBonusCode(7).PadRight(6), 6)
                    Else
                        .PicbBonusCode_8 = VBStrToHPStr(Space(6), 6)
                    End If
                    If PicbBonusCode(8) IsNot Nothing Then
                        .PicbBonusCode_9 = VBStrToHPStr(PicbBonusCode(8).PadRight(6), 6)
                    Else
                        .PicbBonusCode_9 = VBStrToHPStr(Space(6), 6)
                    End If
                    If PicbBonusCode(9) IsNot Nothing Then
                        .PicbBonusCode_10 = VBStrToHPStr(PicbBonusCode(9).PadRight(6), 6)
                    Else
                        .PicbBonusCode_10 = VBStrToHPStr(Space(6), 6)
                    End If
                    'PicbBonusPay
                    .PicbBonusPay_1 = VarToCOMP3(PicbBonusPay(0), 5, 2)
                    ' Bonus pay amounts are read at indexes 0 to 9 into fields _1 to _10, all with
                    ' (5, 2). This array also needs ten elements, and its entries have no Nothing
                    ' check before packing.
                    .PicbBonusPay_2 = VarToCOMP3(PicbBonusPay(1), 5, 2)
                    .PicbBonusPay_3 = VarToCOMP3(PicbBonusPay(2), 5, 2)
                    .PicbBonusPay_4 = VarToCOMP3(PicbBonusPay(3), 5, 2)
                    .PicbBonusPay_5 = VarToCOMP3(PicbBonusPay(4), 5, 2)
                    .PicbBonusPay_6 = VarToCOMP3(PicbBonusPay(5), 5, 2)
                    .PicbBonusPay_7 = VarToCOMP3(PicbBonusPay(6), 5, 2)
                    .PicbBonusPay_8 = VarToCOMP3(PicbBonusPay(7), 5, 2)
                    .PicbBonusPay_9 = VarToCOMP3(PicbBonusPay(8), 5, 2)
                    .PicbBonusPay_10 = VarToCOMP3(PicbBonusPay(9), 5, 2)
                    'PicbBonusRet
                    .PicbBonusRet_1 = VarToCOMP3(PicbBonusRet(0), 5, 2)
                    .PicbBonusRet_2 = VarToCOMP3(PicbBonusRet(1), 5, 2)
                    .PicbBonusRet_3 = VarToCOMP3(PicbBonusRet(2), 5, 2)
                    .PicbBonusRet_4 = VarToCOMP3(PicbBonusRet(3), 5, 2)
                    .PicbBonusRet_5 = VarToCOMP3(PicbBonusRet(4), 5, 2)
                    .PicbBonusRet_6 = VarToCOMP3(PicbBonusRet(5), 5, 2)
                    .PicbBonusRet_7 = VarToCOMP3(PicbBonusRet(6), 5, 2)
                    .PicbBonusRet_8 = VarToCOMP3(PicbBonusRet(7), 5, 2)
                    .PicbBonusRet_9 = VarToCOMP3(PicbBonusRet(8), 5, 2)
                    .PicbBonusRet_10 = VarToCOMP3(PicbBonusRet(9), 5, 2)
                    If PicbAuditId IsNot Nothing Then
                        ' The four-character audit id is padded and blank-filled like the other
                        ' text fields.
                        .PicbAuditId = VBStrToHPStr(PicbAuditId.PadRight(4), 4)
                    Else
                        .PicbAuditId = VBStrToHPStr(Space(4), 4)
                    End If
                    ' The audit date uses the same VBDateToCOMP conversion as every other date in
                    ' the record.
                    .PicbAuditDate = VBDateToCOMP(PicbAuditDate)
                    ' The audit time uses VarToCOMP with (8, 0), the largest size passed to that
                    ' helper here. It is the last field set before the function's result is taken
                    ' from sHPInt's own AsString.
                    .PicbAuditTime = VarToCOMP(PicbAuditTime, 8, 0)

                    '=============================
                    'Convert the structure to 
                    'string to get the ASCII
                    '=============================
                    AsString = .AsString
                End With
            Catch ex As Exception
                ' Any failure inside the build is first shown in a modal message box. The box
                ' includes the exception message and stack trace, so nothing is returned until it
                ' is dismissed.
                MsgBox(("Error in public AsString.  Class>PERPAY and structure>XPI_D_BELRERA_RET_PCB.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString))
                ' The failure is then rethrown as a new ApplicationException with the same text.
                ' The caught exception is not attached as InnerException, so callers can learn its
                ' type and details only from this message string.
                Throw New ApplicationException(("Error in public AsString.  Class>PERPAY and structure>XPI_D_BELRERA_RET_PCB.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString))
            End Try

        End Function


    End Structure

End Class
