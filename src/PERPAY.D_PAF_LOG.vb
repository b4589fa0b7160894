' Flattens one D_PAF_LOG record into a single fixed-width string, in one of two layouts picked by
' the format name passed to AsString. Each field is copied into the matching member of either
' sQDBIInt or sHPInt, then that member's own AsString produces the result. Text fields are
' right-padded to their width, and missing ones become blanks. Numbers and dates go through
' conversion helpers that are given the target width. The two layouts differ in field set, widths
' and encoders, so a change to one branch does not carry over to the other.
Option Strict Off
Imports LorroZo.TELTANORNetBase.QSSHPNET


Partial Public Class PERPAY

#Region " MasterFile D_PAF_LOG  "
    Partial Public Structure D_PAF_LOG
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Part of the IMasterfileRetriever contract. Every field is rewritten on each call, so the
        ''' result never depends on an earlier call. Any failure while building the record becomes
        ''' an ApplicationException, and no partial string is returned.
        ''' </summary>
        Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString

            Dim returnValue As String
            Dim tmpValue As String

            ' The format name is matched after trimming and upper-casing, so " qdbi " picks the
            ' same layout as "QDBI". Any other value, including an empty string, selects the
            ' second layout.
            tmpValue = Trim(UCase(DataFormatString))

            ' QDBI layout: DiNo is three wide, there is no DiSsn or Filler, all twelve FieldValue
            ' slots are used, AuditId is eight wide, and dates and AuditTime use the HP
            ' unsigned-number encoders.
            If tmpValue = "QDBI" Then

                Try

                    With sQDBIInt

                        If (Not DiNo Is Nothing) Then
                            ' Unlike the other text fields, DiNo is padded and then handed to
                            ' InflateString with a "0" argument rather than to VBStrToHPStr. A
                            ' missing DiNo sends three blanks down the same path.
                            .DiNo = InflateString(DiNo.PadRight(3), 3, "0", False)
                        Else
                            .DiNo = InflateString(Space(3), 3, "0", False)
                        End If
                        ' Ssn goes in as a 9-digit unsigned number with 0 decimals. In the second
                        ' layout it keeps the same width and encoder, so both layouts agree on
                        ' this field.
                        .Ssn = VarToHPUnsignedNum(Ssn, 9, 0)
                        ' PadRight only lengthens: "AB" becomes "AB  ", while a value longer than
                        ' four is passed through whole and the width argument is left to settle
                        ' it. A Nothing PafCode is replaced by four spaces, so the slot keeps its
                        ' width.
                        If (Not PafCode Is Nothing) Then
                            .PafCode = VBStrToHPStr(PafCode.PadRight(4), 4)
                        Else
                            .PafCode = VBStrToHPStr(Space(4), 4)
                        End If
                        .Position = VarToHPUnsignedNum(Position, 6, 0)
                        ' Both dates use the same converter here. The second layout encodes them
                        ' with VBDateToCOMP instead, so the two layouts do not share a date
                        ' encoding.
                        .EffectiveDate = VBDateToHPUnsignedNum(EffectiveDate)
                        .BoardDate = VBDateToHPUnsignedNum(BoardDate)
                        If (Not BaPrintFlag Is Nothing) Then
                            .BaPrintFlag = VBStrToHPStr(BaPrintFlag.PadRight(1), 1)
                        Else
                            .BaPrintFlag = VBStrToHPStr(Space(1), 1)
                        End If
                        If (Not AfPrintFlag Is Nothing) Then
                            .AfPrintFlag = VBStrToHPStr(AfPrintFlag.PadRight(1), 1)
                        Else
                            .AfPrintFlag = VBStrToHPStr(Space(1), 1)
                        End If
                        If (Not Source Is Nothing) Then
                            .Source = VBStrToHPStr(Source.PadRight(2), 2)
                        Else
                            .Source = VBStrToHPStr(Space(2), 2)
                        End If
                        ' FieldValue is read by zero-based index 0 to 11 into the members
                        ' FieldValue_1 to FieldValue_12, each 20 wide. An element that is Nothing
                        ' becomes 20 blanks.
                        If (Not FieldValue(0) Is Nothing) Then
                            .FieldValue_1 = VBStrToHPStr(FieldValue(0).PadRight(20), 20)
                        Else
                            .FieldValue_1 = VBStrToHPStr(Space(20), 20)
                        End If
                        If (Not FieldValue(1) Is Nothing) Then
                            .FieldValue_2 = VBStrToHPStr(FieldValue(1).PadRight(20), 20)
                        Else
                            .FieldValue_2 = VBStrToHPStr(Space(20), 20)
                        End If
                        If (Not FieldValue(2) Is Nothing) Then
                            .FieldValue_3 = VBStrToHPStr(FieldValue(2).PadRight(20), 20)
                        Else
                            .FieldValue_3 = VBStrToHPStr(Space(20), 20)
                        End If
                        If (Not FieldValue(3) Is Nothing) Then
                            .FieldValue_4 = VBStrToHPStr(FieldValue(3).PadRight(20), 20)
                        Else
                            .FieldValue_4 = VBStrToHPStr(Space(20), 20)
                        End If
                        If (Not FieldValue(4) Is Nothing) Then
                            .FieldValue_5 = VBStrToHPStr(FieldValue(4).PadRight(20), 20)
                        Else
                            .FieldValue_5 = VBStrToHPStr(Space(20), 20)
                        End If
                        If (Not FieldValue(5) Is Nothing) Then
                            .FieldValue_6 = VBStrToHPStr(FieldValue(5).PadRight(20), 20)
                        Else
                            .FieldValue_6 = VBStrToHPStr(Space(20), 20)
                        End If
                        If (Not FieldValue(6) Is Nothing) Then
                            .FieldValue_7 = VBStrToHPStr(FieldValue(6).PadRight(20), 20)
                        Else
                            .FieldValue_7 = VBStrToHPStr(Space(20), 20)
                        End If
                        If (Not FieldValue(7) Is Nothing) Then
                            .FieldValue_8 = VBStrToHPStr(FieldValue(7).PadRight(20), 20)
                        Else
                            .FieldValue_8 = VBStrToHPStr(Space(20), 20)
                        End If
                        If (Not FieldValue(8) Is Nothing) Then
                            .FieldValue_9 = VBStrToHPStr(FieldValue(8).PadRight(20), 20)
                        Else
                            .FieldValue_9 = VBStrToHPStr(Space(20), 20)
                        End If
                        If (Not FieldValue(9) Is Nothing) Then
                            .FieldValue_10 = VBStrToHPStr(FieldValue(9).PadRight(20), 20)
                        Else
                            .FieldValue_10 = VBStrToHPStr(Space(20), 20)
                        End If
                        If (Not FieldValue(10) Is Nothing) Then
                            .FieldValue_11 = VBStrToHPStr(FieldValue(10).PadRight(20), 20)
                        Else
                            .FieldValue_11 = VBStrToHPStr(Space(20), 20)
                        End If
                        If (Not FieldValue(11) Is Nothing) Then
                            .FieldValue_12 = VBStrToHPStr(FieldValue(11).PadRight(20), 20)
                        Else
                            .FieldValue_12 = VBStrToHPStr(Space(20), 20)
                        End If
                        If (Not RefNo Is Nothing) Then
                            .RefNo = VBStrToHPStr(RefNo.PadRight(8), 8)
                        Else
                            .RefNo = VBStrToHPStr(Space(8), 8)
                        End If
                        ' AuditId takes 8 characters in this layout but only 4 in the second, so
                        ' the same value can fit in one layout and not in the other.
                        If (Not AuditId Is Nothing) Then
                            .AuditId = VBStrToHPStr(AuditId.PadRight(8), 8)
                        Else
                            .AuditId = VBStrToHPStr(Space(8), 8)
                        End If
                        .AuditDate = VBDateToHPUnsignedNum(AuditDate)
                        ' AuditTime is written as an 8-digit unsigned number with no decimals. The
                        ' second layout keeps the 8 digits but uses VarToCOMP.
                        .AuditTime = VarToHPUnsignedNum(AuditTime, 8, 0)
                        ' The result comes from the filled member's own AsString, so field order
                        ' and total length are set by that member, not by the order of the
                        ' assignments above.
                        returnValue = sQDBIInt.AsString()

                    End With

                Catch excpt As Exception

                    ' The message box blocks until the user dismisses it, and only then is the
                    ' exception thrown. The new exception carries the original message and stack
                    ' trace as text only, so callers see ApplicationException rather than the
                    ' original exception type.
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>D_PAF_LOG.  message>" & excpt.Message.ToString & "<stacktrace>" & excpt.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>D_PAF_LOG.  message>" & excpt.Message.ToString & "<stacktrace>" & excpt.StackTrace.ToString)

                End Try

            Else

                Try

                    ' Second layout: DiNo and DiSsn are two wide each and there is a one-digit
                    ' Filler. Only FieldValue(0) to FieldValue(5) are written, so any values in
                    ' later slots are left out of this record.
                    With sHPInt

                        If (Not DiNo Is Nothing) Then
                            .DiNo = VBStrToHPStr(DiNo.PadRight(2), 2)
                        Else
                            .DiNo = VBStrToHPStr(Space(2), 2)
                        End If
                        ' DiSsn appears only in this layout and follows the same rule:
                        ' right-padded to two, or two blanks when Nothing.
                        If (Not DiSsn Is Nothing) Then
                            .DiSsn = VBStrToHPStr(DiSsn.PadRight(2), 2)
                        Else
                            .DiSsn = VBStrToHPStr(Space(2), 2)
                        End If
                        ' Filler is encoded as a single unsigned digit with no decimals, taken
                        ' from the structure's own Filler value.
                        .Filler = VarToHPUnsignedNum(Filler, 1, 0)
                        .Ssn = VarToHPUnsignedNum(Ssn, 9, 0)
                        If (Not PafCode Is Nothing) Then
                            .PafCode = VBStrToHPStr(PafCode.PadRight(4), 4)
                        Else
                            .PafCode = VBStrToHPStr(Space(4), 4)
                        End If
                        .Position = VarToHPUnsignedNum(Position, 6, 0)
                        ' VBDateToCOMP is used here for EffectiveDate, BoardDate and AuditDate
                        ' alike, in place of the unsigned-number date encoder of the QDBI branch.
                        .EffectiveDate = VBDateToCOMP(EffectiveDate)
                        .BoardDate = VBDateToCOMP(BoardDate)
                        If (Not BaPrintFlag Is Nothing) Then
                            .BaPrintFlag = VBStrToHPStr(BaPrintFlag.PadRight(1), 1)
                        Else
                            .BaPrintFlag = VBStrToHPStr(Space(1), 1)
                        End If
                        If (Not AfPrintFlag Is Nothing) Then
                            .AfPrintFlag = VBStrToHPStr(AfPrintFlag.PadRight(1), 1)
                        Else
                            .AfPrintFlag = VBStrToHPStr(Space(1), 1)
                        End If
                        If (Not Source Is Nothing) Then
                            .Source = VBStrToHPStr(Source.PadRight(2), 2)
                        Else
                            .Source = VBStrToHPStr(Space(2), 2)
                        End If
                        ' The same null-to-blank rule as in the QDBI branch applies, but it stops
                        ' at FieldValue_6, which is index 5.
                        If (Not FieldValue(0) Is Nothing) Then
                            .FieldValue_1 = VBStrToHPStr(FieldValue(0).PadRight(20), 20)
                        Else
                            .FieldValue_1 = VBStrToHPStr(Space(20), 20)
                        End If
                        If (Not FieldValue(1) Is Nothing) Then
                            .FieldValue_2 = VBStrToHPStr(FieldValue(1).PadRight(20), 20)
                        Else
                            .FieldValue_2 = VBStrToHPStr(Space(20), 20)
                        End If
                        If (Not FieldValue(2) Is Nothing) Then
                            .FieldValue_3 = VBStrToHPStr(FieldValue(2).PadRight(20), 20)
                        Else
                            .FieldValue_3 = VBStrToHPStr(Space(20), 20)
                        End If
                        If (Not FieldValue(3) Is Nothing) Then
                            .FieldValue_4 = VBStrToHPStr(FieldValue(3).PadRight(20), 20)
                        Else
                            .FieldValue_4 = VBStrToHPStr(Space(20), 20)
                        End If
                        If (Not FieldValue(4) Is Nothing) Then
                            .FieldValue_5 = VBStrToHPStr(FieldValue(4).PadRight(20), 20)
                        Else
                            .FieldValue_5 = VBStrToHPStr(Space(20), 20)
                        End If
                        If (Not FieldValue(5) Is Nothing) Then
                            .FieldValue_6 = VBStrToHPStr(FieldValue(5).PadRight(20), 20)
                        Else
                            .FieldValue_6 = VBStrToHPStr(Space(20), 20)
                        End If
                        If (Not RefNo Is Nothing) Then
                            .RefNo = VBStrToHPStr(RefNo.PadRight(8), 8)
                        Else
                            .RefNo = VBStrToHPStr(Space(8), 8)
                        End If
                        ' AuditId is right-padded to four here, so a value of eight characters,
                        ' which fits the QDBI layout, is handed to VBStrToHPStr longer than the
                        ' width it is given.
                        If (Not AuditId Is Nothing) Then
                            .AuditId = VBStrToHPStr(AuditId.PadRight(4), 4)
                        Else
                            .AuditId = VBStrToHPStr(Space(4), 4)
                        End If
                        .AuditDate = VBDateToCOMP(AuditDate)
                        ' AuditTime keeps the 8-digit, 0-decimal arguments but is converted with
                        ' VarToCOMP rather than VarToHPUnsignedNum.
                        .AuditTime = VarToCOMP(AuditTime, 8, 0)
                        returnValue = sHPInt.AsString()
                    End With

                Catch excpt As Exception

                    ' This is the same report-then-throw handling as the QDBI branch, with an
                    ' identical message, so the text does not show which layout failed.
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>D_PAF_LOG.  message>" & excpt.Message.ToString & "<stacktrace>" & excpt.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>D_PAF_LOG.  message>" & excpt.Message.ToString & "<stacktrace>" & excpt.StackTrace.ToString)

                End Try

            End If

            ' returnValue is assigned only inside the two Try blocks, and each Catch rethrows. A
            ' normal return therefore always carries one of the two built strings.
            Return (returnValue)

        End Function

    End Structure
#End Region

End Class
