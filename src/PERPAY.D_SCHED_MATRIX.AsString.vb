' Serializes one D_SCHED_MATRIX record into a single string in one of two layouts, chosen by the
' caller's format code. Each public field of the structure is copied into one of two internal
' layout members, sQDBIInt or sHPInt. Each value passes through a QSSHPNET converter that fixes
' its width and encoding, and then that member's own AsString produces the result. Text fields
' that are Nothing become spaces before conversion, numeric fields go through converters given a
' pair of size arguments, and the repeating Amount, InserviceUnits and CollegeUnits groups are
' unrolled into 30 numbered slots each. Any failure while filling or rendering is shown in a
' message box and raised again as an ApplicationException.
Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY


    Partial Public Structure D_SCHED_MATRIX
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever


        ''' <summary>
        ''' Implements the retriever interface's AsString, so the caller gets the whole record in
        ''' one call rather than field by field, with DataFormatString picking the layout.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String _
                Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            ' ** - purpose:  to retrieve entire record at once.
            ' ** - usage:    
            ' **             DataFormatString  = "QDBI"           ; returns string from QDBI structure
            ' **             DataFormatString  = "HP"             ; returns string from HP structure
Const ERR_VB_MSGBOX As String = "Error in public AsString.  Class>PERPAY and structure>D_SCHED_MATRIX."

' Assigned only at the end of a Try that finished in one of the branches; a failure always throws,
' so Return never hands back a half-built value.
Dim SubReturnValue As String

            ' Normalizing makes the test ignore case and surrounding spaces, so " qdbi " becomes
            ' "QDBI" and takes the first branch.
            Dim xDataFormatString As String = Trim(UCase(DataFormatString))


            ' Only the normalized code QDBI selects this layout; "HP", an empty string and any
            ' unrecognized code all fall to the Else branch and get the HP layout, so an unknown
            ' code is not rejected.
            If xDataFormatString = "QDBI" Then ' String must be in QDBI format.

                ' Each branch has its own Try, and both build the error text the same way
                ' whichever layout was being filled.
                Try

                    ' Every assignment in this block targets a member of sQDBIInt, while the
                    ' right-hand sides read the structure's own public fields, which this method
                    ' only reads.
                    With sQDBIInt

                        '**  Padd unfilled alphas and decimal fields with zeros.

If IsNothing(SsDiNoR) Then
    ' PadRight cannot be called on Nothing, so a missing value is replaced by three spaces.
    ' InflateString is given width 3 and "0" as its fill argument, unlike the plain text fields
    ' below; in the HP branch this same field is only 2 wide.
    .SsDiNoR = QSSHPNET.InflateString(Space(3), 3, "0", False)
Else
                        ' PadRight only lengthens: "7" becomes "7  ", while a value longer than 3
                        ' reaches InflateString unchanged, leaving its width argument to decide
                        ' what is kept.
                        .SsDiNoR = QSSHPNET.InflateString(SsDiNoR.PadRight(3), 3, "0", False)
End If
If IsNothing(SsYrNoR) Then
    ' The year has its own converter, given 4 characters and the "XXXX" format argument, whereas
    ' the HP branch treats SsYrNoR as 2 plain characters.
    .SsYrNoR = QSSHPNET.VBStrToQDBIYear(Space(4),"XXXX")
Else
                        .SsYrNoR = QSSHPNET.VBStrToQDBIYear(SsYrNoR.PadRight(4),"XXXX")
End If
If IsNothing(SsNoR) Then
    ' The remaining text fields share one pattern: spaces of the field's width when Nothing,
    ' otherwise the value right-padded to that width, then VBStrToHPStr with the same width.
    ' Changing a width means editing the Space call, the PadRight call and the width argument
    ' together.
    .SsNoR = QSSHPNET.VBStrToHPStr(Space(2), 2)
Else
                        .SsNoR = QSSHPNET.VBStrToHPStr(SsNoR.PadRight(2), 2)
End If
If IsNothing(SsModelNoR) Then
    .SsModelNoR = QSSHPNET.VBStrToHPStr(Space(2), 2)
Else
                        .SsModelNoR = QSSHPNET.VBStrToHPStr(SsModelNoR.PadRight(2), 2)
End If
If IsNothing(SsRange) Then
    .SsRange = QSSHPNET.VBStrToHPStr(Space(4), 4)
Else
                        .SsRange = QSSHPNET.VBStrToHPStr(SsRange.PadRight(4), 4)
End If
If IsNothing(IncrementType) Then
    .IncrementType = QSSHPNET.VBStrToHPStr(Space(1), 1)
Else
                        .IncrementType = QSSHPNET.VBStrToHPStr(IncrementType.PadRight(1), 1)
End If
If IsNothing(RangeIncType) Then
    .RangeIncType = QSSHPNET.VBStrToHPStr(Space(1), 1)
Else
                        .RangeIncType = QSSHPNET.VBStrToHPStr(RangeIncType.PadRight(1), 1)
End If
                        ' Numeric fields pass the value plus two size arguments: (3,4) for
                        ' IncrementPercent, (9,2) for amounts, (5,2) for RangeIncDollar, (7,0) for
                        ' units and (8,0) for AuditTime. The HP branch repeats the same pairs with
                        ' its own converters, so the two layouts stay aligned only if both are
                        ' edited together.
                        .IncrementPercent = QSSHPNET.VarToQDBISignedNum(IncrementPercent,3,4)
                        ' Amount is read at indexes 0 to 29 into slots Amount_1 to Amount_30, an
                        ' offset of one: Amount(4) lands in Amount_5. If Amount holds fewer than
                        ' 30 elements, the index fails inside the Try and is reported by the Catch
                        ' below.
                        .Amount_1 = QSSHPNET.VarToQDBISignedNum(Amount(0),9,2)
                        .Amount_2 = QSSHPNET.VarToQDBISignedNum(Amount(1),9,2)
                        .Amount_3 = QSSHPNET.VarToQDBISignedNum(Amount(2),9,2)
                        .Amount_4 = QSSHPNET.VarToQDBISignedNum(Amount(3),9,2)
                        .Amount_5 = QSSHPNET.VarToQDBISignedNum(Amount(4),9,2)
                        .Amount_6 = QSSHPNET.VarToQDBISignedNum(Amount(5),9,2)
                        .Amount_7 = QSSHPNET.VarToQDBISignedNum(Amount(6),9,2)
                        .Amount_8 = QSSHPNET.VarToQDBISignedNum(Amount(7),9,2)
                        .Amount_9 = QSSHPNET.VarToQDBISignedNum(Amount(8),9,2)
                        .Amount_10 = QSSHPNET.VarToQDBISignedNum(Amount(9),9,2)
                        .Amount_11 = QSSHPNET.VarToQDBISignedNum(Amount(10),9,2)
                        .Amount_12 = QSSHPNET.VarToQDBISignedNum(Amount(11),9,2)
                        .Amount_13 = QSSHPNET.VarToQDBISignedNum(Amount(12),9,2)
                        .Amount_14 = QSSHPNET.VarToQDBISignedNum(Amount(13),9,2)
                        .Amount_15 = QSSHPNET.VarToQDBISignedNum(Amount(14),9,2)
                        .Amount_16 = QSSHPNET.VarToQDBISignedNum(Amount(15),9,2)
                        .Amount_17 = QSSHPNET.VarToQDBISignedNum(Amount(16),9,2)
                        .Amount_18 = QSSHPNET.VarToQDBISignedNum(Amount(17),9,2)
                        .Amount_19 = QSSHPNET.VarToQDBISignedNum(Amount(18),9,2)
                        .Amount_20 = QSSHPNET.VarToQDBISignedNum(Amount(19),9,2)
                        .Amount_21 = QSSHPNET.VarToQDBISignedNum(Amount(20),9,2)
                        .Amount_22 = QSSHPNET.VarToQDBISignedNum(Amount(21),9,2)
                        .Amount_23 = QSSHPNET.VarToQDBISignedNum(Amount(22),9,2)
                        .Amount_24 = QSSHPNET.VarToQDBISignedNum(Amount(23),9,2)
                        .Amount_25 = QSSHPNET.VarToQDBISignedNum(Amount(24),9,2)
                        .Amount_26 = QSSHPNET.VarToQDBISignedNum(Amount(25),9,2)
                        .Amount_27 = QSSHPNET.VarToQDBISignedNum(Amount(26),9,2)
                        .Amount_28 = QSSHPNET.VarToQDBISignedNum(Amount(27),9,2)
                        .Amount_29 = QSSHPNET.VarToQDBISignedNum(Amount(28),9,2)
                        .Amount_30 = QSSHPNET.VarToQDBISignedNum(Amount(29),9,2)
If IsNothing(RangeNo) Then
    ' RangeNo follows the amounts here and in the HP branch, and uses the same 4-wide text pattern
    ' as SsRange.
    .RangeNo = QSSHPNET.VBStrToHPStr(Space(4), 4)
Else
                        .RangeNo = QSSHPNET.VBStrToHPStr(RangeNo.PadRight(4), 4)
End If
                        ' Signed like the amounts, but given the smaller pair (5,2).
                        .RangeIncDollar = QSSHPNET.VarToQDBISignedNum(RangeIncDollar,5,2)
                        ' Unlike the amounts, unit counts in this layout go through the unsigned
                        ' HP converter with a second argument of 0. The slots again run one above
                        ' the index, so InserviceUnits(0) fills InserviceUnits_1.
                        .InserviceUnits_1 = QSSHPNET.VarToHPUnsignedNum(InserviceUnits(0),7,0)
                        .InserviceUnits_2 = QSSHPNET.VarToHPUnsignedNum(InserviceUnits(1),7,0)
                        .InserviceUnits_3 = QSSHPNET.VarToHPUnsignedNum(InserviceUnits(2),7,0)
                        .InserviceUnits_4 = QSSHPNET.VarToHPUnsignedNum(InserviceUnits(3),7,0)
                        .InserviceUnits_5 = QSSHPNET.VarToHPUnsignedNum(InserviceUnits(4),7,0)
                        .InserviceUnits_6 = QSSHPNET.VarToHPUnsignedNum(InserviceUnits(5),7,0)
                        .InserviceUnits_7 = QSSHPNET.VarToHPUnsignedNum(InserviceUnits(6),7,0)
                        .InserviceUnits_8 = QSSHPNET.VarToHPUnsignedNum(InserviceUnits(7),7,0)
                        .InserviceUnits_9 = QSSHPNET.VarToHPUnsignedNum(InserviceUnits(8),7,0)
                        .InserviceUnits_10 = QSSHPNET.VarToHPUnsignedNum(InserviceUnits(9),7,0)
                        .InserviceUnits_11 = QSSHPNET.VarToHPUnsignedNum(InserviceUnits(10),7,0)
                        .InserviceUnits_12 = QSSHPNET.VarToHPUnsignedNum(InserviceUnits(11),7,0)
                        .InserviceUnits_13 = QSSHPNET.VarToHPUnsignedNum(InserviceUnits(12),7,0)
                        .InserviceUnits_14 = QSSHPNET.VarToHPUnsignedNum(InserviceUnits(13),7,0)
                        .InserviceUnits_15 = QSSHPNET.VarToHPUnsignedNum(InserviceUnits(14),7,0)
                        .InserviceUnits_16 = QSSHPNET.VarToHPUnsignedNum(InserviceUnits(15),7,0)
                        .InserviceUnits_17 = QSSHPNET.VarToHPUnsignedNum(InserviceUnits(16),7,0)
                        .InserviceUnits_18 = QSSHPNET.VarToHPUnsignedNum(InserviceUnits(17),7,0)
                        .InserviceUnits_19 = QSSHPNET.VarToHPUnsignedNum(InserviceUnits(18),7,0)
                        .InserviceUnits_20 = QSSHPNET.VarToHPUnsignedNum(InserviceUnits(19),7,0)
                        .InserviceUnits_21 = QSSHPNET.VarToHPUnsignedNum(InserviceUnits(20),7,0)
                        .InserviceUnits_22 = QSSHPNET.VarToHPUnsignedNum(InserviceUnits(21),7,0)
                        .InserviceUnits_23 = QSSHPNET.VarToHPUnsignedNum(InserviceUnits(22),7,0)
                        .InserviceUnits_24 = QSSHPNET.VarToHPUnsignedNum(InserviceUnits(23),7,0)
                        .InserviceUnits_25 = QSSHPNET.VarToHPUnsignedNum(InserviceUnits(24),7,0)
                        .InserviceUnits_26 = QSSHPNET.VarToHPUnsignedNum(InserviceUnits(25),7,0)
                        .InserviceUnits_27 = QSSHPNET.VarToHPUnsignedNum(InserviceUnits(26),7,0)
                        .InserviceUnits_28 = QSSHPNET.VarToHPUnsignedNum(InserviceUnits(27),7,0)
                        .InserviceUnits_29 = QSSHPNET.VarToHPUnsignedNum(InserviceUnits(28),7,0)
                        .InserviceUnits_30 = QSSHPNET.VarToHPUnsignedNum(InserviceUnits(29),7,0)
                        ' CollegeUnits repeats the InserviceUnits pattern: 30 slots, the unsigned
                        ' converter and the (7,0) pair.
                        .CollegeUnits_1 = QSSHPNET.VarToHPUnsignedNum(CollegeUnits(0),7,0)
                        .CollegeUnits_2 = QSSHPNET.VarToHPUnsignedNum(CollegeUnits(1),7,0)
                        .CollegeUnits_3 = QSSHPNET.VarToHPUnsignedNum(CollegeUnits(2),7,0)
                        .CollegeUnits_4 = QSSHPNET.VarToHPUnsignedNum(CollegeUnits(3),7,0)
                        .CollegeUnits_5 = QSSHPNET.VarToHPUnsignedNum(CollegeUnits(4),7,0)
                        .CollegeUnits_6 = QSSHPNET.VarToHPUnsignedNum(CollegeUnits(5),7,0)
                        .CollegeUnits_7 = QSSHPNET.VarToHPUnsignedNum(CollegeUnits(6),7,0)
                        .CollegeUnits_8 = QSSHPNET.VarToHPUnsignedNum(CollegeUnits(7),7,0)
                        .CollegeUnits_9 = QSSHPNET.VarToHPUnsignedNum(CollegeUnits(8),7,0)
                        .CollegeUnits_10 = QSSHPNET.VarToHPUnsignedNum(CollegeUnits(9),7,0)
                        .CollegeUnits_11 = QSSHPNET.VarToHPUnsignedNum(CollegeUnits(10),7,0)
                        .CollegeUnits_12 = QSSHPNET.VarToHPUnsignedNum(CollegeUnits(11),7,0)
                        .CollegeUnits_13 = QSSHPNET.VarToHPUnsignedNum(CollegeUnits(12),7,0)
                        .CollegeUnits_14 = QSSHPNET.VarToHPUnsignedNum(CollegeUnits(13),7,0)
                        .CollegeUnits_15 = QSSHPNET.VarToHPUnsignedNum(CollegeUnits(14),7,0)
                        .CollegeUnits_16 = QSSHPNET.VarToHPUnsignedNum(CollegeUnits(15),7,0)
                        .CollegeUnits_17 = QSSHPNET.VarToHPUnsignedNum(CollegeUnits(16),7,0)
                        .CollegeUnits_18 = QSSHPNET.VarToHPUnsignedNum(CollegeUnits(17),7,0)
                        .CollegeUnits_19 = QSSHPNET.VarToHPUnsignedNum(CollegeUnits(18),7,0)
                        .CollegeUnits_20 = QSSHPNET.VarToHPUnsignedNum(CollegeUnits(19),7,0)
                        .CollegeUnits_21 = QSSHPNET.VarToHPUnsignedNum(CollegeUnits(20),7,0)
                        .CollegeUnits_22 = QSSHPNET.VarToHPUnsignedNum(CollegeUnits(21),7,0)
                        .CollegeUnits_23 = QSSHPNET.VarToHPUnsignedNum(CollegeUnits(22),7,0)
                        .CollegeUnits_24 = QSSHPNET.VarToHPUnsignedNum(CollegeUnits(23),7,0)
                        .CollegeUnits_25 = QSSHPNET.VarToHPUnsignedNum(CollegeUnits(24),7,0)
                        .CollegeUnits_26 = QSSHPNET.VarToHPUnsignedNum(CollegeUnits(25),7,0)
                        .CollegeUnits_27 = QSSHPNET.VarToHPUnsignedNum(CollegeUnits(26),7,0)
                        .CollegeUnits_28 = QSSHPNET.VarToHPUnsignedNum(CollegeUnits(27),7,0)
                        .CollegeUnits_29 = QSSHPNET.VarToHPUnsignedNum(CollegeUnits(28),7,0)
                        .CollegeUnits_30 = QSSHPNET.VarToHPUnsignedNum(CollegeUnits(29),7,0)
If IsNothing(AuditId) Then
    ' AuditId is 8 wide in this layout but only 4 wide in the HP branch.
    .AuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
Else
                        .AuditId = QSSHPNET.VBStrToHPStr(AuditId.PadRight(8), 8)
End If
                        ' The audit date goes through a date converter that takes no size
                        ' arguments, and the time through the unsigned converter with (8,0).
                        .AuditDate = QSSHPNET.VBDateToHPUnsignedNum(AuditDate)
                        .AuditTime = QSSHPNET.VarToHPUnsignedNum(AuditTime,8,0)
                    End With

                    ' The filled layout member renders the final string. This call sits inside the
                    ' Try, so a failure while rendering is reported the same way as a conversion
                    ' failure.
                    SubReturnValue = sQDBIInt.AsString()

                Catch ex As Exception         ' Something bad has occured, throw error back.

                    ' The modal OK-only box is shown before the rethrow, so the calling code does
                    ' not see the exception until the box is dismissed.
                    MsgBox(ERR_VB_MSGBOX & "  message>" & _
                            ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString, _
                            MsgBoxStyle.OkOnly)

                    ' The new exception carries the constant prefix, the message and the stack
                    ' trace as text only. The original exception is not attached as
                    ' InnerException, so callers see only an ApplicationException and not the
                    ' original type.
                    Throw New ApplicationException(ERR_VB_MSGBOX & "  message>" & _
                            ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

                End Try

            Else ' String must be in HP format.

                ' Reached for any code other than QDBI. This layout also writes six fields the
                ' QDBI branch never sets (SsDiNo, SsYrNo, SsNo, SsModelNo, DiNo, YrNo), and it
                ' writes SsDiNoR and SsYrNoR as 2-character text.
                Try

                    ' Shared fields follow the same sequence as the sQDBIInt block, but are
                    ' written into sHPInt instead.
                    With sHPInt

                        '**  Padd unfilled alphas and decimal fields with zeros.

If IsNothing(SsDiNoR) Then
    ' Every text field in this layout, the year included, uses the plain Space, PadRight and
    ' VBStrToHPStr pattern; no zero-fill or year converter is applied here.
    .SsDiNoR = QSSHPNET.VBStrToHPStr(Space(2), 2)
Else
                        .SsDiNoR = QSSHPNET.VBStrToHPStr(SsDiNoR.PadRight(2), 2)
End If
If IsNothing(SsYrNoR) Then
    .SsYrNoR = QSSHPNET.VBStrToHPStr(Space(2), 2)
Else
                        .SsYrNoR = QSSHPNET.VBStrToHPStr(SsYrNoR.PadRight(2), 2)
End If
If IsNothing(SsNoR) Then
    .SsNoR = QSSHPNET.VBStrToHPStr(Space(2), 2)
Else
                        .SsNoR = QSSHPNET.VBStrToHPStr(SsNoR.PadRight(2), 2)
End If
If IsNothing(SsModelNoR) Then
    .SsModelNoR = QSSHPNET.VBStrToHPStr(Space(2), 2)
Else
                        .SsModelNoR = QSSHPNET.VBStrToHPStr(SsModelNoR.PadRight(2), 2)
End If
If IsNothing(SsRange) Then
    .SsRange = QSSHPNET.VBStrToHPStr(Space(4), 4)
Else
                        .SsRange = QSSHPNET.VBStrToHPStr(SsRange.PadRight(4), 4)
End If
If IsNothing(SsDiNo) Then
    ' These unsuffixed fields have no counterpart in the QDBI block, so values held in them appear
    ' only in HP output.
    .SsDiNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
Else
                        .SsDiNo = QSSHPNET.VBStrToHPStr(SsDiNo.PadRight(2), 2)
End If
If IsNothing(SsYrNo) Then
    .SsYrNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
Else
                        .SsYrNo = QSSHPNET.VBStrToHPStr(SsYrNo.PadRight(2), 2)
End If
If IsNothing(SsNo) Then
    .SsNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
Else
                        .SsNo = QSSHPNET.VBStrToHPStr(SsNo.PadRight(2), 2)
End If
If IsNothing(SsModelNo) Then
    .SsModelNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
Else
                        .SsModelNo = QSSHPNET.VBStrToHPStr(SsModelNo.PadRight(2), 2)
End If
If IsNothing(DiNo) Then
    .DiNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
Else
                        .DiNo = QSSHPNET.VBStrToHPStr(DiNo.PadRight(2), 2)
End If
If IsNothing(YrNo) Then
    .YrNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
Else
                        .YrNo = QSSHPNET.VBStrToHPStr(YrNo.PadRight(2), 2)
End If
If IsNothing(IncrementType) Then
    .IncrementType = QSSHPNET.VBStrToHPStr(Space(1), 1)
Else
                        .IncrementType = QSSHPNET.VBStrToHPStr(IncrementType.PadRight(1), 1)
End If
If IsNothing(RangeIncType) Then
    .RangeIncType = QSSHPNET.VBStrToHPStr(Space(1), 1)
Else
                        .RangeIncType = QSSHPNET.VBStrToHPStr(RangeIncType.PadRight(1), 1)
End If
                        ' In this layout the percent, the amounts, RangeIncDollar and the unit
                        ' counts are all encoded by VarToCOMP3 with the same size pairs as the
                        ' QDBI branch. The QDBI branch uses separate signed and unsigned
                        ' converters for these fields.
                        .IncrementPercent = QSSHPNET.VarToCOMP3(IncrementPercent,3,4)
                        ' Index k fills slot k+1 for k from 0 to 29, exactly as in the QDBI
                        ' branch.
                        .Amount_1 = QSSHPNET.VarToCOMP3(Amount(0),9,2)
                        .Amount_2 = QSSHPNET.VarToCOMP3(Amount(1),9,2)
                        .Amount_3 = QSSHPNET.VarToCOMP3(Amount(2),9,2)
                        .Amount_4 = QSSHPNET.VarToCOMP3(Amount(3),9,2)
                        .Amount_5 = QSSHPNET.VarToCOMP3(Amount(4),9,2)
                        .Amount_6 = QSSHPNET.VarToCOMP3(Amount(5),9,2)
                        .Amount_7 = QSSHPNET.VarToCOMP3(Amount(6),9,2)
                        .Amount_8 = QSSHPNET.VarToCOMP3(Amount(7),9,2)
                        .Amount_9 = QSSHPNET.VarToCOMP3(Amount(8),9,2)
                        .Amount_10 = QSSHPNET.VarToCOMP3(Amount(9),9,2)
                        .Amount_11 = QSSHPNET.VarToCOMP3(Amount(10),9,2)
                        .Amount_12 = QSSHPNET.VarToCOMP3(Amount(11),9,2)
                        .Amount_13 = QSSHPNET.VarToCOMP3(Amount(12),9,2)
                        .Amount_14 = QSSHPNET.VarToCOMP3(Amount(13),9,2)
                        .Amount_15 = QSSHPNET.VarToCOMP3(Amount(14),9,2)
                        .Amount_16 = QSSHPNET.VarToCOMP3(Amount(15),9,2)
                        .Amount_17 = QSSHPNET.VarToCOMP3(Amount(16),9,2)
                        .Amount_18 = QSSHPNET.VarToCOMP3(Amount(17),9,2)
                        .Amount_19 = QSSHPNET.VarToCOMP3(Amount(18),9,2)
                        .Amount_20 = QSSHPNET.VarToCOMP3(Amount(19),9,2)
                        .Amount_21 = QSSHPNET.VarToCOMP3(Amount(20),9,2)
                        .Amount_22 = QSSHPNET.VarToCOMP3(Amount(21),9,2)
                        .Amount_23 = QSSHPNET.VarToCOMP3(Amount(22),9,2)
                        .Amount_24 = QSSHPNET.VarToCOMP3(Amount(23),9,2)
                        .Amount_25 = QSSHPNET.VarToCOMP3(Amount(24),9,2)
                        .Amount_26 = QSSHPNET.VarToCOMP3(Amount(25),9,2)
                        .Amount_27 = QSSHPNET.VarToCOMP3(Amount(26),9,2)
                        .Amount_28 = QSSHPNET.VarToCOMP3(Amount(27),9,2)
                        .Amount_29 = QSSHPNET.VarToCOMP3(Amount(28),9,2)
                        .Amount_30 = QSSHPNET.VarToCOMP3(Amount(29),9,2)
If IsNothing(RangeNo) Then
    ' Same 4-wide text handling for RangeNo as in the QDBI branch.
    .RangeNo = QSSHPNET.VBStrToHPStr(Space(4), 4)
Else
                        .RangeNo = QSSHPNET.VBStrToHPStr(RangeNo.PadRight(4), 4)
End If
                        ' Keeps the (5,2) pair used by the QDBI branch.
                        .RangeIncDollar = QSSHPNET.VarToCOMP3(RangeIncDollar,5,2)
                        ' Unit counts use VarToCOMP3 with (7,0) here, where the QDBI branch used
                        ' the unsigned HP converter.
                        .InserviceUnits_1 = QSSHPNET.VarToCOMP3(InserviceUnits(0),7,0)
                        .InserviceUnits_2 = QSSHPNET.VarToCOMP3(InserviceUnits(1),7,0)
                        .InserviceUnits_3 = QSSHPNET.VarToCOMP3(InserviceUnits(2),7,0)
                        .InserviceUnits_4 = QSSHPNET.VarToCOMP3(InserviceUnits(3),7,0)
                        .InserviceUnits_5 = QSSHPNET.VarToCOMP3(InserviceUnits(4),7,0)
                        .InserviceUnits_6 = QSSHPNET.VarToCOMP3(InserviceUnits(5),7,0)
                        .InserviceUnits_7 = QSSHPNET.VarToCOMP3(InserviceUnits(6),7,0)
                        .InserviceUnits_8 = QSSHPNET.VarToCOMP3(InserviceUnits(7),7,0)
                        .InserviceUnits_9 = QSSHPNET.VarToCOMP3(InserviceUnits(8),7,0)
                        .InserviceUnits_10 = QSSHPNET.VarToCOMP3(InserviceUnits(9),7,0)
                        .InserviceUnits_11 = QSSHPNET.VarToCOMP3(InserviceUnits(10),7,0)
                        .InserviceUnits_12 = QSSHPNET.VarToCOMP3(InserviceUnits(11),7,0)
                        .InserviceUnits_13 = QSSHPNET.VarToCOMP3(InserviceUnits(12),7,0)
                        .InserviceUnits_14 = QSSHPNET.VarToCOMP3(InserviceUnits(13),7,0)
                        .InserviceUnits_15 = QSSHPNET.VarToCOMP3(InserviceUnits(14),7,0)
                        .InserviceUnits_16 = QSSHPNET.VarToCOMP3(InserviceUnits(15),7,0)
                        .InserviceUnits_17 = QSSHPNET.VarToCOMP3(InserviceUnits(16),7,0)
                        .InserviceUnits_18 = QSSHPNET.VarToCOMP3(InserviceUnits(17),7,0)
                        .InserviceUnits_19 = QSSHPNET.VarToCOMP3(InserviceUnits(18),7,0)
                        .InserviceUnits_20 = QSSHPNET.VarToCOMP3(InserviceUnits(19),7,0)
                        .InserviceUnits_21 = QSSHPNET.VarToCOMP3(InserviceUnits(20),7,0)
                        .InserviceUnits_22 = QSSHPNET.VarToCOMP3(InserviceUnits(21),7,0)
                        .InserviceUnits_23 = QSSHPNET.VarToCOMP3(InserviceUnits(22),7,0)
                        .InserviceUnits_24 = QSSHPNET.VarToCOMP3(InserviceUnits(23),7,0)
                        .InserviceUnits_25 = QSSHPNET.VarToCOMP3(InserviceUnits(24),7,0)
                        .InserviceUnits_26 = QSSHPNET.VarToCOMP3(InserviceUnits(25),7,0)
                        .InserviceUnits_27 = QSSHPNET.VarToCOMP3(InserviceUnits(26),7,0)
                        .InserviceUnits_28 = QSSHPNET.VarToCOMP3(InserviceUnits(27),7,0)
                        .InserviceUnits_29 = QSSHPNET.VarToCOMP3(InserviceUnits(28),7,0)
                        .InserviceUnits_30 = QSSHPNET.VarToCOMP3(InserviceUnits(29),7,0)
                        ' Same 30-slot, one-above-index mapping as InserviceUnits.
                        .CollegeUnits_1 = QSSHPNET.VarToCOMP3(CollegeUnits(0),7,0)
                        .CollegeUnits_2 = QSSHPNET.VarToCOMP3(CollegeUnits(1),7,0)
                        .CollegeUnits_3 = QSSHPNET.VarToCOMP3(CollegeUnits(2),7,0)
                        .CollegeUnits_4 = QSSHPNET.VarToCOMP3(CollegeUnits(3),7,0)
                        .CollegeUnits_5 = QSSHPNET.VarToCOMP3(CollegeUnits(4),7,0)
                        .CollegeUnits_6 = QSSHPNET.VarToCOMP3(CollegeUnits(5),7,0)
                        .CollegeUnits_7 = QSSHPNET.VarToCOMP3(CollegeUnits(6),7,0)
                        .CollegeUnits_8 = QSSHPNET.VarToCOMP3(CollegeUnits(7),7,0)
                        .CollegeUnits_9 = QSSHPNET.VarToCOMP3(CollegeUnits(8),7,0)
                        .CollegeUnits_10 = QSSHPNET.VarToCOMP3(CollegeUnits(9),7,0)
                        .CollegeUnits_11 = QSSHPNET.VarToCOMP3(CollegeUnits(10),7,0)
                        .CollegeUnits_12 = QSSHPNET.VarToCOMP3(CollegeUnits(11),7,0)
                        .CollegeUnits_13 = QSSHPNET.VarToCOMP3(CollegeUnits(12),7,0)
                        .CollegeUnits_14 = QSSHPNET.VarToCOMP3(CollegeUnits(13),7,0)
                        .CollegeUnits_15 = QSSHPNET.VarToCOMP3(CollegeUnits(14),7,0)
                        .CollegeUnits_16 = QSSHPNET.VarToCOMP3(CollegeUnits(15),7,0)
                        .CollegeUnits_17 = QSSHPNET.VarToCOMP3(CollegeUnits(16),7,0)
                        .CollegeUnits_18 = QSSHPNET.VarToCOMP3(CollegeUnits(17),7,0)
                        .CollegeUnits_19 = QSSHPNET.VarToCOMP3(CollegeUnits(18),7,0)
                        .CollegeUnits_20 = QSSHPNET.VarToCOMP3(CollegeUnits(19),7,0)
                        .CollegeUnits_21 = QSSHPNET.VarToCOMP3(CollegeUnits(20),7,0)
                        .CollegeUnits_22 = QSSHPNET.VarToCOMP3(CollegeUnits(21),7,0)
                        .CollegeUnits_23 = QSSHPNET.VarToCOMP3(CollegeUnits(22),7,0)
                        .CollegeUnits_24 = QSSHPNET.VarToCOMP3(CollegeUnits(23),7,0)
                        .CollegeUnits_25 = QSSHPNET.VarToCOMP3(CollegeUnits(24),7,0)
                        .CollegeUnits_26 = QSSHPNET.VarToCOMP3(CollegeUnits(25),7,0)
                        .CollegeUnits_27 = QSSHPNET.VarToCOMP3(CollegeUnits(26),7,0)
                        .CollegeUnits_28 = QSSHPNET.VarToCOMP3(CollegeUnits(27),7,0)
                        .CollegeUnits_29 = QSSHPNET.VarToCOMP3(CollegeUnits(28),7,0)
                        .CollegeUnits_30 = QSSHPNET.VarToCOMP3(CollegeUnits(29),7,0)
If IsNothing(AuditId) Then
    ' PadRight(4) leaves a longer ID such as "ABCDEF" at 6 characters, so the converter's width
    ' argument of 4 decides the result; the QDBI branch allows 8.
    .AuditId = QSSHPNET.VBStrToHPStr(Space(4), 4)
Else
                        .AuditId = QSSHPNET.VBStrToHPStr(AuditId.PadRight(4), 4)
End If
                        ' Date and time use the COMP converters rather than COMP3, and AuditTime
                        ' keeps the (8,0) pair from the QDBI branch.
                        .AuditDate = QSSHPNET.VBDateToCOMP(AuditDate)
                        .AuditTime = QSSHPNET.VarToCOMP(AuditTime,8,0)
                    End With

                    ' Renders the HP layout from the filled sHPInt member, inside the Try for the
                    ' same reason as in the QDBI branch.
                    SubReturnValue = sHPInt.AsString()

                Catch ex As Exception         ' Something bad has occured, throw error back.

                    ' Handled exactly as in the QDBI branch. The same ERR_VB_MSGBOX prefix appears
                    ' in the box and in the exception, so the text does not say which layout
                    ' failed.
                    MsgBox(ERR_VB_MSGBOX & "  message>" & _
                            ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString, _
                            MsgBoxStyle.OkOnly)

                    Throw New ApplicationException(ERR_VB_MSGBOX & "  message>" & _
                            ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

                End Try

            End If

' The only exit point, reached only when the chosen branch finished without an exception.
Return SubReturnValue

        End Function


    End Structure

End Class
