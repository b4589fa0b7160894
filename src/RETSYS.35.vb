' Builds one fixed-width text record from this structure's public fields, in one of two layouts
' picked by the format string passed to AsString. The QDBI layout is filled into the sQDBIInt
' buffer and every other format into sHPInt. That buffer's own AsString then supplies the result.
' Each field goes through a QSSHPNET helper with a fixed width, and a Nothing string is replaced
' by spaces of that same width. Both buffers are fields of this structure, so each call overwrites
' the buffer it uses. Any failure shows a message box and is then rethrown as an
' ApplicationException.
Imports System.Data.SqlClient
Imports LorroZo.TELTANORNetBase
Imports LorroZo.Shared
Imports LorroZo.Databases.RETSYS.D_STRS_TRANS

Partial Public Class RETSYS

    Partial Public Structure D_STRS_TRANS
        Implements IMasterfileRetriever

#Region "DstStrsTrans -Declarations"

#End Region
#Region "DstStrsTrans -AsString"
        ''' <summary>
        ''' Implements IMasterfileRetriever.AsString. The branch depends only on the normalized
        ''' format string, and nothing else about the instance affects which layout is produced.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            ' Trimming and uppercasing make the match case- and space-insensitive, so " qdbi "
            ' becomes "QDBI" and picks the first branch. "HP", an empty string or any misspelling
            ' all fall through to the Case Else layout.
            Dim lDataFormatString As String = Trim(UCase(DataFormatString))
            Select Case lDataFormatString
                Case "QDBI"
                    Try

                        ' Every string field below follows one pattern: pad right to the field
                        ' width, then pass that same width to the helper. PadRight only lengthens,
                        ' so a value longer than the width reaches the helper at its full length.
                        ' What happens to the extra characters is up to the helper.
                        With sQDBIInt
                            If Not DstSsn Is Nothing Then
                                ' Worked example: DstSsn "12345" becomes "12345" followed by four
                                ' spaces, nine characters in all. A Nothing DstSsn becomes nine
                                ' spaces instead, so the field is never skipped and the record
                                ' keeps its width.
                                .DstSsn = QSSHPNET.VBStrToHPStr(DstSsn.PadRight(9), 9)
                            Else
                                .DstSsn = QSSHPNET.VBStrToHPStr(Space(9), 9)
                            End If
                            If Not DstRepYear Is Nothing Then
                                ' The year uses its own helper with a "XXXX" argument and a width
                                ' of 4. The other layout writes the year as a plain 2-character
                                ' string, so the same DstRepYear value is encoded differently in
                                ' each layout.
                                .DstRepYear = QSSHPNET.VBStrToQDBIYear(DstRepYear.PadRight(4), "XXXX")
                            Else
                                .DstRepYear = QSSHPNET.VBStrToQDBIYear(Space(4), "XXXX")
                            End If
                            If Not DstRepMonth Is Nothing Then
                                .DstRepMonth = QSSHPNET.VBStrToHPStr(DstRepMonth.PadRight(2), 2)
                            Else
                                .DstRepMonth = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Not DstWrNo Is Nothing Then
                                .DstWrNo = QSSHPNET.VBStrToHPStr(DstWrNo.PadRight(8), 8)
                            Else
                                .DstWrNo = QSSHPNET.VBStrToHPStr(Space(8), 8)
                            End If
                            If Not DstDiNo Is Nothing Then
                                ' This layout sends DstDiNo through InflateString with width 3,
                                ' "0" and False. The other layout writes it as a plain 2-character
                                ' string. Even a Nothing value goes through InflateString here, as
                                ' three spaces.
                                .DstDiNo = QSSHPNET.InflateString(DstDiNo.PadRight(3), 3, "0", False)
                            Else
                                .DstDiNo = QSSHPNET.InflateString(Space(3), 3, "0", False)
                            End If
                            ' Numeric and date fields are passed straight to their helpers with no
                            ' Nothing check. Handling of empty values is left entirely to
                            ' QSSHPNET.
                            .DstSeqNo = QSSHPNET.VarToHPUnsignedNum(DstSeqNo, 4, 0)
                            If Not DstStatus Is Nothing Then
                                .DstStatus = QSSHPNET.VBStrToHPStr(DstStatus.PadRight(2), 2)
                            Else
                                .DstStatus = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Not DstMembCode Is Nothing Then
                                .DstMembCode = QSSHPNET.VBStrToHPStr(DstMembCode.PadRight(2), 2)
                            Else
                                .DstMembCode = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Not DstRetAcctCode Is Nothing Then
                                .DstRetAcctCode = QSSHPNET.VBStrToHPStr(DstRetAcctCode.PadRight(2), 2)
                            Else
                                .DstRetAcctCode = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' The base salary is converted with 6 and 2, while the other amounts
                            ' below use 5 and 2. The other layout uses the same pairs, so the two
                            ' layouts agree on these numbers and differ only in the helper used.
                            .DstRetBaseSalary = QSSHPNET.VarToQDBISignedNum(DstRetBaseSalary, 6, 2)
                            If Not DstRetPayCode Is Nothing Then
                                .DstRetPayCode = QSSHPNET.VBStrToHPStr(DstRetPayCode.PadRight(2), 2)
                            Else
                                .DstRetPayCode = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            .DstRetGross = QSSHPNET.VarToQDBISignedNum(DstRetGross, 5, 2)
                            .DstRetRate = QSSHPNET.VarToQDBISignedNum(DstRetRate, 5, 2)
                            .DstUnits = QSSHPNET.VarToQDBISignedNum(DstUnits, 5, 2)
                            If Not DstRetContCode Is Nothing Then
                                .DstRetContCode = QSSHPNET.VBStrToHPStr(DstRetContCode.PadRight(2), 2)
                            Else
                                .DstRetContCode = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            .DstRetContAmt = QSSHPNET.VarToQDBISignedNum(DstRetContAmt, 5, 2)
                            ' All three dates in this layout, including the audit date further
                            ' down, use VBDateToHPUnsignedNum. The other layout uses VBDateToCOMP
                            ' for them.
                            .DstServBeganDate = QSSHPNET.VBDateToHPUnsignedNum(DstServBeganDate)
                            .DstServEndedDate = QSSHPNET.VBDateToHPUnsignedNum(DstServEndedDate)
                            .DstBoContRate = QSSHPNET.VarToQDBISignedNum(DstBoContRate, 5, 2)
                            .DstBoContAmt = QSSHPNET.VarToQDBISignedNum(DstBoContAmt, 5, 2)
                            If Not DstAuditId Is Nothing Then
                                ' The audit id takes 8 characters here but only 4 in the other
                                ' layout. A 6-character id therefore fits here, but reaches the
                                ' 4-wide call in the other layout longer than its width.
                                .DstAuditId = QSSHPNET.VBStrToHPStr(DstAuditId.PadRight(8), 8)
                            Else
                                .DstAuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                            End If
                            .DstAuditDate = QSSHPNET.VBDateToHPUnsignedNum(DstAuditDate)
                            ' The audit time is converted with 8 and 0 here, against 6 and 0 in
                            ' the other layout.
                            .DstAuditTime = QSSHPNET.VarToHPUnsignedNum(DstAuditTime, 8, 0)
                            If Not DstCcClassCode Is Nothing Then
                                .DstCcClassCode = QSSHPNET.VBStrToHPStr(DstCcClassCode.PadRight(2), 2)
                            Else
                                .DstCcClassCode = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            .DstCcBaseHours = QSSHPNET.VarToQDBISignedNum(DstCcBaseHours, 4, 2)
                            If Not DstExtValidFlag Is Nothing Then
                                .DstExtValidFlag = QSSHPNET.VBStrToHPStr(DstExtValidFlag.PadRight(2), 2)
                            Else
                                .DstExtValidFlag = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' Both "New" rates use 0 and 7, unlike the 5 and 2 used for DstRetRate
                            ' and DstBoContRate. Each rate is therefore carried twice, with
                            ' different numeric arguments.
                            .DstRetRateNew = QSSHPNET.VarToQDBISignedNum(DstRetRateNew, 0, 7)
                            .DstBoContRateNew = QSSHPNET.VarToQDBISignedNum(DstBoContRateNew, 0, 7)

                            ' The fields from DstRetSystem down to DstHoursPerDay are written only
                            ' in this layout. The Case Else layout never reads them, so their
                            ' values are absent from a non-QDBI record.
                            If Not DstRetSystem Is Nothing Then
                                .DstRetSystem = QSSHPNET.VBStrToHPStr(DstRetSystem.PadRight(2), 2)
                            Else
                                .DstRetSystem = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Not DstExpectPayPeriod Is Nothing Then
                                ' The pay period, service type, earnings type and time base are
                                ' all 4-character text fields, each padded the same way as the
                                ' earlier codes.
                                .DstExpectPayPeriod = QSSHPNET.VBStrToHPStr(DstExpectPayPeriod.PadRight(4), 4)
                            Else
                                .DstExpectPayPeriod = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If
                            If Not DstServiceType Is Nothing Then
                                .DstServiceType = QSSHPNET.VBStrToHPStr(DstServiceType.PadRight(4), 4)
                            Else
                                .DstServiceType = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If

                            If Not DstEarningsType Is Nothing Then
                                .DstEarningsType = QSSHPNET.VBStrToHPStr(DstEarningsType.PadRight(4), 4)
                            Else
                                .DstEarningsType = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If

                            If Not DstTimeBase Is Nothing Then
                                .DstTimeBase = QSSHPNET.VBStrToHPStr(DstTimeBase.PadRight(4), 4)
                            Else
                                .DstTimeBase = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If

                            ' DstHoursPerDay uses 4 and 2, the same numbers as DstCcBaseHours in
                            ' this layout. It is the last field written before the buffer is
                            ' serialized.
                            .DstHoursPerDay = QSSHPNET.VarToQDBISignedNum(DstHoursPerDay, 4, 2)

                        End With
                        ' The result comes from the buffer's own AsString, so field order and
                        ' spacing in the returned text are set by sQDBIInt's type, not by the
                        ' order of the assignments above.
                        Return sQDBIInt.AsString
                    Catch ex As Exception
                        ' The message box is shown before the rethrow, so the failure is also
                        ' surfaced on screen. The new ApplicationException carries the original
                        ' message and stack trace only as text, with no InnerException, so callers
                        ' cannot inspect the original exception type.
                        MsgBox("Error in public AsString.  Class>RETSYS and structure>D_STRS_TRANS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>RETSYS and structure>D_STRS_TRANS.  message>" & _
                                                       ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
                ' Every format string other than "QDBI" lands here, and they all produce the same
                ' sHPInt layout.
                Case Else
                    Try

                        ' This layout starts with four SSN-related fields: DstSsn0, DstSsn,
                        ' DstSsn02 and DstSsn2. Only DstSsn also appears in the QDBI layout.
                        With sHPInt
                            If Not DstSsn0 Is Nothing Then
                                ' A single-character field. A Nothing value becomes one space, and
                                ' a longer value reaches the helper unpadded and at its full
                                ' length.
                                .DstSsn0 = QSSHPNET.VBStrToHPStr(DstSsn0.PadRight(1), 1)
                            Else
                                .DstSsn0 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If Not DstSsn Is Nothing Then
                                .DstSsn = QSSHPNET.VBStrToHPStr(DstSsn.PadRight(9), 9)
                            Else
                                .DstSsn = QSSHPNET.VBStrToHPStr(Space(9), 9)
                            End If
                            If Not DstSsn02 Is Nothing Then
                                .DstSsn02 = QSSHPNET.VBStrToHPStr(DstSsn02.PadRight(1), 1)
                            Else
                                .DstSsn02 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If Not DstSsn2 Is Nothing Then
                                .DstSsn2 = QSSHPNET.VBStrToHPStr(DstSsn2.PadRight(9), 9)
                            Else
                                .DstSsn2 = QSSHPNET.VBStrToHPStr(Space(9), 9)
                            End If
                            If Not DstRepYear Is Nothing Then
                                ' The year is written as a plain 2-character string. A 4-character
                                ' DstRepYear is not shortened by PadRight and reaches the helper
                                ' at 4 characters.
                                .DstRepYear = QSSHPNET.VBStrToHPStr(DstRepYear.PadRight(2), 2)
                            Else
                                .DstRepYear = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Not DstRepMonth Is Nothing Then
                                .DstRepMonth = QSSHPNET.VBStrToHPStr(DstRepMonth.PadRight(2), 2)
                            Else
                                .DstRepMonth = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Not DstWrNo Is Nothing Then
                                .DstWrNo = QSSHPNET.VBStrToHPStr(DstWrNo.PadRight(8), 8)
                            Else
                                .DstWrNo = QSSHPNET.VBStrToHPStr(Space(8), 8)
                            End If
                            If Not DstDiNo Is Nothing Then
                                ' DstDiNo is plain text here, 2 characters wide. It does not go
                                ' through the InflateString call used in the QDBI layout.
                                .DstDiNo = QSSHPNET.VBStrToHPStr(DstDiNo.PadRight(2), 2)
                            Else
                                .DstDiNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' In this layout the sequence number, base salary and audit time use
                            ' VarToCOMP, while the gross, rates, units and amounts use VarToCOMP3.
                            ' The numeric arguments per field still match the QDBI layout, except
                            ' for audit time.
                            .DstSeqNo = QSSHPNET.VarToCOMP(DstSeqNo, 4, 0)
                            If Not DstStatus Is Nothing Then
                                .DstStatus = QSSHPNET.VBStrToHPStr(DstStatus.PadRight(2), 2)
                            Else
                                .DstStatus = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Not DstMembCode Is Nothing Then
                                .DstMembCode = QSSHPNET.VBStrToHPStr(DstMembCode.PadRight(2), 2)
                            Else
                                .DstMembCode = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Not DstRetAcctCode Is Nothing Then
                                .DstRetAcctCode = QSSHPNET.VBStrToHPStr(DstRetAcctCode.PadRight(2), 2)
                            Else
                                .DstRetAcctCode = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' Like the QDBI layout, the base salary keeps its wider 6 and 2
                            ' arguments compared with the other amounts.
                            .DstRetBaseSalary = QSSHPNET.VarToCOMP(DstRetBaseSalary, 6, 2)
                            If Not DstRetPayCode Is Nothing Then
                                .DstRetPayCode = QSSHPNET.VBStrToHPStr(DstRetPayCode.PadRight(2), 2)
                            Else
                                .DstRetPayCode = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' The gross, rate and units are converted with VarToCOMP3 and 5, 2,
                            ' matching the QDBI numbers but not its signed helper.
                            .DstRetGross = QSSHPNET.VarToCOMP3(DstRetGross, 5, 2)
                            .DstRetRate = QSSHPNET.VarToCOMP3(DstRetRate, 5, 2)
                            .DstUnits = QSSHPNET.VarToCOMP3(DstUnits, 5, 2)
                            If Not DstRetContCode Is Nothing Then
                                .DstRetContCode = QSSHPNET.VBStrToHPStr(DstRetContCode.PadRight(2), 2)
                            Else
                                .DstRetContCode = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            .DstRetContAmt = QSSHPNET.VarToCOMP3(DstRetContAmt, 5, 2)
                            ' Both service dates, and the audit date further down, use
                            ' VBDateToCOMP in this layout.
                            .DstServBeganDate = QSSHPNET.VBDateToCOMP(DstServBeganDate)
                            .DstServEndedDate = QSSHPNET.VBDateToCOMP(DstServEndedDate)
                            .DstBoContRate = QSSHPNET.VarToCOMP3(DstBoContRate, 5, 2)
                            .DstBoContAmt = QSSHPNET.VarToCOMP3(DstBoContAmt, 5, 2)
                            If Not DstAuditId Is Nothing Then
                                .DstAuditId = QSSHPNET.VBStrToHPStr(DstAuditId.PadRight(4), 4)
                            Else
                                .DstAuditId = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If
                            .DstAuditDate = QSSHPNET.VBDateToCOMP(DstAuditDate)
                            ' The audit time is converted with 6 and 0 here, narrower than the 8
                            ' and 0 used in the QDBI layout.
                            .DstAuditTime = QSSHPNET.VarToCOMP(DstAuditTime, 6, 0)
                            If Not DstCcClassCode Is Nothing Then
                                .DstCcClassCode = QSSHPNET.VBStrToHPStr(DstCcClassCode.PadRight(2), 2)
                            Else
                                .DstCcClassCode = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' DstCcBaseHours uses the unsigned helper here but the signed one in
                            ' the QDBI layout. It is the last field this layout writes, and
                            ' nothing after it is carried over.
                            .DstCcBaseHours = QSSHPNET.VarToHPUnsignedNum(DstCcBaseHours, 4, 2)
                        End With
                        ' As with the QDBI branch, sHPInt's AsString decides the final field order
                        ' and spacing of the returned text.
                        Return sHPInt.AsString
                    Catch ex As Exception
                        ' The error handling matches the QDBI branch. The message text names the
                        ' same class and structure, so the text alone does not show which layout
                        ' was being built.
                        MsgBox("Error in public AsString.  Class>RETSYS and structure>D_STRS_TRANS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>RETSYS and structure>D_STRS_TRANS.  message>" & _
                                                                   ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
            End Select
        End Function
#End Region
#Region "DstStrsTrans -sHP-sQDBI"
#End Region
    End Structure

End Class
