' Packs the fields of D_PAY_DED_EFT_T into one fixed-layout string, in one of two layouts chosen
' by the format argument. Each value is converted field by field into a char array on a
' structure-level layout member, sQDBIInt for "QDBI" and sHPInt for anything else, and that
' member's own AsString builds the result. Text fields are right-padded with spaces to their width
' and a Nothing text field becomes all spaces, while numbers and dates go through conversion
' helpers that differ between the two layouts. Every call overwrites the layout member's fields,
' so that member holds the values of the last call. A failure shows a message box and then throws
' ApplicationException.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetBase.QSSHPNET

Partial Public Class PERPAY


    Partial Public Structure D_PAY_DED_EFT_T
        Implements IMasterfileRetriever

        '-----------------------------------------------------------------
        ' Public Functions
        '-----------------------------------------------------------------
        ''' <summary>
        ''' Returns a packed string.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements IMasterfileRetriever.AsString
            ' Only the HP path returns this variable. The QDBI path returns from inside its With
            ' block or throws, so this empty default never reaches a caller.
            Dim vRetVar As String = ""

            ' The format is upper-cased and trimmed before matching, so " qdbi " selects the QDBI
            ' layout. Every other value, including "HP", an empty string or a misspelling, falls
            ' to the HP layout.
            Select Case Trim(UCase(DataFormatString))
                Case "QDBI"
                    Try
                        ' With writes straight into the structure-level sQDBIInt, so its fields
                        ' keep this call's values after the method returns.
                        With sQDBIInt
                            ' In this layout the combined key is built with InflateString, passing
                            ' width 3 and a "0" fill. The HP layout instead converts the same
                            ' value as an unsigned number with arguments 2, 0.
                            .PdetDiSsnVd = CType(QSSHPNET.InflateString(PdetDiSsnVd, 3, "0", False), System.Char())
                            ' These key parts pass arguments 9, 4 and 8, each followed by 0, and
                            ' the HP layout passes the same arguments for the same fields.
                            .PdetSsn = CType(VarToHPUnsignedNum(PdetSsn, 9, 0), Char())
                            .PdetVdNo = CType(VarToHPUnsignedNum(PdetVdNo, 4, 0), Char())
                            .PdetWrNo = CType(VarToHPUnsignedNum(PdetWrNo, 8, 0), Char())
                            ' Each text field follows one pattern. A non-Nothing value is
                            ' right-padded with spaces to the field width before conversion, and
                            ' Nothing becomes that many spaces. PadRight never shortens, so a
                            ' longer value reaches VBStrToHPStr at full length alongside the
                            ' width. For example, "Y" stays "Y" and "" becomes " ".
                            If PdetIgnoreFlag IsNot Nothing Then
                                .PdetIgnoreFlag = CType(VBStrToHPStr(PdetIgnoreFlag.PadRight(1), 1), Char())
                            Else ' Pad with space
                                .PdetIgnoreFlag = CType(VBStrToHPStr(Space(1), 1), Char())
                            End If
                            If PdetDataSourceFlag IsNot Nothing Then
                                .PdetDataSourceFlag = CType(VBStrToHPStr(PdetDataSourceFlag.PadRight(1), 1), Char())
                            Else ' Pad with space
                                .PdetDataSourceFlag = CType(VBStrToHPStr(Space(1), 1), Char())
                            End If
                            If PdetCannedWrFlag IsNot Nothing Then
                                .PdetCannedWrFlag = CType(VBStrToHPStr(PdetCannedWrFlag.PadRight(1), 1), Char())
                            Else ' Pad with space
                                .PdetCannedWrFlag = CType(VBStrToHPStr(Space(1), 1), Char())
                            End If
                            If PdetTransmittedFlag IsNot Nothing Then
                                .PdetTransmittedFlag = CType(VBStrToHPStr(PdetTransmittedFlag.PadRight(1), 1), Char())
                            Else ' Pad with space
                                .PdetTransmittedFlag = CType(VBStrToHPStr(Space(1), 1), Char())
                            End If
                            If PdetAdjustFlag IsNot Nothing Then
                                .PdetAdjustFlag = CType(VBStrToHPStr(PdetAdjustFlag.PadRight(1), 1), Char())
                            Else ' Pad with space
                                .PdetAdjustFlag = CType(VBStrToHPStr(Space(1), 1), Char())
                            End If
                            ' PdetFlagRfu is the only flag field that is 5 wide rather than 1, so
                            ' "AB" becomes "AB   " before conversion.
                            If PdetFlagRfu IsNot Nothing Then
                                .PdetFlagRfu = CType(VBStrToHPStr(PdetFlagRfu.PadRight(5), 5), Char())
                            Else ' Pad with space
                                .PdetFlagRfu = CType(VBStrToHPStr(Space(5), 5), Char())
                            End If
                            ' Dates in this layout go through VBDateToHPUnsignedNum, which takes
                            ' no width argument. The HP layout uses VBDateToCOMP for the same date
                            ' fields.
                            .PdetDatePaid = CType(VBDateToHPUnsignedNum(PdetDatePaid), Char())
                            .PdetDatePeriodEnd = CType(VBDateToHPUnsignedNum(PdetDatePeriodEnd), Char())
                            .PdetDateRfu = CType(VBDateToHPUnsignedNum(PdetDateRfu), Char())
                            If PdetPayName IsNot Nothing Then
                                .PdetPayName = CType(VBStrToHPStr(PdetPayName.PadRight(6), 6), Char())
                            Else ' Pad with space
                                .PdetPayName = CType(VBStrToHPStr(Space(6), 6), Char())
                            End If
                            ' Money and percent values use VarToQDBISignedNum here and VarToCOMP3
                            ' in the HP layout, with the same argument pairs in both: 9, 2 for the
                            ' two amounts and 3, 4 for the percent.
                            .PdetCaseAmount = CType(VarToQDBISignedNum(PdetCaseAmount, 9, 2), Char())
                            .PdetCasePercent = CType(VarToQDBISignedNum(PdetCasePercent, 3, 4), Char())
                            .PdetVdAmount = CType(VarToQDBISignedNum(PdetVdAmount, 9, 2), Char())
                            ' The case identifier, trace number, comment and reserved text widths
                            ' (30, 16, 60, 50) are the same in both layouts.
                            If PdetCaseIdentifier IsNot Nothing Then
                                .PdetCaseIdentifier = CType(VBStrToHPStr(PdetCaseIdentifier.PadRight(30), 30), Char())
                            Else ' Pad with space
                                .PdetCaseIdentifier = CType(VBStrToHPStr(Space(30), 30), Char())
                            End If
                            If PdetEftTraceNo IsNot Nothing Then
                                .PdetEftTraceNo = CType(VBStrToHPStr(PdetEftTraceNo.PadRight(16), 16), Char())
                            Else ' Pad with space
                                .PdetEftTraceNo = CType(VBStrToHPStr(Space(16), 16), Char())
                            End If
                            If PdetComment IsNot Nothing Then
                                .PdetComment = CType(VBStrToHPStr(PdetComment.PadRight(60), 60), Char())
                            Else ' Pad with space
                                .PdetComment = CType(VBStrToHPStr(Space(60), 60), Char())
                            End If
                            If PdetRfu IsNot Nothing Then
                                .PdetRfu = CType(VBStrToHPStr(PdetRfu.PadRight(50), 50), Char())
                            Else ' Pad with space
                                .PdetRfu = CType(VBStrToHPStr(Space(50), 50), Char())
                            End If
                            ' AuditId and AchId are padded to 8 here but to 4 in the HP layout. A
                            ' 6-character id such as "ABCDEF" is padded to "ABCDEF  " here, while
                            ' the HP path passes it unchanged with width 4.
                            If PdetAuditId IsNot Nothing Then
                                .PdetAuditId = CType(VBStrToHPStr(PdetAuditId.PadRight(8), 8), Char())
                            Else ' Pad with space
                                .PdetAuditId = CType(VBStrToHPStr(Space(8), 8), Char())
                            End If
                            .PdetAuditDate = CType(VBDateToHPUnsignedNum(PdetAuditDate), Char())
                            ' Times are converted as unsigned numbers with arguments 8, 0. The HP
                            ' layout passes the same arguments to VarToCOMP.
                            .PdetAuditTime = CType(VarToHPUnsignedNum(PdetAuditTime, 8, 0), Char())
                            If PdetAchId IsNot Nothing Then
                                .PdetAchId = CType(VBStrToHPStr(PdetAchId.PadRight(8), 8), Char())
                            Else ' Pad with space
                                .PdetAchId = CType(VBStrToHPStr(Space(8), 8), Char())
                            End If
                            .PdetAchDate = CType(VBDateToHPUnsignedNum(PdetAchDate), Char())
                            .PdetAchTime = CType(VarToHPUnsignedNum(PdetAchTime, 8, 0), Char())

                            ' This returns from inside the With and Try, so for this layout
                            ' control never reaches the shared Return after End Select.
                            Return sQDBIInt.AsString()
                        End With
                    Catch ex As Exception
                        ' The message box is shown before the rethrow, so the call blocks until it
                        ' is dismissed. The caller then gets an ApplicationException that carries
                        ' the original message and stack trace only as text, not as an inner
                        ' exception.
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>D_PAY_DED_EFT_T.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>D_PAY_DED_EFT_T.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try

                ' The HP layout also fills PdetSsn0, PdetDiSsn, PdetSsn20, PdetSsn2, PdetDiVd,
                ' PdetVdNo2 and PdetDiNo, which the QDBI layout never sets. All of them are
                ' converted as unsigned numbers.
                Case Else  ' Case "HP"
                    Try
                        ' As in the QDBI branch, this writes into a structure-level member,
                        ' sHPInt, whose fields keep this call's values.
                        With sHPInt
                            ' The combined key gets arguments 2, 0 here, whereas the QDBI layout
                            ' inflates it to width 3.
                            .PdetDiSsnVd = CType(VarToHPUnsignedNum(PdetDiSsnVd, 2, 0), Char())
                            .PdetSsn0 = CType(VarToHPUnsignedNum(PdetSsn0, 1, 0), Char())
                            .PdetSsn = CType(VarToHPUnsignedNum(PdetSsn, 9, 0), Char())
                            .PdetVdNo = CType(VarToHPUnsignedNum(PdetVdNo, 4, 0), Char())
                            ' This second key group mirrors the first: PdetDiSsn, PdetSsn20,
                            ' PdetSsn2, PdetDiVd and PdetVdNo2 take the same 2, 1, 9, 2 and 4
                            ' arguments as PdetDiSsnVd, PdetSsn0, PdetSsn, PdetDiSsnVd and
                            ' PdetVdNo.
                            .PdetDiSsn = CType(VarToHPUnsignedNum(PdetDiSsn, 2, 0), Char())
                            .PdetSsn20 = CType(VarToHPUnsignedNum(PdetSsn20, 1, 0), Char())
                            .PdetSsn2 = CType(VarToHPUnsignedNum(PdetSsn2, 9, 0), Char())
                            .PdetDiVd = CType(VarToHPUnsignedNum(PdetDiVd, 2, 0), Char())
                            .PdetVdNo2 = CType(VarToHPUnsignedNum(PdetVdNo2, 4, 0), Char())
                            ' PdetDiNo and PdetWrNo close the key with arguments 2 and 8, both
                            ' with 0.
                            .PdetDiNo = CType(VarToHPUnsignedNum(PdetDiNo, 2, 0), Char())
                            .PdetWrNo = CType(VarToHPUnsignedNum(PdetWrNo, 8, 0), Char())
                            ' The flag fields use the same padding pattern and widths as the QDBI
                            ' branch. Nothing becomes a single space, and PdetFlagRfu is 5 wide.
                            If PdetIgnoreFlag IsNot Nothing Then
                                .PdetIgnoreFlag = CType(VBStrToHPStr(PdetIgnoreFlag.PadRight(1), 1), Char())
                            Else ' Pad with space
                                .PdetIgnoreFlag = CType(VBStrToHPStr(Space(1), 1), Char())
                            End If
                            If PdetDataSourceFlag IsNot Nothing Then
                                .PdetDataSourceFlag = CType(VBStrToHPStr(PdetDataSourceFlag.PadRight(1), 1), Char())
                            Else ' Pad with space
                                .PdetDataSourceFlag = CType(VBStrToHPStr(Space(1), 1), Char())
                            End If
                            If PdetCannedWrFlag IsNot Nothing Then
                                .PdetCannedWrFlag = CType(VBStrToHPStr(PdetCannedWrFlag.PadRight(1), 1), Char())
                            Else ' Pad with space
                                .PdetCannedWrFlag = CType(VBStrToHPStr(Space(1), 1), Char())
                            End If
                            If PdetTransmittedFlag IsNot Nothing Then
                                .PdetTransmittedFlag = CType(VBStrToHPStr(PdetTransmittedFlag.PadRight(1), 1), Char())
                            Else ' Pad with space
                                .PdetTransmittedFlag = CType(VBStrToHPStr(Space(1), 1), Char())
                            End If
                            If PdetAdjustFlag IsNot Nothing Then
                                .PdetAdjustFlag = CType(VBStrToHPStr(PdetAdjustFlag.PadRight(1), 1), Char())
                            Else ' Pad with space
                                .PdetAdjustFlag = CType(VBStrToHPStr(Space(1), 1), Char())
                            End If
                            If PdetFlagRfu IsNot Nothing Then
                                .PdetFlagRfu = CType(VBStrToHPStr(PdetFlagRfu.PadRight(5), 5), Char())
                            Else ' Pad with space
                                .PdetFlagRfu = CType(VBStrToHPStr(Space(5), 5), Char())
                            End If
                            ' Here dates go through VBDateToCOMP instead of VBDateToHPUnsignedNum.
                            .PdetDatePaid = CType(VBDateToCOMP(PdetDatePaid), Char())
                            .PdetDatePeriodEnd = CType(VBDateToCOMP(PdetDatePeriodEnd), Char())
                            .PdetDateRfu = CType(VBDateToCOMP(PdetDateRfu), Char())
                            If PdetPayName IsNot Nothing Then
                                .PdetPayName = CType(VBStrToHPStr(PdetPayName.PadRight(6), 6), Char())
                            Else ' Pad with space
                                .PdetPayName = CType(VBStrToHPStr(Space(6), 6), Char())
                            End If
                            ' Amounts and the percent go through VarToCOMP3 with the same 9, 2 and
                            ' 3, 4 pairs as the QDBI branch.
                            .PdetCaseAmount = CType(VarToCOMP3(PdetCaseAmount, 9, 2), Char())
                            .PdetCasePercent = CType(VarToCOMP3(PdetCasePercent, 3, 4), Char())
                            .PdetVdAmount = CType(VarToCOMP3(PdetVdAmount, 9, 2), Char())
                            If PdetCaseIdentifier IsNot Nothing Then
                                .PdetCaseIdentifier = CType(VBStrToHPStr(PdetCaseIdentifier.PadRight(30), 30), Char())
                            Else ' Pad with space
                                .PdetCaseIdentifier = CType(VBStrToHPStr(Space(30), 30), Char())
                            End If
                            If PdetEftTraceNo IsNot Nothing Then
                                .PdetEftTraceNo = CType(VBStrToHPStr(PdetEftTraceNo.PadRight(16), 16), Char())
                            Else ' Pad with space
                                .PdetEftTraceNo = CType(VBStrToHPStr(Space(16), 16), Char())
                            End If
                            If PdetComment IsNot Nothing Then
                                .PdetComment = CType(VBStrToHPStr(PdetComment.PadRight(60), 60), Char())
                            Else ' Pad with space
                                .PdetComment = CType(VBStrToHPStr(Space(60), 60), Char())
                            End If
                            If PdetRfu IsNot Nothing Then
                                .PdetRfu = CType(VBStrToHPStr(PdetRfu.PadRight(50), 50), Char())
                            Else ' Pad with space
                                .PdetRfu = CType(VBStrToHPStr(Space(50), 50), Char())
                            End If
                            ' Both ids are only 4 wide in this layout. Padding never truncates, so
                            ' an id longer than 4 characters is passed to VBStrToHPStr at full
                            ' length together with width 4.
                            If PdetAuditId IsNot Nothing Then
                                .PdetAuditId = CType(VBStrToHPStr(PdetAuditId.PadRight(4), 4), Char())
                            Else ' Pad with space
                                .PdetAuditId = CType(VBStrToHPStr(Space(4), 4), Char())
                            End If
                            .PdetAuditDate = CType(VBDateToCOMP(PdetAuditDate), Char())
                            ' The audit and ACH times use VarToCOMP, not VarToCOMP3, with
                            ' arguments 8, 0.
                            .PdetAuditTime = CType(VarToCOMP(PdetAuditTime, 8, 0), Char())
                            If PdetAchId IsNot Nothing Then
                                .PdetAchId = CType(VBStrToHPStr(PdetAchId.PadRight(4), 4), Char())
                            Else ' Pad with space
                                .PdetAchId = CType(VBStrToHPStr(Space(4), 4), Char())
                            End If
                            .PdetAchDate = CType(VBDateToCOMP(PdetAchDate), Char())
                            .PdetAchTime = CType(VarToCOMP(PdetAchTime, 8, 0), Char())

                            ' Unlike the QDBI branch, this stores the packed string and leaves
                            ' through the Return after End Select.
                            vRetVar = sHPInt.AsString()
                        End With
                    Catch ex As Exception
                        ' This handler matches the QDBI one: it blocks on the dialog, then throws
                        ' ApplicationException with the original details as text.
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>D_PAY_DED_EFT_T.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>D_PAY_DED_EFT_T.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
            End Select

            ' Only the HP path gets here, so vRetVar always holds the HP-packed string at this
            ' point.
            Return (vRetVar)
        End Function


    End Structure

End Class
