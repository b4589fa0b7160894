' Serializes the D_AP_HEADER record into a fixed-layout string in one of two layouts, chosen by
' the DataFormatString argument. "QDBI" selects the sQDBIInt buffer and anything else selects the
' sHPInt buffer. Each branch copies the structure's public fields one by one into the chosen
' buffer as fixed-width character arrays, then returns that buffer's own AsString. Text fields go
' through the same pad-then-convert step. Dates and numbers go through layout-specific converter
' helpers. Any failure during conversion is shown to the user and then rethrown as an
' ApplicationException.
Imports LorroZo.TELTANORNetBase

Partial Public Class GLDSYS
#Region "Masterfile D_AP_HEADER"
    Partial Public Structure D_AP_HEADER
        Implements IMasterfileRetriever

        'Normal masterfile definition ends here. Public methods are added below.

        Public Function AsString(DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.AsString
            ' The format name is upper-cased and trimmed before comparison, so " qdbi " becomes
            ' "QDBI" and takes the first branch. Any other value, including an empty string or
            ' "HP", falls through to the HP branch.
            Dim lFmt As String = Trim(UCase(DataFormatString))
            If lFmt = "QDBI" Then
                Try
                    ' The assignments write straight into the sQDBIInt buffer, so each call
                    ' overwrites the fields it sets before serializing.
                    With sQDBIInt
                        ' Convert values to QDBI string
                        If AphdRefDist IsNot Nothing Then
                            ' Unlike the other text fields, RefDist is 3 characters wide here and
                            ' goes through InflateString with "0" and False instead of
                            ' VBStrToHPStr. The HP branch stores the same value as a plain
                            ' 2-character string.
                            .AphdRefDist = InflateString(AphdRefDist.PadRight(3), 3, "0", False).ToCharArray
                        Else
                            .AphdRefDist = InflateString(Space(3), 3, "0", False).ToCharArray
                        End If
                        If AphdRefYear IsNot Nothing Then
                            ' RefYear is 4 characters in this layout and is converted by
                            ' VBStrToQDBIYear with the "XXXX" argument, while the HP branch keeps
                            ' it as a 2-character string.
                            .AphdRefYear = VBStrToQDBIYear(AphdRefYear.PadRight(4), "XXXX").ToCharArray
                        Else
                            .AphdRefYear = VBStrToQDBIYear(Space(4), "XXXX").ToCharArray
                        End If
                        If AphdRefType IsNot Nothing Then
                            ' Every text field follows the same rule: a value is right-padded with
                            ' spaces to the field width, and Nothing is replaced by that many
                            ' spaces. For example, AphdRefType "A" becomes "A " and Nothing
                            ' becomes "  ". PadRight never shortens a string, so a value longer
                            ' than the width reaches the converter at its full length.
                            .AphdRefType = VBStrToHPStr(AphdRefType.PadRight(2), 2).ToCharArray
                        Else
                            .AphdRefType = VBStrToHPStr(Space(2), 2).ToCharArray
                        End If
                        If AphdNo IsNot Nothing Then
                            .AphdNo = VBStrToHPStr(AphdNo.PadRight(6), 6).ToCharArray
                        Else
                            .AphdNo = VBStrToHPStr(Space(6), 6).ToCharArray
                        End If
                        If AphdViVe IsNot Nothing Then
                            .AphdViVe = VBStrToHPStr(AphdViVe.PadRight(6), 6).ToCharArray
                        Else
                            .AphdViVe = VBStrToHPStr(Space(6), 6).ToCharArray
                        End If
                        If AphdViInv IsNot Nothing Then
                            .AphdViInv = VBStrToHPStr(AphdViInv.PadRight(30), 30).ToCharArray
                        Else
                            .AphdViInv = VBStrToHPStr(Space(30), 30).ToCharArray
                        End If
                        If AphdVeAddrNo IsNot Nothing Then
                            .AphdVeAddrNo = VBStrToHPStr(AphdVeAddrNo.PadRight(2), 2).ToCharArray
                        Else
                            .AphdVeAddrNo = VBStrToHPStr(Space(2), 2).ToCharArray
                        End If
                        ' Dates in the QDBI layout use VBDateToHPUnsignedNum, where the HP branch
                        ' uses VBDateToCOMP for these same fields.
                        .AphdDateEnt = VBDateToHPUnsignedNum(AphdDateEnt).ToCharArray
                        .AphdDatePaid = VBDateToHPUnsignedNum(AphdDatePaid).ToCharArray
                        .AphdInvDate = VBDateToHPUnsignedNum(AphdInvDate).ToCharArray
                        ' Batch is passed with the arguments 4 and 0, the same ones the HP branch
                        ' gives VarToCOMP, so only the encoding differs between the two layouts.
                        .AphdBatch = VarToHPUnsignedNum(AphdBatch, 4, 0).ToCharArray
                        If AphdAddtlDesc IsNot Nothing Then
                            .AphdAddtlDesc = VBStrToHPStr(AphdAddtlDesc.PadRight(30), 30).ToCharArray
                        Else
                            .AphdAddtlDesc = VBStrToHPStr(Space(30), 30).ToCharArray
                        End If
                        If AphdHoldFlag IsNot Nothing Then
                            .AphdHoldFlag = VBStrToHPStr(AphdHoldFlag.PadRight(1), 1).ToCharArray
                        Else
                            .AphdHoldFlag = VBStrToHPStr(Space(1), 1).ToCharArray
                        End If
                        If AphdMileageFlag IsNot Nothing Then
                            .AphdMileageFlag = VBStrToHPStr(AphdMileageFlag.PadRight(1), 1).ToCharArray
                        Else
                            .AphdMileageFlag = VBStrToHPStr(Space(1), 1).ToCharArray
                        End If
                        If AphdRfuFlags IsNot Nothing Then
                            .AphdRfuFlags = VBStrToHPStr(AphdRfuFlags.PadRight(8), 8).ToCharArray
                        Else
                            .AphdRfuFlags = VBStrToHPStr(Space(8), 8).ToCharArray
                        End If
                        If AphdLocalUse IsNot Nothing Then
                            .AphdLocalUse = VBStrToHPStr(AphdLocalUse.PadRight(8), 8).ToCharArray
                        Else
                            .AphdLocalUse = VBStrToHPStr(Space(8), 8).ToCharArray
                        End If
                        .AphdAuditDate = VBDateToHPUnsignedNum(AphdAuditDate).ToCharArray
                        If AphdAuditId IsNot Nothing Then
                            ' AuditId is 8 characters wide here but 4 in the HP branch. The
                            ' padding width and the converter width must stay equal in each
                            ' branch.
                            .AphdAuditId = VBStrToHPStr(AphdAuditId.PadRight(8), 8).ToCharArray
                        Else
                            .AphdAuditId = VBStrToHPStr(Space(8), 8).ToCharArray
                        End If
                        .AphdAuditTime = VarToHPUnsignedNum(AphdAuditTime, 8, 0).ToCharArray
                        If AphdSeparateCheckFlag IsNot Nothing Then
                            .AphdSeparateCheckFlag = VBStrToHPStr(AphdSeparateCheckFlag.PadRight(1), 1).ToCharArray
                        Else
                            .AphdSeparateCheckFlag = VBStrToHPStr(Space(1), 1).ToCharArray
                        End If
                        ' DiscountPct is the only numeric field here that uses a signed converter.
                        ' The HP branch encodes it with VarToCOMP using the same 2 and 2
                        ' arguments.
                        .AphdDiscountPct = VarToQDBISignedNum(AphdDiscountPct, 2, 2).ToCharArray
                        .AphdPaymentDueDate = VBDateToHPUnsignedNum(AphdPaymentDueDate).ToCharArray

                        ' The QDBI layout has no Dist, Year, Type, DiNo, YrNo, ViDi, XDd or Rfu
                        ' fields, so those structure values are not serialized on this path.
                        Return sQDBIInt.AsString
                    End With
                Catch ex As Exception
                    ' The message box is shown before the rethrow, so the user sees the error even
                    ' if the caller catches the ApplicationException. The new exception carries
                    ' the original message and stack trace as text only, not as an inner
                    ' exception.
                    MsgBox("Error in public AsString.  Class>GLDSYS and structure>D_AP_HEADER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>GLDSYS and structure>D_AP_HEADER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    ' The HP branch writes into the separate sHPInt buffer and sets more fields
                    ' than the QDBI branch. These include the Dist, Year, Type, DiNo, YrNo and
                    ' ViDi fields and the trailing XDd and Rfu fields.
                    With sHPInt
                        'Convert values to HP String
                        If AphdRefDist IsNot Nothing Then
                            ' In this layout RefDist is a plain 2-character text field with no
                            ' zero filling.
                            .AphdRefDist = VBStrToHPStr(AphdRefDist.PadRight(2), 2).ToCharArray
                        Else
                            .AphdRefDist = VBStrToHPStr(Space(2), 2).ToCharArray
                        End If
                        If AphdRefYear IsNot Nothing Then
                            .AphdRefYear = VBStrToHPStr(AphdRefYear.PadRight(2), 2).ToCharArray
                        Else
                            .AphdRefYear = VBStrToHPStr(Space(2), 2).ToCharArray
                        End If
                        If AphdRefType IsNot Nothing Then
                            .AphdRefType = VBStrToHPStr(AphdRefType.PadRight(2), 2).ToCharArray
                        Else
                            .AphdRefType = VBStrToHPStr(Space(2), 2).ToCharArray
                        End If
                        If AphdNo IsNot Nothing Then
                            .AphdNo = VBStrToHPStr(AphdNo.PadRight(6), 6).ToCharArray
                        Else
                            .AphdNo = VBStrToHPStr(Space(6), 6).ToCharArray
                        End If
                        ' Dist, Year, Type, DiNo, YrNo and ViDi exist only in the HP layout. Each
                        ' one uses the same pad-or-spaces rule with a width of 2.
                        If AphdDist IsNot Nothing Then
                            .AphdDist = VBStrToHPStr(AphdDist.PadRight(2), 2).ToCharArray
                        Else
                            .AphdDist = VBStrToHPStr(Space(2), 2).ToCharArray
                        End If
                        If AphdYear IsNot Nothing Then
                            .AphdYear = VBStrToHPStr(AphdYear.PadRight(2), 2).ToCharArray
                        Else
                            .AphdYear = VBStrToHPStr(Space(2), 2).ToCharArray
                        End If
                        If AphdType IsNot Nothing Then
                            .AphdType = VBStrToHPStr(AphdType.PadRight(2), 2).ToCharArray
                        Else
                            .AphdType = VBStrToHPStr(Space(2), 2).ToCharArray
                        End If
                        If AphdDiNo IsNot Nothing Then
                            .AphdDiNo = VBStrToHPStr(AphdDiNo.PadRight(2), 2).ToCharArray
                        Else
                            .AphdDiNo = VBStrToHPStr(Space(2), 2).ToCharArray
                        End If
                        If AphdYrNo IsNot Nothing Then
                            .AphdYrNo = VBStrToHPStr(AphdYrNo.PadRight(2), 2).ToCharArray
                        Else
                            .AphdYrNo = VBStrToHPStr(Space(2), 2).ToCharArray
                        End If
                        If AphdViDi IsNot Nothing Then
                            .AphdViDi = VBStrToHPStr(AphdViDi.PadRight(2), 2).ToCharArray
                        Else
                            .AphdViDi = VBStrToHPStr(Space(2), 2).ToCharArray
                        End If
                        If AphdViVe IsNot Nothing Then
                            .AphdViVe = VBStrToHPStr(AphdViVe.PadRight(6), 6).ToCharArray
                        Else
                            .AphdViVe = VBStrToHPStr(Space(6), 6).ToCharArray
                        End If
                        If AphdViInv IsNot Nothing Then
                            .AphdViInv = VBStrToHPStr(AphdViInv.PadRight(30), 30).ToCharArray
                        Else
                            .AphdViInv = VBStrToHPStr(Space(30), 30).ToCharArray
                        End If
                        If AphdVeAddrNo IsNot Nothing Then
                            .AphdVeAddrNo = VBStrToHPStr(AphdVeAddrNo.PadRight(2), 2).ToCharArray
                        Else
                            .AphdVeAddrNo = VBStrToHPStr(Space(2), 2).ToCharArray
                        End If
                        ' Dates here are encoded with VBDateToCOMP, except PaymentDueDate and
                        ' XDdAuditDate further down, which still use VBDateToHPUnsignedNum.
                        .AphdDateEnt = VBDateToCOMP(AphdDateEnt).ToCharArray
                        .AphdDatePaid = VBDateToCOMP(AphdDatePaid).ToCharArray
                        .AphdInvDate = VBDateToCOMP(AphdInvDate).ToCharArray
                        .AphdBatch = VarToCOMP(AphdBatch, 4, 0).ToCharArray
                        If AphdAddtlDesc IsNot Nothing Then
                            .AphdAddtlDesc = VBStrToHPStr(AphdAddtlDesc.PadRight(30), 30).ToCharArray
                        Else
                            .AphdAddtlDesc = VBStrToHPStr(Space(30), 30).ToCharArray
                        End If
                        If AphdHoldFlag IsNot Nothing Then
                            .AphdHoldFlag = VBStrToHPStr(AphdHoldFlag.PadRight(1), 1).ToCharArray
                        Else
                            .AphdHoldFlag = VBStrToHPStr(Space(1), 1).ToCharArray
                        End If
                        If AphdMileageFlag IsNot Nothing Then
                            .AphdMileageFlag = VBStrToHPStr(AphdMileageFlag.PadRight(1), 1).ToCharArray
                        Else
                            .AphdMileageFlag = VBStrToHPStr(Space(1), 1).ToCharArray
                        End If
                        If AphdRfuFlags IsNot Nothing Then
                            .AphdRfuFlags = VBStrToHPStr(AphdRfuFlags.PadRight(8), 8).ToCharArray
                        Else
                            .AphdRfuFlags = VBStrToHPStr(Space(8), 8).ToCharArray
                        End If
                        If AphdLocalUse IsNot Nothing Then
                            .AphdLocalUse = VBStrToHPStr(AphdLocalUse.PadRight(8), 8).ToCharArray
                        Else
                            .AphdLocalUse = VBStrToHPStr(Space(8), 8).ToCharArray
                        End If
                        .AphdAuditDate = VBDateToCOMP(AphdAuditDate).ToCharArray
                        If AphdAuditId IsNot Nothing Then
                            ' AuditId is 4 characters in this layout. For example, "ABCD1234" is
                            ' left as is by PadRight(4) and is passed to VBStrToHPStr with width
                            ' 4.
                            .AphdAuditId = VBStrToHPStr(AphdAuditId.PadRight(4), 4).ToCharArray
                        Else
                            .AphdAuditId = VBStrToHPStr(Space(4), 4).ToCharArray
                        End If
                        ' AuditTime keeps the 8 and 0 arguments used in the QDBI branch but is
                        ' COMP-encoded here.
                        .AphdAuditTime = VarToCOMP(AphdAuditTime, 8, 0).ToCharArray
                        If AphdSeparateCheckFlag IsNot Nothing Then
                            .AphdSeparateCheckFlag = VBStrToHPStr(AphdSeparateCheckFlag.PadRight(1), 1).ToCharArray
                        Else
                            .AphdSeparateCheckFlag = VBStrToHPStr(Space(1), 1).ToCharArray
                        End If
                        ' DiscountPct is encoded with the unsigned-style VarToCOMP rather than the
                        ' signed converter used for QDBI.
                        .AphdDiscountPct = VarToCOMP(AphdDiscountPct, 2, 2).ToCharArray
                        ' This date stays on VBDateToHPUnsignedNum in both branches, unlike the
                        ' other dates in this branch.
                        .AphdPaymentDueDate = VBDateToHPUnsignedNum(AphdPaymentDueDate).ToCharArray
                        ' The XDd status, audit id, audit date and audit time fields are written
                        ' only in the HP layout.
                        If AphdXDdStatus IsNot Nothing Then
                            .AphdXDdStatus = VBStrToHPStr(AphdXDdStatus.PadRight(1), 1).ToCharArray
                        Else
                            .AphdXDdStatus = VBStrToHPStr(Space(1), 1).ToCharArray
                        End If
                        If AphdXDdAuditId IsNot Nothing Then
                            .AphdXDdAuditId = VBStrToHPStr(AphdXDdAuditId.PadRight(4), 4).ToCharArray
                        Else
                            .AphdXDdAuditId = VBStrToHPStr(Space(4), 4).ToCharArray
                        End If
                        ' XDdAuditDate and XDdAuditTime use the HPUnsignedNum converters, and the
                        ' time uses the arguments 6 and 0, whereas the main AuditTime uses
                        ' VarToCOMP with 8 and 0.
                        .AphdXDdAuditDate = VBDateToHPUnsignedNum(AphdXDdAuditDate).ToCharArray
                        .AphdXDdAuditTime = VarToHPUnsignedNum(AphdXDdAuditTime, 6, 0).ToCharArray
                        ' Rfu is the last field written and is a 20-character block that becomes
                        ' 20 spaces when Nothing.
                        If AphdRfu IsNot Nothing Then
                            .AphdRfu = VBStrToHPStr(AphdRfu.PadRight(20), 20).ToCharArray
                        Else
                            .AphdRfu = VBStrToHPStr(Space(20), 20).ToCharArray
                        End If
                        ' The returned string is whatever sHPInt.AsString builds from the buffer
                        ' just filled, so the field order and widths in the output come from that
                        ' buffer's layout, not from the order of the assignments above.
                        Return sHPInt.AsString
                    End With
                Catch ex As Exception
                    ' Same handling as the QDBI branch: the error is shown to the user, then
                    ' rethrown with the text of the original exception.
                    MsgBox("Error in public AsString.  Class>GLDSYS and structure>D_AP_HEADER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>GLDSYS and structure>D_AP_HEADER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function
    End Structure 'D_AP_HEADER

#End Region

End Class
