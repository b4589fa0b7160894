' Builds one fixed-layout record string from this structure's fields, in one of two layouts chosen
' by the format argument. For "QDBI" the fields are converted into the sQDBIInt member, and for
' any other value into the sHPInt member. Each field goes through a conversion helper that is
' given field widths, and null strings are replaced with spaces first. The filled member's own
' AsString produces the result, so each call overwrites whatever that member held before. Any
' failure shows a message box and is then rethrown as an ApplicationException.
Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase.QSSHPNET
Imports System.Runtime.InteropServices


Partial Public Class PERPAY


    Partial Public Structure D_PC_ASN_DETAIL
        Implements TELTANORNetBase.IMasterfileRetriever


        ''' <summary>
        ''' Returns Masterfile as string
        ''' </summary>
        ''' <param name="DataFormatString">Must be HP or QDBI</param>
        ''' <returns></returns>
        ''' <remarks>This was the former MasterfileAsHP</remarks>
        Public Function AsString(ByVal DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.AsString
            'changed over to "AsString" to facilitate a consistent set of methods among file objects module wide
            Try
                ' The match ignores case and surrounding spaces, so " qdbi " picks the QDBI
                ' layout. Every other value, including "HP" or an empty string, falls through to
                ' Case Else.
                Select Case Trim(UCase(DataFormatString))

                    ' The QDBI layout differs from the other one. The district number is 3 wide
                    ' and goes through InflateString, the year is 4 wide and goes through
                    ' VBStrToQDBIYear, and the audit id is 8 wide instead of 4. It has no EodSsn0,
                    ' EodDiSsn, EodSsn20, EodSsn2, EodYear or EodRfu fields.
                    Case "QDBI"
                        ' The With block writes straight into the sQDBIInt member, not into a
                        ' local copy, and the Return below reads that same member.
                        With sQDBIInt
                            'NOTE FOR THE DATABASE ENGINE, TODAY IS THE FIXED LENGTH PAD AND TRUNCATE SECTION
                            'I HAVE TO ADD IT GUI SIDE BECAUSE THE DATABASE DOES NOT LIKE IT
                            'IF YOU THINK THIS IS WRONG DO YOUR OWN UPDATE AND INSERTS INTO A QDBI FILE
                            If EodDistNo IsNot Nothing Then .EodDistNo = InflateString(EodDistNo.PadRight(3), 3, "0", False) Else .EodDistNo = InflateString(Space(3), 3, "0", False)
                            ' Numeric fields are passed as value plus two digit-count arguments.
                            ' These arguments must match the field definitions in sQDBIInt, or the
                            ' record will not line up.
                            .EodSsn = VarToHPUnsignedNum(EodSsn, 9, 0)
                            ' PadRight only lengthens a string and never cuts it, so "2024" stays
                            ' as it is and a 5-character value reaches the helper unchanged. Any
                            ' cut to width is left to the helper. Passing Space(n) for a null
                            ' string means the helper never receives Nothing.
                            If EodYearNo IsNot Nothing Then .EodYearNo = VBStrToQDBIYear(EodYearNo.PadRight(4), "XXXX") Else .EodYearNo = VBStrToQDBIYear(Space(4), "XXXX")
                            If EodSeqNo IsNot Nothing Then .EodSeqNo = VBStrToHPStr(EodSeqNo.PadRight(2), 2) Else .EodSeqNo = VBStrToHPStr(Space(2), 2)
                            ' Date fields in this branch all go through VBDateToHPUnsignedNum.
                            .EodAuditDate = VBDateToHPUnsignedNum(EodAuditDate)
                            .EodAuditTime = VarToHPUnsignedNum(EodAuditTime, 8, 0)
                            If EodAuditId IsNot Nothing Then .EodAuditId = VBStrToHPStr(EodAuditId.PadRight(8), 8) Else .EodAuditId = VBStrToHPStr(Space(8), 8)
                            If EodDetSeqNo IsNot Nothing Then .EodDetSeqNo = VBStrToHPStr(EodDetSeqNo.PadRight(2), 2) Else .EodDetSeqNo = VBStrToHPStr(Space(2), 2)
                            .EodDateStart = VBDateToHPUnsignedNum(EodDateStart)
                            .EodDateEnd = VBDateToHPUnsignedNum(EodDateEnd)
                            ' Fields with fractional parts, such as months, days, hours, rates and
                            ' amounts, use the signed QDBI conversion with a nonzero second digit
                            ' count. Counts and flags use the unsigned conversion with 0.
                            .EodMonthsYear = VarToQDBISignedNum(EodMonthsYear, 2, 2)
                            .EodDaysYear = VarToQDBISignedNum(EodDaysYear, 4, 2)
                            .EodHoursDay = VarToQDBISignedNum(EodHoursDay, 2, 2)
                            .EodWorkWeek = VarToHPUnsignedNum(EodWorkWeek, 1, 0)
                            If EodAllowOverrideFlag IsNot Nothing Then .EodAllowOverrideFlag = VBStrToHPStr(EodAllowOverrideFlag.PadRight(1), 1) Else .EodAllowOverrideFlag = VBStrToHPStr(Space(1), 1)
                            .EodPercent = VarToQDBISignedNum(EodPercent, 3, 4)
                            If EodShiftWorked IsNot Nothing Then .EodShiftWorked = VBStrToHPStr(EodShiftWorked.PadRight(2), 2) Else .EodShiftWorked = VBStrToHPStr(Space(2), 2)
                            .EodRateHr = VarToQDBISignedNum(EodRateHr, 5, 2)
                            .EodRateDa = VarToQDBISignedNum(EodRateDa, 3, 4)
                            .EodPayRate = VarToQDBISignedNum(EodPayRate, 9, 2)
                            .EodPayAnnBonus = VarToQDBISignedNum(EodPayAnnBonus, 9, 2)
                            .EodPayAnnBase = VarToQDBISignedNum(EodPayAnnBase, 9, 2)

                            ' The pay schedule is 6 characters wide in both layouts.
                            If EodPaySchedule IsNot Nothing Then .EodPaySchedule = VBStrToHPStr(EodPaySchedule.PadRight(6), 6) Else .EodPaySchedule = VBStrToHPStr(Space(6), 6)


                            .EodEffDate = VBDateToHPUnsignedNum(EodEffDate)
                            .EodUploadPayDate = VBDateToHPUnsignedNum(EodUploadPayDate)
                            .EodProjBase = VarToQDBISignedNum(EodProjBase, 9, 2)
                            .EodProjBonus = VarToQDBISignedNum(EodProjBonus, 9, 2)
                            .EodPaidDaysBa = VarToQDBISignedNum(EodPaidDaysBa, 4, 2)
                            .EodPaidDaysAa = VarToQDBISignedNum(EodPaidDaysAa, 4, 2)
                            .EodPaidDaysTot = VarToQDBISignedNum(EodPaidDaysTot, 4, 2)
                            ' EodHdHoursDay is read at indexes 0 through 6 into seven flat fields.
                            ' If the array is Nothing or shorter than seven, the access throws,
                            ' and the Catch below turns that into an ApplicationException.
                            .EodHdHoursDay_1 = VarToQDBISignedNum(EodHdHoursDay(0), 2, 2)
                            .EodHdHoursDay_2 = VarToQDBISignedNum(EodHdHoursDay(1), 2, 2)
                            .EodHdHoursDay_3 = VarToQDBISignedNum(EodHdHoursDay(2), 2, 2)
                            .EodHdHoursDay_4 = VarToQDBISignedNum(EodHdHoursDay(3), 2, 2)
                            .EodHdHoursDay_5 = VarToQDBISignedNum(EodHdHoursDay(4), 2, 2)
                            .EodHdHoursDay_6 = VarToQDBISignedNum(EodHdHoursDay(5), 2, 2)
                            .EodHdHoursDay_7 = VarToQDBISignedNum(EodHdHoursDay(6), 2, 2)
                            If EodUseHrsDayFlag IsNot Nothing Then .EodUseHrsDayFlag = VBStrToHPStr(EodUseHrsDayFlag.PadRight(1), 1) Else .EodUseHrsDayFlag = VBStrToHPStr(Space(1), 1)
                            If EodFlagRfu IsNot Nothing Then .EodFlagRfu = VBStrToHPStr(EodFlagRfu.PadRight(1), 1) Else .EodFlagRfu = VBStrToHPStr(Space(1), 1)
                            If EodPayrollEnd IsNot Nothing Then .EodPayrollEnd = VBStrToHPStr(EodPayrollEnd.PadRight(2), 2) Else .EodPayrollEnd = VBStrToHPStr(Space(2), 2)
                            .EodPayrollEndUpdDate = VBDateToHPUnsignedNum(EodPayrollEndUpdDate)
                            ' This is the last field written for QDBI. The record ends here, with
                            ' no trailing filler.
                            .EodOverlapDays = VarToHPUnsignedNum(EodOverlapDays, 2, 0)

                            ' The result is the inner record's own serialization of the fields
                            ' just assigned.
                            Return sQDBIInt.AsString
                        End With

                    ' Fills sHPInt, the default layout for any format other than QDBI. Besides the
                    ' shared fields it writes a second set of SSN and year fields plus an
                    ' 88-character EodRfu filler at the end.
                    Case Else
                        With sHPInt
                            If EodDistNo IsNot Nothing Then .EodDistNo = VBStrToHPStr(EodDistNo.PadRight(2), 2) Else .EodDistNo = VBStrToHPStr(Space(2), 2)
                            ' EodSsn0 and EodSsn20 are one-digit fields that come before the
                            ' nine-digit EodSsn and EodSsn2.
                            .EodSsn0 = VarToHPUnsignedNum(EodSsn0, 1, 0)
                            .EodSsn = VarToHPUnsignedNum(EodSsn, 9, 0)
                            If EodYearNo IsNot Nothing Then .EodYearNo = VBStrToHPStr(EodYearNo.PadRight(2), 2) Else .EodYearNo = VBStrToHPStr(Space(2), 2)
                            If EodDiSsn IsNot Nothing Then .EodDiSsn = VBStrToHPStr(EodDiSsn.PadRight(2), 2) Else .EodDiSsn = VBStrToHPStr(Space(2), 2)
                            .EodSsn20 = VarToHPUnsignedNum(EodSsn20, 1, 0)
                            .EodSsn2 = VarToHPUnsignedNum(EodSsn2, 9, 0)
                            If EodYear IsNot Nothing Then .EodYear = VBStrToHPStr(EodYear.PadRight(2), 2) Else .EodYear = VBStrToHPStr(Space(2), 2)
                            If EodSeqNo IsNot Nothing Then .EodSeqNo = VBStrToHPStr(EodSeqNo.PadRight(2), 2) Else .EodSeqNo = VBStrToHPStr(Space(2), 2)
                            ' In this branch dates and several numbers use VBDateToCOMP and
                            ' VarToCOMP, while rates and money amounts use VarToCOMP3. Each
                            ' routine has to match the type of the field it fills.
                            .EodAuditDate = VBDateToCOMP(EodAuditDate)
                            .EodAuditTime = VarToCOMP(EodAuditTime, 8, 0)
                            ' The audit id is 4 wide here against 8 in the QDBI layout, so an
                            ' 8-character id is passed whole and left to the helper.
                            If EodAuditId IsNot Nothing Then .EodAuditId = VBStrToHPStr(EodAuditId.PadRight(4), 4) Else .EodAuditId = VBStrToHPStr(Space(4), 4)
                            If EodDetSeqNo IsNot Nothing Then .EodDetSeqNo = VBStrToHPStr(EodDetSeqNo.PadRight(2), 2) Else .EodDetSeqNo = VBStrToHPStr(Space(2), 2)
                            .EodDateStart = VBDateToCOMP(EodDateStart)
                            .EodDateEnd = VBDateToCOMP(EodDateEnd)
                            .EodMonthsYear = VarToCOMP(EodMonthsYear, 2, 2)
                            .EodDaysYear = VarToCOMP(EodDaysYear, 4, 2)
                            .EodHoursDay = VarToCOMP(EodHoursDay, 2, 2)
                            .EodWorkWeek = VarToHPUnsignedNum(EodWorkWeek, 1, 0)
                            If EodAllowOverrideFlag IsNot Nothing Then .EodAllowOverrideFlag = VBStrToHPStr(EodAllowOverrideFlag.PadRight(1), 1) Else .EodAllowOverrideFlag = VBStrToHPStr(Space(1), 1)
                            ' The percent keeps the same digit counts, 3 and 4, in both layouts.
                            .EodPercent = VarToCOMP3(EodPercent, 3, 4)
                            If EodShiftWorked IsNot Nothing Then .EodShiftWorked = VBStrToHPStr(EodShiftWorked.PadRight(2), 2) Else .EodShiftWorked = VBStrToHPStr(Space(2), 2)
                            ' The hourly rate is given 4 as its first digit count here, against 5
                            ' in the QDBI branch.
                            .EodRateHr = VarToCOMP3(EodRateHr, 4, 2)
                            .EodRateDa = VarToCOMP3(EodRateDa, 3, 4)
                            .EodPayRate = VarToCOMP3(EodPayRate, 9, 2)
                            .EodPayAnnBonus = VarToCOMP3(EodPayAnnBonus, 9, 2)
                            .EodPayAnnBase = VarToCOMP3(EodPayAnnBase, 9, 2)
                            If EodPaySchedule IsNot Nothing Then .EodPaySchedule = VBStrToHPStr(EodPaySchedule.PadRight(6), 6) Else .EodPaySchedule = VBStrToHPStr(Space(6), 6)
                            .EodEffDate = VBDateToCOMP(EodEffDate)
                            .EodUploadPayDate = VBDateToCOMP(EodUploadPayDate)
                            .EodProjBase = VarToCOMP3(EodProjBase, 9, 2)
                            .EodProjBonus = VarToCOMP3(EodProjBonus, 9, 2)
                            .EodPaidDaysBa = VarToCOMP(EodPaidDaysBa, 4, 2)
                            .EodPaidDaysAa = VarToCOMP(EodPaidDaysAa, 4, 2)
                            .EodPaidDaysTot = VarToCOMP(EodPaidDaysTot, 4, 2)
                            ' As in the QDBI branch, EodHdHoursDay needs at least seven elements.
                            .EodHdHoursDay_1 = VarToCOMP(EodHdHoursDay(0), 2, 2)
                            .EodHdHoursDay_2 = VarToCOMP(EodHdHoursDay(1), 2, 2)
                            .EodHdHoursDay_3 = VarToCOMP(EodHdHoursDay(2), 2, 2)
                            .EodHdHoursDay_4 = VarToCOMP(EodHdHoursDay(3), 2, 2)
                            .EodHdHoursDay_5 = VarToCOMP(EodHdHoursDay(4), 2, 2)
                            .EodHdHoursDay_6 = VarToCOMP(EodHdHoursDay(5), 2, 2)
                            .EodHdHoursDay_7 = VarToCOMP(EodHdHoursDay(6), 2, 2)
                            If EodUseHrsDayFlag IsNot Nothing Then .EodUseHrsDayFlag = VBStrToHPStr(EodUseHrsDayFlag.PadRight(1), 1) Else .EodUseHrsDayFlag = VBStrToHPStr(Space(1), 1)
                            If EodFlagRfu IsNot Nothing Then .EodFlagRfu = VBStrToHPStr(EodFlagRfu.PadRight(1), 1) Else .EodFlagRfu = VBStrToHPStr(Space(1), 1)
                            If EodPayrollEnd IsNot Nothing Then .EodPayrollEnd = VBStrToHPStr(EodPayrollEnd.PadRight(2), 2) Else .EodPayrollEnd = VBStrToHPStr(Space(2), 2)
                            ' Unlike the other dates in this branch, this one uses
                            ' VBDateToHPUnsignedNum, the same routine the QDBI branch uses.
                            .EodPayrollEndUpdDate = VBDateToHPUnsignedNum(EodPayrollEndUpdDate)
                            .EodOverlapDays = VarToHPUnsignedNum(EodOverlapDays, 2, 0)
                            ' The filler is padded to 88 spaces when null, so the record has its
                            ' full length even when EodRfu is unset.
                            If EodRfu IsNot Nothing Then .EodRfu = VBStrToHPStr(EodRfu.PadRight(88), 88) Else .EodRfu = VBStrToHPStr(Space(88), 88)

                            Return sHPInt.AsString
                        End With
                End Select
            Catch ex As Exception
                ' The message box blocks until the user closes it, and only then does the
                ' exception reach the caller. The text shows the original message and stack trace.
                MsgBox("Error in public AsString.  Class>PERPAY and structure>D_PC_ASN_DETAIL.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                ' The original exception is not attached as InnerException. Callers get only its
                ' message and stack trace, copied into the new exception's text.
                Throw New System.ApplicationException("Error in public AsString.  Class>PERPAY and structure>D_PC_ASN_DETAIL.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
            End Try
        End Function


    End Structure

End Class
