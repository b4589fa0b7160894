' Turns one pay-detail record held in XPI_D_EMP_PAY_DETAIL into a fixed-width string, in one of
' two layouts chosen by a format name from the caller. The single AsString method also fulfils the
' IMasterfileRetriever contract. It copies every member into either the sQDBIInt or the sHPInt
' record through TELTANORNetBase.QSSHPNET conversion helpers, then returns that record's own
' AsString. Text members are right-padded with spaces, and a Nothing member becomes spaces of the
' field width; numeric and date members go straight to typed converters. Any failure is shown in a
' message box and then rethrown as an ApplicationException.
Option Strict Off
Option Explicit On

Imports System
Imports Microsoft.VisualBasic
Imports LorroZo.TELTANORNetBase
Partial Public Class PERPAY


    Partial Structure XPI_D_EMP_PAY_DETAIL
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever


#Region "AsString Function"
        'getstring function
        Public Overloads Function AsString(ByVal DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.AsString

            ' Used only to build the error text in both Catch blocks, so the message names the
            ' class and structure whichever layout failed.
            Const cClassName As String = "PERPAY"
            Const cStructName As String = "XPI_D_EMP_PAY_DETAIL"

            ' Also used only in the error text; it is the label the message box and the rethrown
            ' exception show as the failing function.
            Dim FunctionName As String = "public AsString"

            ' The format name is upper-cased and trimmed before matching, so " qdbi " and "Qdbi"
            ' both select the first branch. Any other value, including an empty string or Nothing
            ' (which Trim turns into an empty string), falls to Case Else, making that layout the
            ' default.
            Select Case Trim(UCase(DataFormatString))
                ' The QDBI layout differs from the default in several places: how PietDiSsn and
                ' PietYrNo are built, a few field widths, and the numeric and date converters. A
                ' field changed in one branch must be checked against the other.
                Case "QDBI"

                    ' The Try spans every conversion and the final AsString call, so an exception
                    ' from any helper, or a bad array index, ends in the same Catch.
                    Try
                        ' Every statement in this block writes one member of sQDBIInt, so a call
                        ' overwrites the values a previous call left there. The record is read
                        ' only at the end, after all of its members have been set.
                        With sQDBIInt
                            ' Text members follow one pattern: a non-Nothing value is right-padded
                            ' to the field width, otherwise a run of spaces of that width is used.
                            ' PadRight never shortens, so "12" becomes "12 " but "12345" reaches
                            ' the helper as five characters, and the helper gets the width as
                            ' well. This field alone goes through InflateString with "0" and
                            ' False, and it is three wide here. The default layout builds it as
                            ' two characters plus separate PietSsn0, PietSsn and PietDiNo fields.
                            If Not (PietDiSsn Is Nothing) Then
                                .PietDiSsn = TELTANORNetBase.QSSHPNET.InflateString(PietDiSsn.PadRight(3), 3, "0", False)
                            Else
                                ' Replacing Nothing with Space(3) means the helper always receives
                                ' a string of the full width instead of a null reference.
                                .PietDiSsn = TELTANORNetBase.QSSHPNET.InflateString(Space(3), 3, "0", False)
                            End If
                            If Not (PietYrNo Is Nothing) Then
                                ' The year goes through VBStrToQDBIYear with a four-character pad
                                ' and the "XXXX" argument. The default branch sends PietYrNo as
                                ' plain two-character text instead, so the two layouts do not
                                ' share this conversion.
                                .PietYrNo = TELTANORNetBase.QSSHPNET.VBStrToQDBIYear(PietYrNo.PadRight(4), "XXXX")
                            Else
                                .PietYrNo = TELTANORNetBase.QSSHPNET.VBStrToQDBIYear(Space(4), "XXXX")
                            End If
                            If Not (PietId Is Nothing) Then
                                ' PietId has the same width of four in both layouts, so a change
                                ' to its width must be made in both places.
                                .PietId = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PietId.PadRight(4), 4)
                            Else
                                .PietId = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If
                            ' Nine characters in both layouts. Only the default layout also emits
                            ' the one-character PietSsn02 before it.
                            If Not (PietSsn2 Is Nothing) Then
                                .PietSsn2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PietSsn2.PadRight(9), 9)
                            Else
                                .PietSsn2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(9), 9)
                            End If
                            ' PietSeq and PietSeqNo that follows are both two characters wide, and
                            ' their handling matches in the two branches.
                            If Not (PietSeq Is Nothing) Then
                                .PietSeq = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PietSeq.PadRight(2), 2)
                            Else
                                .PietSeq = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Not (PietSeqNo Is Nothing) Then
                                .PietSeqNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PietSeqNo.PadRight(2), 2)
                            Else
                                .PietSeqNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' The job number is four wide here and in the default branch.
                            ' PietPrimeJob further down uses the same width.
                            If Not (PietJobNo Is Nothing) Then
                                .PietJobNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PietJobNo.PadRight(4), 4)
                            Else
                                .PietJobNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If
                            ' PietPayType and PietPayType2 are single characters. A longer value
                            ' is passed through unshortened by PadRight, leaving the helper to
                            ' deal with the extra characters.
                            If Not (PietPayType Is Nothing) Then
                                .PietPayType = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PietPayType.PadRight(1), 1)
                            Else
                                .PietPayType = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If Not (PietPayType2 Is Nothing) Then
                                .PietPayType2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PietPayType2.PadRight(1), 1)
                            Else
                                .PietPayType2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Numeric members get no Nothing check and are passed as-is to
                            ' VarToQDBISignedNum with a pair of numeric arguments. PietPayRate
                            ' uses 5 and 2, while PietPctWorked on the next line uses 3 and 4. The
                            ' default branch passes the same pairs to VarToCOMP3, so a pair
                            ' changed here must be changed there too.
                            .PietPayRate = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(PietPayRate, 5, 2)
                            .PietPctWorked = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(PietPctWorked, 3, 4)
                            ' The next four codes are each one character wide and are handled the
                            ' same way in both layouts.
                            If Not (PietRetCode Is Nothing) Then
                                .PietRetCode = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PietRetCode.PadRight(1), 1)
                            Else
                                .PietRetCode = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If Not (PietRetOvCode Is Nothing) Then
                                .PietRetOvCode = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PietRetOvCode.PadRight(1), 1)
                            Else
                                .PietRetOvCode = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If Not (PietContCode Is Nothing) Then
                                .PietContCode = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PietContCode.PadRight(1), 1)
                            Else
                                .PietContCode = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If Not (PietContCode2 Is Nothing) Then
                                .PietContCode2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PietContCode2.PadRight(1), 1)
                            Else
                                .PietContCode2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' PietSpCode and PietPayFreq are each two characters wide in both
                            ' layouts.
                            If Not (PietSpCode Is Nothing) Then
                                .PietSpCode = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PietSpCode.PadRight(2), 2)
                            Else
                                .PietSpCode = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Not (PietPayFreq Is Nothing) Then
                                .PietPayFreq = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PietPayFreq.PadRight(2), 2)
                            Else
                                .PietPayFreq = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' Dates in this layout go through VBDateToHPUnsignedNum with no
                            ' Nothing check, whereas the default branch uses VBDateToCOMP.
                            ' PietAuditDate near the end follows the same split.
                            .PietAssignDate = TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(PietAssignDate)
                            ' The four accounting-style members from PietFund to PietLocation are
                            ' each eight characters wide, identical in both layouts.
                            If Not (PietFund Is Nothing) Then
                                .PietFund = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PietFund.PadRight(8), 8)
                            Else
                                .PietFund = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                            End If
                            If Not (PietObject Is Nothing) Then
                                .PietObject = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PietObject.PadRight(8), 8)
                            Else
                                .PietObject = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                            End If
                            If Not (PietProgram Is Nothing) Then
                                .PietProgram = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PietProgram.PadRight(8), 8)
                            Else
                                .PietProgram = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                            End If
                            If Not (PietLocation Is Nothing) Then
                                .PietLocation = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PietLocation.PadRight(8), 8)
                            Else
                                .PietLocation = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                            End If
                            ' Array members are checked element by element, but the array itself
                            ' is indexed without a check. If PietAdjPayCode is Nothing or has
                            ' fewer than three elements, the index fails, and the Catch below
                            ' shows and rethrows the error. Indexes 0 to 2 map to the suffixes _1
                            ' to _3.
                            If Not (PietAdjPayCode(0) Is Nothing) Then
                                .PietAdjPayCode_1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PietAdjPayCode(0).PadRight(4), 4)
                            Else
                                .PietAdjPayCode_1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If
                            If Not (PietAdjPayCode(1) Is Nothing) Then
                                .PietAdjPayCode_2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PietAdjPayCode(1).PadRight(4), 4)
                            Else
                                .PietAdjPayCode_2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If
                            If Not (PietAdjPayCode(2) Is Nothing) Then
                                .PietAdjPayCode_3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PietAdjPayCode(2).PadRight(4), 4)
                            Else
                                .PietAdjPayCode_3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If
                            ' PietAdjUnits and PietAdjAmount each need at least three elements,
                            ' indexes 0 to 2. Each element goes to the signed converter with 5 and
                            ' 2, like PietPayRate.
                            .PietAdjUnits_1 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(PietAdjUnits(0), 5, 2)
                            .PietAdjUnits_2 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(PietAdjUnits(1), 5, 2)
                            .PietAdjUnits_3 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(PietAdjUnits(2), 5, 2)
                            .PietAdjAmount_1 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(PietAdjAmount(0), 5, 2)
                            .PietAdjAmount_2 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(PietAdjAmount(1), 5, 2)
                            .PietAdjAmount_3 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(PietAdjAmount(2), 5, 2)
                            ' PietGross uses the same 5 and 2 pair as the adjustment amounts.
                            .PietGross = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(PietGross, 5, 2)
                            If Not (PietPrimeJob Is Nothing) Then
                                .PietPrimeJob = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PietPrimeJob.PadRight(4), 4)
                            Else
                                .PietPrimeJob = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If
                            ' PietUicCode and PietMemberCode are each two characters wide in both
                            ' layouts.
                            If Not (PietUicCode Is Nothing) Then
                                .PietUicCode = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PietUicCode.PadRight(2), 2)
                            Else
                                .PietUicCode = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Not (PietMemberCode Is Nothing) Then
                                .PietMemberCode = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PietMemberCode.PadRight(2), 2)
                            Else
                                .PietMemberCode = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' PietPseudoCode is 24 wide in this layout but 12 in the default one.
                            ' The same value therefore produces records of different lengths
                            ' depending on the format name.
                            If Not (PietPseudoCode Is Nothing) Then
                                .PietPseudoCode = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PietPseudoCode.PadRight(24), 24)
                            Else
                                .PietPseudoCode = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(24), 24)
                            End If
                            ' PietAcctclass is 50 wide here and 40 in the default layout. It is
                            ' the widest text member in both.
                            If Not (PietAcctclass Is Nothing) Then
                                .PietAcctclass = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PietAcctclass.PadRight(50), 50)
                            Else
                                .PietAcctclass = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(50), 50)
                            End If
                            ' The position number is six wide in both layouts. The two error flags
                            ' that follow are one character each.
                            If Not (PietPositNo Is Nothing) Then
                                .PietPositNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PietPositNo.PadRight(6), 6)
                            Else
                                .PietPositNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(6), 6)
                            End If
                            If Not (PietPseudoErrFlag Is Nothing) Then
                                .PietPseudoErrFlag = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PietPseudoErrFlag.PadRight(1), 1)
                            Else
                                .PietPseudoErrFlag = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If Not (PietPositionErrFlag Is Nothing) Then
                                .PietPositionErrFlag = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PietPositionErrFlag.PadRight(1), 1)
                            Else
                                .PietPositionErrFlag = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' PietMiscFlag must have at least ten elements, indexes 0 to 9, which
                            ' map to PietMiscFlag_1 through PietMiscFlag_10. Each is one
                            ' character, and a missing element becomes a single space.
                            If Not (PietMiscFlag(0) Is Nothing) Then
                                .PietMiscFlag_1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PietMiscFlag(0).PadRight(1), 1)
                            Else
                                .PietMiscFlag_1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If Not (PietMiscFlag(1) Is Nothing) Then
                                .PietMiscFlag_2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PietMiscFlag(1).PadRight(1), 1)
                            Else
                                .PietMiscFlag_2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If Not (PietMiscFlag(2) Is Nothing) Then
                                .PietMiscFlag_3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PietMiscFlag(2).PadRight(1), 1)
                            Else
                                .PietMiscFlag_3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If Not (PietMiscFlag(3) Is Nothing) Then
                                .PietMiscFlag_4 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PietMiscFlag(3).PadRight(1), 1)
                            Else
                                .PietMiscFlag_4 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If Not (PietMiscFlag(4) Is Nothing) Then
                                .PietMiscFlag_5 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PietMiscFlag(4).PadRight(1), 1)
                            Else
                                .PietMiscFlag_5 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If Not (PietMiscFlag(5) Is Nothing) Then
                                .PietMiscFlag_6 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PietMiscFlag(5).PadRight(1), 1)
                            Else
                                .PietMiscFlag_6 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If Not (PietMiscFlag(6) Is Nothing) Then
                                .PietMiscFlag_7 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PietMiscFlag(6).PadRight(1), 1)
                            Else
                                .PietMiscFlag_7 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If Not (PietMiscFlag(7) Is Nothing) Then
                                .PietMiscFlag_8 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PietMiscFlag(7).PadRight(1), 1)
                            Else
                                .PietMiscFlag_8 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If Not (PietMiscFlag(8) Is Nothing) Then
                                .PietMiscFlag_9 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PietMiscFlag(8).PadRight(1), 1)
                            Else
                                .PietMiscFlag_9 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If Not (PietMiscFlag(9) Is Nothing) Then
                                .PietMiscFlag_10 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PietMiscFlag(9).PadRight(1), 1)
                            Else
                                .PietMiscFlag_10 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' PietSumdefAmt is the one amount passed with 9 and 2 rather than 5
                            ' and 2. The default branch keeps the same 9 and 2 pair.
                            .PietSumdefAmt = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(PietSumdefAmt, 9, 2)
                            ' PietBenAmt must have at least 24 elements, indexes 0 to 23, which
                            ' map to PietBenAmt_1 through PietBenAmt_24. All of them use the 5 and
                            ' 2 pair.
                            .PietBenAmt_1 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(PietBenAmt(0), 5, 2)
                            .PietBenAmt_2 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(PietBenAmt(1), 5, 2)
                            .PietBenAmt_3 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(PietBenAmt(2), 5, 2)
                            .PietBenAmt_4 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(PietBenAmt(3), 5, 2)
                            .PietBenAmt_5 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(PietBenAmt(4), 5, 2)
                            .PietBenAmt_6 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(PietBenAmt(5), 5, 2)
                            .PietBenAmt_7 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(PietBenAmt(6), 5, 2)
                            .PietBenAmt_8 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(PietBenAmt(7), 5, 2)
                            .PietBenAmt_9 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(PietBenAmt(8), 5, 2)
                            .PietBenAmt_10 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(PietBenAmt(9), 5, 2)
                            .PietBenAmt_11 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(PietBenAmt(10), 5, 2)
                            .PietBenAmt_12 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(PietBenAmt(11), 5, 2)
                            .PietBenAmt_13 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(PietBenAmt(12), 5, 2)
                            .PietBenAmt_14 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(PietBenAmt(13), 5, 2)
                            .PietBenAmt_15 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(PietBenAmt(14), 5, 2)
                            .PietBenAmt_16 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(PietBenAmt(15), 5, 2)
                            .PietBenAmt_17 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(PietBenAmt(16), 5, 2)
                            .PietBenAmt_18 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(PietBenAmt(17), 5, 2)
                            .PietBenAmt_19 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(PietBenAmt(18), 5, 2)
                            .PietBenAmt_20 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(PietBenAmt(19), 5, 2)
                            .PietBenAmt_21 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(PietBenAmt(20), 5, 2)
                            .PietBenAmt_22 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(PietBenAmt(21), 5, 2)
                            .PietBenAmt_23 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(PietBenAmt(22), 5, 2)
                            .PietBenAmt_24 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(PietBenAmt(23), 5, 2)
                            ' PietRetEarn uses the same 5 and 2 pair as the other amounts.
                            .PietRetEarn = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(PietRetEarn, 5, 2)
                            ' PietRfu is 46 characters wide in both layouts.
                            If Not (PietRfu Is Nothing) Then
                                .PietRfu = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PietRfu.PadRight(46), 46)
                            Else
                                .PietRfu = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(46), 46)
                            End If
                            .PietAuditDate = TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(PietAuditDate)
                            ' The audit time uses VarToHPUnsignedNum with 8 and 0 here, unlike the
                            ' signed converter used for the amounts. The default branch sends it
                            ' through VarToCOMP, not VarToCOMP3, with the same 8 and 0.
                            .PietAuditTime = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(PietAuditTime, 8, 0)
                            ' PietAuditId is eight wide in this layout but four in the default
                            ' one.
                            If Not (PietAuditId Is Nothing) Then
                                .PietAuditId = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PietAuditId.PadRight(8), 8)
                            Else
                                .PietAuditId = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                            End If
                            ' Assigning to the function name sets the return value. This must come
                            ' after every member above has been written, so that the record's
                            ' AsString reflects this call's values.
                            AsString = sQDBIInt.AsString
                        End With
                    Catch ex As Exception

                        ' MsgBox blocks until the user dismisses it, and only then does the
                        ' exception below reach the caller. The box shows the message and stack
                        ' trace of the original error.
                        MsgBox("Error in " + _
        FunctionName + _
        ".  Class>" + _
        cClassName + _
        " and structure>" + _
        cStructName + _
        ".  message>" + _
        ex.Message.ToString + _
        "<stacktrace>" + _
        ex.StackTrace.ToString)

                        ' The rethrown ApplicationException carries only the original message and
                        ' stack trace as text, and the original exception is not attached as its
                        ' inner exception. Callers therefore see ApplicationException whatever the
                        ' underlying error type was.
                        Throw New System.ApplicationException("Error in " + _
        FunctionName + _
        ".  Class>" + _
        cClassName + _
        " and structure>" + _
        cStructName + _
        ".  message>" + _
        ex.Message.ToString + _
        "<stacktrace>" + _
        ex.StackTrace.ToString)

                    End Try

                ' The default layout, used for every format name other than QDBI after trimming
                ' and upper-casing, including an empty one.
                Case Else

                    ' As in the first branch, the Try covers every conversion and the final
                    ' AsString call.
                    Try
                        ' Fills sHPInt member by member in the same way the first branch fills
                        ' sQDBIInt, overwriting what an earlier call left there.
                        With sHPInt
                            If Not (PietDiSsn Is Nothing) Then
                                ' Here PietDiSsn is plain two-character text, not the
                                ' three-character InflateString value of the QDBI layout.
                                .PietDiSsn = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PietDiSsn.PadRight(2), 2)
                            Else
                                .PietDiSsn = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' PietSsn0, PietSsn and PietDiNo are written only in this layout, with
                            ' widths 1, 9 and 2.
                            If Not (PietSsn0 Is Nothing) Then
                                .PietSsn0 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PietSsn0.PadRight(1), 1)
                            Else
                                .PietSsn0 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If Not (PietSsn Is Nothing) Then
                                .PietSsn = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PietSsn.PadRight(9), 9)
                            Else
                                .PietSsn = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(9), 9)
                            End If
                            If Not (PietDiNo Is Nothing) Then
                                .PietDiNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PietDiNo.PadRight(2), 2)
                            Else
                                .PietDiNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Not (PietYrNo Is Nothing) Then
                                ' PietYrNo is two characters here. A four-character value is not
                                ' cut by PadRight(2) and reaches the helper at full length
                                ' together with the width 2.
                                .PietYrNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PietYrNo.PadRight(2), 2)
                            Else
                                .PietYrNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Not (PietId Is Nothing) Then
                                .PietId = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PietId.PadRight(4), 4)
                            Else
                                .PietId = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If
                            ' PietSsn02 exists only in this layout, as a single character placed
                            ' before PietSsn2.
                            If Not (PietSsn02 Is Nothing) Then
                                .PietSsn02 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PietSsn02.PadRight(1), 1)
                            Else
                                .PietSsn02 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If Not (PietSsn2 Is Nothing) Then
                                .PietSsn2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PietSsn2.PadRight(9), 9)
                            Else
                                .PietSsn2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(9), 9)
                            End If
                            If Not (PietSeq Is Nothing) Then
                                .PietSeq = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PietSeq.PadRight(2), 2)
                            Else
                                .PietSeq = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Not (PietSeqNo Is Nothing) Then
                                .PietSeqNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PietSeqNo.PadRight(2), 2)
                            Else
                                .PietSeqNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Not (PietJobNo Is Nothing) Then
                                .PietJobNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PietJobNo.PadRight(4), 4)
                            Else
                                .PietJobNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If
                            If Not (PietPayType Is Nothing) Then
                                .PietPayType = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PietPayType.PadRight(1), 1)
                            Else
                                .PietPayType = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If Not (PietPayType2 Is Nothing) Then
                                .PietPayType2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PietPayType2.PadRight(1), 1)
                            Else
                                .PietPayType2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Numeric members use VarToCOMP3 here with the same argument pairs the
                            ' QDBI branch passes to VarToQDBISignedNum: 5 and 2 for the pay rate,
                            ' 3 and 4 for the percentage.
                            .PietPayRate = TELTANORNetBase.QSSHPNET.VarToCOMP3(PietPayRate, 5, 2)
                            .PietPctWorked = TELTANORNetBase.QSSHPNET.VarToCOMP3(PietPctWorked, 3, 4)
                            If Not (PietRetCode Is Nothing) Then
                                .PietRetCode = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PietRetCode.PadRight(1), 1)
                            Else
                                .PietRetCode = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If Not (PietRetOvCode Is Nothing) Then
                                .PietRetOvCode = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PietRetOvCode.PadRight(1), 1)
                            Else
                                .PietRetOvCode = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If Not (PietContCode Is Nothing) Then
                                .PietContCode = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PietContCode.PadRight(1), 1)
                            Else
                                .PietContCode = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If Not (PietContCode2 Is Nothing) Then
                                .PietContCode2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PietContCode2.PadRight(1), 1)
                            Else
                                .PietContCode2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If Not (PietSpCode Is Nothing) Then
                                .PietSpCode = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PietSpCode.PadRight(2), 2)
                            Else
                                .PietSpCode = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Not (PietPayFreq Is Nothing) Then
                                .PietPayFreq = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PietPayFreq.PadRight(2), 2)
                            Else
                                .PietPayFreq = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' Dates use VBDateToCOMP in this layout, with no Nothing check, the
                            ' same as in the other branch.
                            .PietAssignDate = TELTANORNetBase.QSSHPNET.VBDateToCOMP(PietAssignDate)
                            If Not (PietFund Is Nothing) Then
                                .PietFund = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PietFund.PadRight(8), 8)
                            Else
                                .PietFund = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                            End If
                            If Not (PietObject Is Nothing) Then
                                .PietObject = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PietObject.PadRight(8), 8)
                            Else
                                .PietObject = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                            End If
                            If Not (PietProgram Is Nothing) Then
                                .PietProgram = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PietProgram.PadRight(8), 8)
                            Else
                                .PietProgram = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                            End If
                            If Not (PietLocation Is Nothing) Then
                                .PietLocation = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PietLocation.PadRight(8), 8)
                            Else
                                .PietLocation = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                            End If
                            ' The same array rule applies here: PietAdjPayCode needs at least
                            ' three elements, or the index fails inside the Try.
                            If Not (PietAdjPayCode(0) Is Nothing) Then
                                .PietAdjPayCode_1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PietAdjPayCode(0).PadRight(4), 4)
                            Else
                                .PietAdjPayCode_1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If
                            If Not (PietAdjPayCode(1) Is Nothing) Then
                                .PietAdjPayCode_2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PietAdjPayCode(1).PadRight(4), 4)
                            Else
                                .PietAdjPayCode_2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If
                            If Not (PietAdjPayCode(2) Is Nothing) Then
                                .PietAdjPayCode_3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PietAdjPayCode(2).PadRight(4), 4)
                            Else
                                .PietAdjPayCode_3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If
                            ' Units and amounts go through VarToCOMP3 with 5 and 2, and each array
                            ' must hold at least three elements.
                            .PietAdjUnits_1 = TELTANORNetBase.QSSHPNET.VarToCOMP3(PietAdjUnits(0), 5, 2)
                            .PietAdjUnits_2 = TELTANORNetBase.QSSHPNET.VarToCOMP3(PietAdjUnits(1), 5, 2)
                            .PietAdjUnits_3 = TELTANORNetBase.QSSHPNET.VarToCOMP3(PietAdjUnits(2), 5, 2)
                            .PietAdjAmount_1 = TELTANORNetBase.QSSHPNET.VarToCOMP3(PietAdjAmount(0), 5, 2)
                            .PietAdjAmount_2 = TELTANORNetBase.QSSHPNET.VarToCOMP3(PietAdjAmount(1), 5, 2)
                            .PietAdjAmount_3 = TELTANORNetBase.QSSHPNET.VarToCOMP3(PietAdjAmount(2), 5, 2)
                            .PietGross = TELTANORNetBase.QSSHPNET.VarToCOMP3(PietGross, 5, 2)
                            If Not (PietPrimeJob Is Nothing) Then
                                .PietPrimeJob = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PietPrimeJob.PadRight(4), 4)
                            Else
                                .PietPrimeJob = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If
                            If Not (PietUicCode Is Nothing) Then
                                .PietUicCode = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PietUicCode.PadRight(2), 2)
                            Else
                                .PietUicCode = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Not (PietMemberCode Is Nothing) Then
                                .PietMemberCode = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PietMemberCode.PadRight(2), 2)
                            Else
                                .PietMemberCode = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Not (PietPseudoCode Is Nothing) Then
                                ' Twelve characters in this layout against 24 in the QDBI one.
                                .PietPseudoCode = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PietPseudoCode.PadRight(12), 12)
                            Else
                                .PietPseudoCode = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(12), 12)
                            End If
                            If Not (PietAcctclass Is Nothing) Then
                                ' Forty characters here against 50 in the QDBI layout.
                                .PietAcctclass = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PietAcctclass.PadRight(40), 40)
                            Else
                                .PietAcctclass = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(40), 40)
                            End If
                            If Not (PietPositNo Is Nothing) Then
                                .PietPositNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PietPositNo.PadRight(6), 6)
                            Else
                                .PietPositNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(6), 6)
                            End If
                            If Not (PietPseudoErrFlag Is Nothing) Then
                                .PietPseudoErrFlag = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PietPseudoErrFlag.PadRight(1), 1)
                            Else
                                .PietPseudoErrFlag = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If Not (PietPositionErrFlag Is Nothing) Then
                                .PietPositionErrFlag = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PietPositionErrFlag.PadRight(1), 1)
                            Else
                                .PietPositionErrFlag = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' As in the first branch, PietMiscFlag must hold ten elements, each
                            ' written as one character.
                            If Not (PietMiscFlag(0) Is Nothing) Then
                                .PietMiscFlag_1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PietMiscFlag(0).PadRight(1), 1)
                            Else
                                .PietMiscFlag_1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If Not (PietMiscFlag(1) Is Nothing) Then
                                .PietMiscFlag_2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PietMiscFlag(1).PadRight(1), 1)
                            Else
                                .PietMiscFlag_2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If Not (PietMiscFlag(2) Is Nothing) Then
                                .PietMiscFlag_3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PietMiscFlag(2).PadRight(1), 1)
                            Else
                                .PietMiscFlag_3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If Not (PietMiscFlag(3) Is Nothing) Then
                                .PietMiscFlag_4 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PietMiscFlag(3).PadRight(1), 1)
                            Else
                                .PietMiscFlag_4 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If Not (PietMiscFlag(4) Is Nothing) Then
                                .PietMiscFlag_5 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PietMiscFlag(4).PadRight(1), 1)
                            Else
                                .PietMiscFlag_5 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If Not (PietMiscFlag(5) Is Nothing) Then
                                .PietMiscFlag_6 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PietMiscFlag(5).PadRight(1), 1)
                            Else
                                .PietMiscFlag_6 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If Not (PietMiscFlag(6) Is Nothing) Then
                                .PietMiscFlag_7 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PietMiscFlag(6).PadRight(1), 1)
                            Else
                                .PietMiscFlag_7 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If Not (PietMiscFlag(7) Is Nothing) Then
                                .PietMiscFlag_8 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PietMiscFlag(7).PadRight(1), 1)
                            Else
                                .PietMiscFlag_8 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If Not (PietMiscFlag(8) Is Nothing) Then
                                .PietMiscFlag_9 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PietMiscFlag(8).PadRight(1), 1)
                            Else
                                .PietMiscFlag_9 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If Not (PietMiscFlag(9) Is Nothing) Then
                                .PietMiscFlag_10 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PietMiscFlag(9).PadRight(1), 1)
                            Else
                                .PietMiscFlag_10 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' The 9 and 2 pair matches the QDBI branch, so both layouts give this
                            ' amount the same numeric arguments.
                            .PietSumdefAmt = TELTANORNetBase.QSSHPNET.VarToCOMP3(PietSumdefAmt, 9, 2)
                            ' PietBenAmt again needs 24 elements, indexes 0 to 23, converted with
                            ' VarToCOMP3 using 5 and 2.
                            .PietBenAmt_1 = TELTANORNetBase.QSSHPNET.VarToCOMP3(PietBenAmt(0), 5, 2)
                            .PietBenAmt_2 = TELTANORNetBase.QSSHPNET.VarToCOMP3(PietBenAmt(1), 5, 2)
                            .PietBenAmt_3 = TELTANORNetBase.QSSHPNET.VarToCOMP3(PietBenAmt(2), 5, 2)
                            .PietBenAmt_4 = TELTANORNetBase.QSSHPNET.VarToCOMP3(PietBenAmt(3), 5, 2)
                            .PietBenAmt_5 = TELTANORNetBase.QSSHPNET.VarToCOMP3(PietBenAmt(4), 5, 2)
                            .PietBenAmt_6 = TELTANORNetBase.QSSHPNET.VarToCOMP3(PietBenAmt(5), 5, 2)
                            .PietBenAmt_7 = TELTANORNetBase.QSSHPNET.VarToCOMP3(PietBenAmt(6), 5, 2)
                            .PietBenAmt_8 = TELTANORNetBase.QSSHPNET.VarToCOMP3(PietBenAmt(7), 5, 2)
                            .PietBenAmt_9 = TELTANORNetBase.QSSHPNET.VarToCOMP3(PietBenAmt(8), 5, 2)
                            .PietBenAmt_10 = TELTANORNetBase.QSSHPNET.VarToCOMP3(PietBenAmt(9), 5, 2)
                            .PietBenAmt_11 = TELTANORNetBase.QSSHPNET.VarToCOMP3(PietBenAmt(10), 5, 2)
                            .PietBenAmt_12 = TELTANORNetBase.QSSHPNET.VarToCOMP3(PietBenAmt(11), 5, 2)
                            .PietBenAmt_13 = TELTANORNetBase.QSSHPNET.VarToCOMP3(PietBenAmt(12), 5, 2)
                            .PietBenAmt_14 = TELTANORNetBase.QSSHPNET.VarToCOMP3(PietBenAmt(13), 5, 2)
                            .PietBenAmt_15 = TELTANORNetBase.QSSHPNET.VarToCOMP3(PietBenAmt(14), 5, 2)
                            .PietBenAmt_16 = TELTANORNetBase.QSSHPNET.VarToCOMP3(PietBenAmt(15), 5, 2)
                            .PietBenAmt_17 = TELTANORNetBase.QSSHPNET.VarToCOMP3(PietBenAmt(16), 5, 2)
                            .PietBenAmt_18 = TELTANORNetBase.QSSHPNET.VarToCOMP3(PietBenAmt(17), 5, 2)
                            .PietBenAmt_19 = TELTANORNetBase.QSSHPNET.VarToCOMP3(PietBenAmt(18), 5, 2)
                            .PietBenAmt_20 = TELTANORNetBase.QSSHPNET.VarToCOMP3(PietBenAmt(19), 5, 2)
                            .PietBenAmt_21 = TELTANORNetBase.QSSHPNET.VarToCOMP3(PietBenAmt(20), 5, 2)
                            .PietBenAmt_22 = TELTANORNetBase.QSSHPNET.VarToCOMP3(PietBenAmt(21), 5, 2)
                            .PietBenAmt_23 = TELTANORNetBase.QSSHPNET.VarToCOMP3(PietBenAmt(22), 5, 2)
                            .PietBenAmt_24 = TELTANORNetBase.QSSHPNET.VarToCOMP3(PietBenAmt(23), 5, 2)
                            .PietRetEarn = TELTANORNetBase.QSSHPNET.VarToCOMP3(PietRetEarn, 5, 2)
                            If Not (PietRfu Is Nothing) Then
                                .PietRfu = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PietRfu.PadRight(46), 46)
                            Else
                                .PietRfu = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(46), 46)
                            End If
                            .PietAuditDate = TELTANORNetBase.QSSHPNET.VBDateToCOMP(PietAuditDate)
                            ' The audit time uses VarToCOMP rather than VarToCOMP3, with 8 and 0.
                            .PietAuditTime = TELTANORNetBase.QSSHPNET.VarToCOMP(PietAuditTime, 8, 0)
                            If Not (PietAuditId Is Nothing) Then
                                ' PietAuditId is four wide here, half of the QDBI width of eight.
                                .PietAuditId = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PietAuditId.PadRight(4), 4)
                            Else
                                .PietAuditId = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If
                            ' Returns sHPInt's own string form once every member has been written
                            ' for this call.
                            AsString = sHPInt.AsString
                        End With
                    Catch ex As Exception

                        ' Same handling as the QDBI branch: a blocking message box first, then the
                        ' exception below.
                        MsgBox("Error in " + _
        FunctionName + _
        ".  Class>" + _
        cClassName + _
        " and structure>" + _
        cStructName + _
        ".  message>" + _
        ex.Message.ToString + _
        "<stacktrace>" + _
        ex.StackTrace.ToString)

                        ' The error text matches the QDBI branch, so the message does not say
                        ' which layout was being built when the failure happened.
                        Throw New System.ApplicationException("Error in " + _
        FunctionName + _
        ".  Class>" + _
        cClassName + _
        " and structure>" + _
        cStructName + _
        ".  message>" + _
        ex.Message.ToString + _
        "<stacktrace>" + _
        ex.StackTrace.ToString)

                    End Try


            End Select
        End Function
#End Region

    End Structure


End Class
