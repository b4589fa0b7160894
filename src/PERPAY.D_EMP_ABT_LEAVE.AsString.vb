' Turns one D_EMP_ABT_LEAVE value into a fixed-layout record string in one of two layouts, chosen
' by the format name passed to AsString. A "QDBI" request fills the sQDBIInt buffer and any other
' request fills sHPInt. Each member of the structure goes through a QSSHPNET converter that suits
' the target layout: padded text, a date form or a numeric form. The buffer's own AsString then
' produces the result. The ten-slot arrays for balances, probation flags and dates, and override
' flags and rates are copied slot by slot into members numbered _1 to _10, and any failure is
' shown in a message box and rethrown as an ApplicationException.
Imports LorroZo.TELTANORNetBase
Imports LorroZo.Database
Imports LorroZo.DatabaseFactory
Imports LorroZo.TELTANORNetShared

Partial Public Class PERPAY

#Region "********************************************************************** STRUCTURES ******************************************************************************************"
    Partial Public Structure D_EMP_ABT_LEAVE
        Implements IMasterfileRetriever

        ''' <summary>
        ''' The structure's own members are only read here. The chosen buffer field is overwritten
        ''' member by member on each call, so after a call it holds the values from that call for
        ''' every member assigned. EalBalance, EalProbFlag, EalProbEndDate, EalOverrideFlag and
        ''' EalOverrideRate are each indexed 0 to 9, so each must hold at least ten elements.
        ''' Otherwise the indexing throws and the catch block of the branch reports it.
        ''' </summary>
        Function AsString(ByVal DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.AsString


            ' Case and surrounding spaces are ignored, so " qdbi " becomes "QDBI" and takes the
            ' first branch. Values such as "", "HP" or "QDB" fall through to Case Else, so an
            ' unrecognised format gets the second layout rather than an error.
            Select Case Trim(UCase(DataFormatString))

                ' Compared with Case Else, this layout leaves out EalSsn0, EalDiNo and EalLgNo. It
                ' widens EalDiSsn to 3 and EalAuditId to 8, and it uses VBDateToHPUnsignedNum and
                ' VarToQDBISignedNum where the other layout uses the COMP converters.
                Case "QDBI"


                    ' Any exception from a converter or from an array index inside the With block
                    ' skips the Return, so a partly filled buffer is never handed back.
                    Try
                        ' The assignments below go into the sQDBIInt field named here, and the
                        ' Return after End With reads that same field.
                        With sQDBIInt

                                ' Nothing and an empty string both reach InflateString as three
                                ' spaces. A value such as "7" is first padded to "7  " and then
                                ' passed with width 3, fill "0" and False. PadRight never shortens
                                ' a string, so a longer value reaches the helper at its full
                                ' length.
                                If EalDiSsn IsNot Nothing Then
                                    .EalDiSsn = QSSHPNET.InflateString(EalDiSsn.PadRight(3), 3, "0", False)
                                Else
                                    .EalDiSsn = QSSHPNET.InflateString(Space(3), 3, "0", False)
                                End If

                                ' EalSsn is numeric and is converted with VarToHPUnsignedNum and
                                ' the arguments 9, 0 in both layouts, so this member is built the
                                ' same way whichever format is asked for.
                                .EalSsn = QSSHPNET.VarToHPUnsignedNum(EalSsn, 9, 0)

                                ' Every member passed to VBStrToHPStr has the same guard: Nothing
                                ' becomes spaces of the field width, and a short value is
                                ' right-padded first. For example, "S" becomes "S " for width 2,
                                ' and Nothing gives the same two spaces as "".
                                If EalLg IsNot Nothing Then
                                    .EalLg = QSSHPNET.VBStrToHPStr(EalLg.PadRight(2), 2)
                                Else
                                    .EalLg = QSSHPNET.VBStrToHPStr(Space(2), 2)
                                End If

                                ' EalLgCode is two characters wide in both layouts.
                                If EalLgCode IsNot Nothing Then
                                    .EalLgCode = QSSHPNET.VBStrToHPStr(EalLgCode.PadRight(2), 2)
                                Else
                                    .EalLgCode = QSSHPNET.VBStrToHPStr(Space(2), 2)
                                End If

                                ' In this layout dates go through VBDateToHPUnsignedNum, while
                                ' Case Else uses VBDateToCOMP for the same members, so a change to
                                ' date handling has to be made in both branches.
                                .EalLgStartDate = QSSHPNET.VBDateToHPUnsignedNum(EalLgStartDate)
                                .EalLgEndDate = QSSHPNET.VBDateToHPUnsignedNum(EalLgEndDate)
                                .EalBaseDate = QSSHPNET.VBDateToHPUnsignedNum(EalBaseDate)
                                ' The pay rate, all balances, the override rates, the hours, days
                                ' and months factors and both dock rates get the arguments 5, 2
                                ' here and in Case Else. Changing those arguments for one member
                                ' means changing it in both branches.
                                .EalPayRate = QSSHPNET.VarToQDBISignedNum(EalPayRate, 5, 2)
                                ' Array slot k feeds member k+1, so EalBalance(0) goes to
                                ' EalBalance_1 and EalBalance(9) to EalBalance_10. The array is
                                ' read as zero-based, and any element past index 9 is ignored.
                                .EalBalance_1 = QSSHPNET.VarToQDBISignedNum(EalBalance(0), 5, 2)
                                .EalBalance_2 = QSSHPNET.VarToQDBISignedNum(EalBalance(1), 5, 2)
                                .EalBalance_3 = QSSHPNET.VarToQDBISignedNum(EalBalance(2), 5, 2)
                                .EalBalance_4 = QSSHPNET.VarToQDBISignedNum(EalBalance(3), 5, 2)
                                .EalBalance_5 = QSSHPNET.VarToQDBISignedNum(EalBalance(4), 5, 2)
                                .EalBalance_6 = QSSHPNET.VarToQDBISignedNum(EalBalance(5), 5, 2)
                                .EalBalance_7 = QSSHPNET.VarToQDBISignedNum(EalBalance(6), 5, 2)
                                .EalBalance_8 = QSSHPNET.VarToQDBISignedNum(EalBalance(7), 5, 2)
                                .EalBalance_9 = QSSHPNET.VarToQDBISignedNum(EalBalance(8), 5, 2)
                                .EalBalance_10 = QSSHPNET.VarToQDBISignedNum(EalBalance(9), 5, 2)

                                ' Each probation flag is one character wide, and Nothing becomes a
                                ' single space. A longer string such as "YN" leaves PadRight(1)
                                ' unchanged, so what is kept is decided by VBStrToHPStr, not by
                                ' this method.
                                If EalProbFlag(0) IsNot Nothing Then
                                    .EalProbFlag_1 = QSSHPNET.VBStrToHPStr(EalProbFlag(0).PadRight(1), 1)
                                Else
                                    .EalProbFlag_1 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                                End If

                                If EalProbFlag(1) IsNot Nothing Then
                                    .EalProbFlag_2 = QSSHPNET.VBStrToHPStr(EalProbFlag(1).PadRight(1), 1)
                                Else
                                    .EalProbFlag_2 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                                End If

                                If EalProbFlag(2) IsNot Nothing Then
                                    .EalProbFlag_3 = QSSHPNET.VBStrToHPStr(EalProbFlag(2).PadRight(1), 1)
                                Else
                                    .EalProbFlag_3 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                                End If

                                If EalProbFlag(3) IsNot Nothing Then
                                    .EalProbFlag_4 = QSSHPNET.VBStrToHPStr(EalProbFlag(3).PadRight(1), 1)
                                Else
                                    .EalProbFlag_4 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                                End If

                                If EalProbFlag(4) IsNot Nothing Then
                                    .EalProbFlag_5 = QSSHPNET.VBStrToHPStr(EalProbFlag(4).PadRight(1), 1)
                                Else
                                    .EalProbFlag_5 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                                End If

                                If EalProbFlag(5) IsNot Nothing Then
                                    .EalProbFlag_6 = QSSHPNET.VBStrToHPStr(EalProbFlag(5).PadRight(1), 1)
                                Else
                                    .EalProbFlag_6 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                                End If

                                If EalProbFlag(6) IsNot Nothing Then
                                    .EalProbFlag_7 = QSSHPNET.VBStrToHPStr(EalProbFlag(6).PadRight(1), 1)
                                Else
                                    .EalProbFlag_7 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                                End If

                                If EalProbFlag(7) IsNot Nothing Then
                                    .EalProbFlag_8 = QSSHPNET.VBStrToHPStr(EalProbFlag(7).PadRight(1), 1)
                                Else
                                    .EalProbFlag_8 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                                End If

                                If EalProbFlag(8) IsNot Nothing Then
                                    .EalProbFlag_9 = QSSHPNET.VBStrToHPStr(EalProbFlag(8).PadRight(1), 1)
                                Else
                                    .EalProbFlag_9 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                                End If

                                If EalProbFlag(9) IsNot Nothing Then
                                    .EalProbFlag_10 = QSSHPNET.VBStrToHPStr(EalProbFlag(9).PadRight(1), 1)
                                Else
                                    .EalProbFlag_10 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                                End If

                                ' End dates pair with the flags above by index: EalProbFlag(k) and
                                ' EalProbEndDate(k) both land in slot k+1 of the buffer.
                                .EalProbEndDate_1 = QSSHPNET.VBDateToHPUnsignedNum(EalProbEndDate(0))
                                .EalProbEndDate_2 = QSSHPNET.VBDateToHPUnsignedNum(EalProbEndDate(1))
                                .EalProbEndDate_3 = QSSHPNET.VBDateToHPUnsignedNum(EalProbEndDate(2))
                                .EalProbEndDate_4 = QSSHPNET.VBDateToHPUnsignedNum(EalProbEndDate(3))
                                .EalProbEndDate_5 = QSSHPNET.VBDateToHPUnsignedNum(EalProbEndDate(4))
                                .EalProbEndDate_6 = QSSHPNET.VBDateToHPUnsignedNum(EalProbEndDate(5))
                                .EalProbEndDate_7 = QSSHPNET.VBDateToHPUnsignedNum(EalProbEndDate(6))
                                .EalProbEndDate_8 = QSSHPNET.VBDateToHPUnsignedNum(EalProbEndDate(7))
                                .EalProbEndDate_9 = QSSHPNET.VBDateToHPUnsignedNum(EalProbEndDate(8))
                                .EalProbEndDate_10 = QSSHPNET.VBDateToHPUnsignedNum(EalProbEndDate(9))

                                ' EalHrsOrDys is two characters in both layouts; "H" is sent as "H
                                ' ".
                                If EalHrsOrDys IsNot Nothing Then
                                    .EalHrsOrDys = QSSHPNET.VBStrToHPStr(EalHrsOrDys.PadRight(2), 2)
                                Else
                                    .EalHrsOrDys = QSSHPNET.VBStrToHPStr(Space(2), 2)
                                End If

                                ' Override flags follow the same one-character rule as the
                                ' probation flags. Each pairs by index with the override rate of
                                ' the same slot below.
                                If EalOverrideFlag(0) IsNot Nothing Then
                                    .EalOverrideFlag_1 = QSSHPNET.VBStrToHPStr(EalOverrideFlag(0).PadRight(1), 1)
                                Else
                                    .EalOverrideFlag_1 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                                End If

                                If EalOverrideFlag(1) IsNot Nothing Then
                                    .EalOverrideFlag_2 = QSSHPNET.VBStrToHPStr(EalOverrideFlag(1).PadRight(1), 1)
                                Else
                                    .EalOverrideFlag_2 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                                End If

                                If EalOverrideFlag(2) IsNot Nothing Then
                                    .EalOverrideFlag_3 = QSSHPNET.VBStrToHPStr(EalOverrideFlag(2).PadRight(1), 1)
                                Else
                                    .EalOverrideFlag_3 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                                End If

                                If EalOverrideFlag(3) IsNot Nothing Then
                                    .EalOverrideFlag_4 = QSSHPNET.VBStrToHPStr(EalOverrideFlag(3).PadRight(1), 1)
                                Else
                                    .EalOverrideFlag_4 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                                End If

                                If EalOverrideFlag(4) IsNot Nothing Then
                                    .EalOverrideFlag_5 = QSSHPNET.VBStrToHPStr(EalOverrideFlag(4).PadRight(1), 1)
                                Else
                                    .EalOverrideFlag_5 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                                End If

                                If EalOverrideFlag(5) IsNot Nothing Then
                                    .EalOverrideFlag_6 = QSSHPNET.VBStrToHPStr(EalOverrideFlag(5).PadRight(1), 1)
                                Else
                                    .EalOverrideFlag_6 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                                End If

                                If EalOverrideFlag(6) IsNot Nothing Then
                                    .EalOverrideFlag_7 = QSSHPNET.VBStrToHPStr(EalOverrideFlag(6).PadRight(1), 1)
                                Else
                                    .EalOverrideFlag_7 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                                End If

                                If EalOverrideFlag(7) IsNot Nothing Then
                                    .EalOverrideFlag_8 = QSSHPNET.VBStrToHPStr(EalOverrideFlag(7).PadRight(1), 1)
                                Else
                                    .EalOverrideFlag_8 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                                End If

                                If EalOverrideFlag(8) IsNot Nothing Then
                                    .EalOverrideFlag_9 = QSSHPNET.VBStrToHPStr(EalOverrideFlag(8).PadRight(1), 1)
                                Else
                                    .EalOverrideFlag_9 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                                End If

                                If EalOverrideFlag(9) IsNot Nothing Then
                                    .EalOverrideFlag_10 = QSSHPNET.VBStrToHPStr(EalOverrideFlag(9).PadRight(1), 1)
                                Else
                                    .EalOverrideFlag_10 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                                End If

                                ' EalOverrideRate(k) fills EalOverrideRate_(k+1), in line with
                                ' EalOverrideFlag(k) above.
                                .EalOverrideRate_1 = QSSHPNET.VarToQDBISignedNum(EalOverrideRate(0), 5, 2)
                                .EalOverrideRate_2 = QSSHPNET.VarToQDBISignedNum(EalOverrideRate(1), 5, 2)
                                .EalOverrideRate_3 = QSSHPNET.VarToQDBISignedNum(EalOverrideRate(2), 5, 2)
                                .EalOverrideRate_4 = QSSHPNET.VarToQDBISignedNum(EalOverrideRate(3), 5, 2)
                                .EalOverrideRate_5 = QSSHPNET.VarToQDBISignedNum(EalOverrideRate(4), 5, 2)
                                .EalOverrideRate_6 = QSSHPNET.VarToQDBISignedNum(EalOverrideRate(5), 5, 2)
                                .EalOverrideRate_7 = QSSHPNET.VarToQDBISignedNum(EalOverrideRate(6), 5, 2)
                                .EalOverrideRate_8 = QSSHPNET.VarToQDBISignedNum(EalOverrideRate(7), 5, 2)
                                .EalOverrideRate_9 = QSSHPNET.VarToQDBISignedNum(EalOverrideRate(8), 5, 2)
                                .EalOverrideRate_10 = QSSHPNET.VarToQDBISignedNum(EalOverrideRate(9), 5, 2)
                                ' The hours-per-day, days-per-year and months-per-year factors are
                                ' converted exactly like the rates, with the arguments 5, 2.
                                .EalHoursPerDay = QSSHPNET.VarToQDBISignedNum(EalHoursPerDay, 5, 2)
                                .EalDaysPerYear = QSSHPNET.VarToQDBISignedNum(EalDaysPerYear, 5, 2)
                                .EalMonthsPerYear = QSSHPNET.VarToQDBISignedNum(EalMonthsPerYear, 5, 2)
                                ' EalDateLastRolled and EalDateLastChanged use the same date
                                ' converter as the leave dates above, so all dates in one record
                                ' share one form.
                                .EalDateLastRolled = QSSHPNET.VBDateToHPUnsignedNum(EalDateLastRolled)
                                .EalDateLastChanged = QSSHPNET.VBDateToHPUnsignedNum(EalDateLastChanged)

                                ' The audit id is eight characters in this layout but four in Case
                                ' Else. "AB12" is sent here as "AB12" plus four spaces, and in the
                                ' other layout as "AB12" unchanged.
                                If EalAuditId IsNot Nothing Then
                                    .EalAuditId = QSSHPNET.VBStrToHPStr(EalAuditId.PadRight(8), 8)
                                Else
                                    .EalAuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                                End If

                                ' Audit time is passed as a number, not a date. Here it goes
                                ' through VarToHPUnsignedNum with 8, 0, while Case Else uses
                                ' VarToCOMP, not VarToCOMP3, with the same 8, 0.
                                .EalAuditDate = QSSHPNET.VBDateToHPUnsignedNum(EalAuditDate)
                                .EalAuditTime = QSSHPNET.VarToHPUnsignedNum(EalAuditTime, 8, 0)
                                ' Both dock rates use the shared 5, 2 arguments, like the other
                                ' rates.
                                .EalDockRate = QSSHPNET.VarToQDBISignedNum(EalDockRate, 5, 2)
                                .EalAltDockRate = QSSHPNET.VarToQDBISignedNum(EalAltDockRate, 5, 2)
                            End With

                            ' The text comes from the buffer's own AsString, so the member order
                            ' and total width of the record are set there rather than in this
                            ' method.
                            Return sQDBIInt.AsString

                        Catch ex As Exception
                            ' The message box is shown before the rethrow, so an interactive user
                            ' sees the failure even when the caller handles the exception. The
                            ' original message and stack trace are copied as text into the new
                            ' exception's message.
                            MsgBox("Error in public AsString.  Class>PERPAY and structure>D_EMP_ABT_LEAVE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                            ' Callers get an ApplicationException whose message names PERPAY and
                            ' D_EMP_ABT_LEAVE, which identifies the record type that failed to
                            ' format.
                            Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>D_EMP_ABT_LEAVE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        End Try


                ' This is the default layout, taken for every format string that is not "QDBI"
                ' after trimming and upper-casing.
                Case Else

                    ' Error handling works as in the QDBI branch: any failure while filling sHPInt
                    ' is shown and then rethrown, and nothing is returned.
                    Try
                        ' sHPInt is filled member by member like sQDBIInt, but it has three extra
                        ' members and different widths and converters.
                        With sHPInt

                                ' Here EalDiSsn is plain two-character text through VBStrToHPStr
                                ' instead of InflateString with width 3, so "7" is sent as "7 ".
                                If EalDiSsn IsNot Nothing Then
                                    .EalDiSsn = QSSHPNET.VBStrToHPStr(EalDiSsn.PadRight(2), 2)
                                Else
                                    .EalDiSsn = QSSHPNET.VBStrToHPStr(Space(2), 2)
                                End If

                                ' EalSsn0 exists only in this layout. It is converted with 1, 0
                                ' just before EalSsn with 9, 0, and the QDBI branch never reads
                                ' it.
                                .EalSsn0 = QSSHPNET.VarToHPUnsignedNum(EalSsn0, 1, 0)
                                .EalSsn = QSSHPNET.VarToHPUnsignedNum(EalSsn, 9, 0)

                                If EalLg IsNot Nothing Then
                                    .EalLg = QSSHPNET.VBStrToHPStr(EalLg.PadRight(2), 2)
                                Else
                                    .EalLg = QSSHPNET.VBStrToHPStr(Space(2), 2)
                                End If

                                ' EalDiNo and EalLgNo are written only in this layout, with the
                                ' usual two-character null guard; the QDBI buffer receives
                                ' neither.
                                If EalDiNo IsNot Nothing Then
                                    .EalDiNo = QSSHPNET.VBStrToHPStr(EalDiNo.PadRight(2), 2)
                                Else
                                    .EalDiNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                                End If

                                ' Same guard as EalDiNo: Nothing or "" becomes two spaces.
                                If EalLgNo IsNot Nothing Then
                                    .EalLgNo = QSSHPNET.VBStrToHPStr(EalLgNo.PadRight(2), 2)
                                Else
                                    .EalLgNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                                End If

                                If EalLgCode IsNot Nothing Then
                                    .EalLgCode = QSSHPNET.VBStrToHPStr(EalLgCode.PadRight(2), 2)
                                Else
                                    .EalLgCode = QSSHPNET.VBStrToHPStr(Space(2), 2)
                                End If

                                ' Dates in this layout go through VBDateToCOMP, not the
                                ' unsigned-number converter used for QDBI.
                                .EalLgStartDate = QSSHPNET.VBDateToCOMP(EalLgStartDate)
                                .EalLgEndDate = QSSHPNET.VBDateToCOMP(EalLgEndDate)
                                .EalBaseDate = QSSHPNET.VBDateToCOMP(EalBaseDate)
                                ' Numbers go through VarToCOMP3 with the same 5, 2 arguments that
                                ' the QDBI branch passes to VarToQDBISignedNum.
                                .EalPayRate = QSSHPNET.VarToCOMP3(EalPayRate, 5, 2)
                                ' The mapping is the same zero-based one as in the QDBI branch,
                                ' from EalBalance(0) to EalBalance_1 through EalBalance(9) to
                                ' EalBalance_10.
                                .EalBalance_1 = QSSHPNET.VarToCOMP3(EalBalance(0), 5, 2)
                                .EalBalance_2 = QSSHPNET.VarToCOMP3(EalBalance(1), 5, 2)
                                .EalBalance_3 = QSSHPNET.VarToCOMP3(EalBalance(2), 5, 2)
                                .EalBalance_4 = QSSHPNET.VarToCOMP3(EalBalance(3), 5, 2)
                                .EalBalance_5 = QSSHPNET.VarToCOMP3(EalBalance(4), 5, 2)
                                .EalBalance_6 = QSSHPNET.VarToCOMP3(EalBalance(5), 5, 2)
                                .EalBalance_7 = QSSHPNET.VarToCOMP3(EalBalance(6), 5, 2)
                                .EalBalance_8 = QSSHPNET.VarToCOMP3(EalBalance(7), 5, 2)
                                .EalBalance_9 = QSSHPNET.VarToCOMP3(EalBalance(8), 5, 2)
                                .EalBalance_10 = QSSHPNET.VarToCOMP3(EalBalance(9), 5, 2)

                                ' Probation flags are handled the same way in both layouts, one
                                ' character each with a space for Nothing.
                                If EalProbFlag(0) IsNot Nothing Then
                                    .EalProbFlag_1 = QSSHPNET.VBStrToHPStr(EalProbFlag(0).PadRight(1), 1)
                                Else
                                    .EalProbFlag_1 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                                End If

                                If EalProbFlag(1) IsNot Nothing Then
                                    .EalProbFlag_2 = QSSHPNET.VBStrToHPStr(EalProbFlag(1).PadRight(1), 1)
                                Else
                                    .EalProbFlag_2 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                                End If

                                If EalProbFlag(2) IsNot Nothing Then
                                    .EalProbFlag_3 = QSSHPNET.VBStrToHPStr(EalProbFlag(2).PadRight(1), 1)
                                Else
                                    .EalProbFlag_3 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                                End If

                                If EalProbFlag(3) IsNot Nothing Then
                                    .EalProbFlag_4 = QSSHPNET.VBStrToHPStr(EalProbFlag(3).PadRight(1), 1)
                                Else
                                    .EalProbFlag_4 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                                End If

                                If EalProbFlag(4) IsNot Nothing Then
                                    .EalProbFlag_5 = QSSHPNET.VBStrToHPStr(EalProbFlag(4).PadRight(1), 1)
                                Else
                                    .EalProbFlag_5 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                                End If

                                If EalProbFlag(5) IsNot Nothing Then
                                    .EalProbFlag_6 = QSSHPNET.VBStrToHPStr(EalProbFlag(5).PadRight(1), 1)
                                Else
                                    .EalProbFlag_6 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                                End If

                                If EalProbFlag(6) IsNot Nothing Then
                                    .EalProbFlag_7 = QSSHPNET.VBStrToHPStr(EalProbFlag(6).PadRight(1), 1)
                                Else
                                    .EalProbFlag_7 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                                End If

                                If EalProbFlag(7) IsNot Nothing Then
                                    .EalProbFlag_8 = QSSHPNET.VBStrToHPStr(EalProbFlag(7).PadRight(1), 1)
                                Else
                                    .EalProbFlag_8 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                                End If

                                If EalProbFlag(8) IsNot Nothing Then
                                    .EalProbFlag_9 = QSSHPNET.VBStrToHPStr(EalProbFlag(8).PadRight(1), 1)
                                Else
                                    .EalProbFlag_9 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                                End If

                                If EalProbFlag(9) IsNot Nothing Then
                                    .EalProbFlag_10 = QSSHPNET.VBStrToHPStr(EalProbFlag(9).PadRight(1), 1)
                                Else
                                    .EalProbFlag_10 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                                End If

                                ' Each end date lands in the same slot as its flag above, in COMP
                                ' date form.
                                .EalProbEndDate_1 = QSSHPNET.VBDateToCOMP(EalProbEndDate(0))
                                .EalProbEndDate_2 = QSSHPNET.VBDateToCOMP(EalProbEndDate(1))
                                .EalProbEndDate_3 = QSSHPNET.VBDateToCOMP(EalProbEndDate(2))
                                .EalProbEndDate_4 = QSSHPNET.VBDateToCOMP(EalProbEndDate(3))
                                .EalProbEndDate_5 = QSSHPNET.VBDateToCOMP(EalProbEndDate(4))
                                .EalProbEndDate_6 = QSSHPNET.VBDateToCOMP(EalProbEndDate(5))
                                .EalProbEndDate_7 = QSSHPNET.VBDateToCOMP(EalProbEndDate(6))
                                .EalProbEndDate_8 = QSSHPNET.VBDateToCOMP(EalProbEndDate(7))
                                .EalProbEndDate_9 = QSSHPNET.VBDateToCOMP(EalProbEndDate(8))
                                .EalProbEndDate_10 = QSSHPNET.VBDateToCOMP(EalProbEndDate(9))

                                ' EalHrsOrDys keeps its two-character width here as well.
                                If EalHrsOrDys IsNot Nothing Then
                                    .EalHrsOrDys = QSSHPNET.VBStrToHPStr(EalHrsOrDys.PadRight(2), 2)
                                Else
                                    .EalHrsOrDys = QSSHPNET.VBStrToHPStr(Space(2), 2)
                                End If

                                ' Override flags match the QDBI branch exactly and pair by index
                                ' with the override rates below.
                                If EalOverrideFlag(0) IsNot Nothing Then
                                    .EalOverrideFlag_1 = QSSHPNET.VBStrToHPStr(EalOverrideFlag(0).PadRight(1), 1)
                                Else
                                    .EalOverrideFlag_1 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                                End If

                                If EalOverrideFlag(1) IsNot Nothing Then
                                    .EalOverrideFlag_2 = QSSHPNET.VBStrToHPStr(EalOverrideFlag(1).PadRight(1), 1)
                                Else
                                    .EalOverrideFlag_2 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                                End If

                                If EalOverrideFlag(2) IsNot Nothing Then
                                    .EalOverrideFlag_3 = QSSHPNET.VBStrToHPStr(EalOverrideFlag(2).PadRight(1), 1)
                                Else
                                    .EalOverrideFlag_3 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                                End If

                                If EalOverrideFlag(3) IsNot Nothing Then
                                    .EalOverrideFlag_4 = QSSHPNET.VBStrToHPStr(EalOverrideFlag(3).PadRight(1), 1)
                                Else
                                    .EalOverrideFlag_4 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                                End If

                                If EalOverrideFlag(4) IsNot Nothing Then
                                    .EalOverrideFlag_5 = QSSHPNET.VBStrToHPStr(EalOverrideFlag(4).PadRight(1), 1)
                                Else
                                    .EalOverrideFlag_5 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                                End If

                                If EalOverrideFlag(5) IsNot Nothing Then
                                    .EalOverrideFlag_6 = QSSHPNET.VBStrToHPStr(EalOverrideFlag(5).PadRight(1), 1)
                                Else
                                    .EalOverrideFlag_6 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                                End If

                                If EalOverrideFlag(6) IsNot Nothing Then
                                    .EalOverrideFlag_7 = QSSHPNET.VBStrToHPStr(EalOverrideFlag(6).PadRight(1), 1)
                                Else
                                    .EalOverrideFlag_7 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                                End If

                                If EalOverrideFlag(7) IsNot Nothing Then
                                    .EalOverrideFlag_8 = QSSHPNET.VBStrToHPStr(EalOverrideFlag(7).PadRight(1), 1)
                                Else
                                    .EalOverrideFlag_8 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                                End If

                                If EalOverrideFlag(8) IsNot Nothing Then
                                    .EalOverrideFlag_9 = QSSHPNET.VBStrToHPStr(EalOverrideFlag(8).PadRight(1), 1)
                                Else
                                    .EalOverrideFlag_9 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                                End If

                                If EalOverrideFlag(9) IsNot Nothing Then
                                    .EalOverrideFlag_10 = QSSHPNET.VBStrToHPStr(EalOverrideFlag(9).PadRight(1), 1)
                                Else
                                    .EalOverrideFlag_10 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                                End If

                                ' Override rates use VarToCOMP3 with 5, 2, and slot k again fills
                                ' member k+1.
                                .EalOverrideRate_1 = QSSHPNET.VarToCOMP3(EalOverrideRate(0), 5, 2)
                                .EalOverrideRate_2 = QSSHPNET.VarToCOMP3(EalOverrideRate(1), 5, 2)
                                .EalOverrideRate_3 = QSSHPNET.VarToCOMP3(EalOverrideRate(2), 5, 2)
                                .EalOverrideRate_4 = QSSHPNET.VarToCOMP3(EalOverrideRate(3), 5, 2)
                                .EalOverrideRate_5 = QSSHPNET.VarToCOMP3(EalOverrideRate(4), 5, 2)
                                .EalOverrideRate_6 = QSSHPNET.VarToCOMP3(EalOverrideRate(5), 5, 2)
                                .EalOverrideRate_7 = QSSHPNET.VarToCOMP3(EalOverrideRate(6), 5, 2)
                                .EalOverrideRate_8 = QSSHPNET.VarToCOMP3(EalOverrideRate(7), 5, 2)
                                .EalOverrideRate_9 = QSSHPNET.VarToCOMP3(EalOverrideRate(8), 5, 2)
                                .EalOverrideRate_10 = QSSHPNET.VarToCOMP3(EalOverrideRate(9), 5, 2)
                                ' The three factors use the same packed conversion as the rates.
                                .EalHoursPerDay = QSSHPNET.VarToCOMP3(EalHoursPerDay, 5, 2)
                                .EalDaysPerYear = QSSHPNET.VarToCOMP3(EalDaysPerYear, 5, 2)
                                .EalMonthsPerYear = QSSHPNET.VarToCOMP3(EalMonthsPerYear, 5, 2)
                                ' The last-rolled and last-changed dates use the same COMP date
                                ' converter as the other dates in this layout.
                                .EalDateLastRolled = QSSHPNET.VBDateToCOMP(EalDateLastRolled)
                                .EalDateLastChanged = QSSHPNET.VBDateToCOMP(EalDateLastChanged)

                                ' The audit id is four characters here. A longer value, such as an
                                ' eight-character id, is not shortened by PadRight, so how it is
                                ' handled is left to VBStrToHPStr.
                                If EalAuditId IsNot Nothing Then
                                    .EalAuditId = QSSHPNET.VBStrToHPStr(EalAuditId.PadRight(4), 4)
                                Else
                                    .EalAuditId = QSSHPNET.VBStrToHPStr(Space(4), 4)
                                End If

                                ' Audit date is a COMP date. Audit time uses VarToCOMP with 8, 0
                                ' rather than VarToCOMP3, unlike the other numbers in this layout.
                                .EalAuditDate = QSSHPNET.VBDateToCOMP(EalAuditDate)
                                .EalAuditTime = QSSHPNET.VarToCOMP(EalAuditTime, 8, 0)
                                ' Both dock rates are converted like the other rates, with
                                ' VarToCOMP3 and 5, 2.
                                .EalDockRate = QSSHPNET.VarToCOMP3(EalDockRate, 5, 2)
                                .EalAltDockRate = QSSHPNET.VarToCOMP3(EalAltDockRate, 5, 2)
                            End With

                            ' Member order and total width again come from the buffer's own
                            ' AsString, here sHPInt's.
                            Return sHPInt.AsString

                        Catch ex As Exception
                            ' Same reporting as the QDBI branch: a message box first, then an
                            ' ApplicationException carrying the original message and stack trace
                            ' as text.
                            MsgBox("Error in public AsString.  Class>PERPAY and structure>D_EMP_ABT_LEAVE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                            Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>D_EMP_ABT_LEAVE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        End Try


            End Select


        End Function

    End Structure
#End Region


End Class
