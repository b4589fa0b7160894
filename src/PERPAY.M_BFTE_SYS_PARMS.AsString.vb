' Serializes one M_BFTE_SYS_PARMS record into a fixed-width string in one of two layouts, chosen
' by the format name the caller passes to AsString. The record's members are copied into a layout
' buffer through QSSHPNET conversion helpers: sQDBIInt for "QDBI" and sHPInt for any other name.
' That buffer's own AsString then produces the result. String members are padded to the slot
' width, or replaced by blanks of that width when they are Nothing. The two layouts differ in
' several widths, in how the district, year, dates, times and counter are encoded, and in whether
' the display codes are written.
Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY

    Partial Public Structure M_BFTE_SYS_PARMS

        Implements IMasterfileRetriever

        ''' <summary>
        ''' This method is reached through IMasterfileRetriever.AsString. Each call overwrites the
        ''' members of the chosen buffer, so afterwards that buffer holds the values from the latest
        ''' call. Any exception raised while filling or rendering the buffer is reported in a
        ''' message box and rethrown as an ApplicationException.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements IMasterfileRetriever.AsString
            ' The test ignores letter case and leading or trailing spaces, so " qdbi " selects the
            ' QDBI layout. Any other value, including an empty string or Nothing, falls through to
            ' the sHPInt layout rather than raising an error.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' Each string member follows one pattern: it is padded with PadRight to the
                    ' slot width and converted, or Space of that width is passed when the member
                    ' is Nothing. Either way the converter never receives Nothing. The unqualified
                    ' names on the right are the record's members, and the dotted names are slots
                    ' of sQDBIInt.
                    With sQDBIInt
                        If BfspDist IsNot Nothing Then
                            ' The district gets three characters here, against two in the other
                            ' layout. PadRight only lengthens, so "7" becomes "7" plus two spaces
                            ' before InflateString is asked for width 3 with "0" as its fill
                            ' argument. A value longer than three characters is passed on
                            ' unshortened.
                            .BfspDist = QSSHPNET.InflateString(BfspDist.PadRight(3), 3, "0", False)
                        Else
                            .BfspDist = QSSHPNET.InflateString(Space(3), 3, "0", False)
                        End If
                        If BfspYear IsNot Nothing Then
                            ' The year is handed over as four characters with the "XXXX" argument
                            ' and converted by VBStrToQDBIYear; an input of "2" arrives as "2"
                            ' plus three spaces. The other layout stores the year as just two
                            ' plain characters.
                            .BfspYear = QSSHPNET.VBStrToQDBIYear(BfspYear.PadRight(4), "XXXX")
                        Else
                            .BfspYear = QSSHPNET.VBStrToQDBIYear(Space(4), "XXXX")
                        End If
                        ' BfspAcField is read at indexes 0 through 7 into slots _1 to _8, so the
                        ' array must exist and hold at least eight elements. A Nothing array or a
                        ' shorter one throws inside the Try and ends in the catch block. A Nothing
                        ' element, unlike a Nothing array, simply becomes two blanks.
                        If BfspAcField(0) IsNot Nothing Then
                            .BfspAcField_1 = QSSHPNET.VBStrToHPStr(BfspAcField(0).PadRight(2), 2)
                        Else
                            .BfspAcField_1 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If BfspAcField(1) IsNot Nothing Then
                            .BfspAcField_2 = QSSHPNET.VBStrToHPStr(BfspAcField(1).PadRight(2), 2)
                        Else
                            .BfspAcField_2 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If BfspAcField(2) IsNot Nothing Then
                            .BfspAcField_3 = QSSHPNET.VBStrToHPStr(BfspAcField(2).PadRight(2), 2)
                        Else
                            .BfspAcField_3 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If BfspAcField(3) IsNot Nothing Then
                            .BfspAcField_4 = QSSHPNET.VBStrToHPStr(BfspAcField(3).PadRight(2), 2)
                        Else
                            .BfspAcField_4 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If BfspAcField(4) IsNot Nothing Then
                            .BfspAcField_5 = QSSHPNET.VBStrToHPStr(BfspAcField(4).PadRight(2), 2)
                        Else
                            .BfspAcField_5 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If BfspAcField(5) IsNot Nothing Then
                            .BfspAcField_6 = QSSHPNET.VBStrToHPStr(BfspAcField(5).PadRight(2), 2)
                        Else
                            .BfspAcField_6 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If BfspAcField(6) IsNot Nothing Then
                            .BfspAcField_7 = QSSHPNET.VBStrToHPStr(BfspAcField(6).PadRight(2), 2)
                        Else
                            .BfspAcField_7 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If BfspAcField(7) IsNot Nothing Then
                            .BfspAcField_8 = QSSHPNET.VBStrToHPStr(BfspAcField(7).PadRight(2), 2)
                        Else
                            .BfspAcField_8 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If BfspAcHeading IsNot Nothing Then
                            ' The heading (20 characters) and the prompt (12 characters) have the
                            ' same widths in both layouts.
                            .BfspAcHeading = QSSHPNET.VBStrToHPStr(BfspAcHeading.PadRight(20), 20)
                        Else
                            .BfspAcHeading = QSSHPNET.VBStrToHPStr(Space(20), 20)
                        End If
                        If BfspAcPrompt IsNot Nothing Then
                            .BfspAcPrompt = QSSHPNET.VBStrToHPStr(BfspAcPrompt.PadRight(12), 12)
                        Else
                            .BfspAcPrompt = QSSHPNET.VBStrToHPStr(Space(12), 12)
                        End If
                        If BfspLastSynchId IsNot Nothing Then
                            ' The four last-run ids use eight characters here and four in the
                            ' other layout. For example, "AB" becomes "AB" plus six spaces here,
                            ' but "AB" plus two spaces there.
                            .BfspLastSynchId = QSSHPNET.VBStrToHPStr(BfspLastSynchId.PadRight(8), 8)
                        Else
                            .BfspLastSynchId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If BfspLastPp0020Id IsNot Nothing Then
                            .BfspLastPp0020Id = QSSHPNET.VBStrToHPStr(BfspLastPp0020Id.PadRight(8), 8)
                        Else
                            .BfspLastPp0020Id = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If BfspLastPp02poId IsNot Nothing Then
                            .BfspLastPp02poId = QSSHPNET.VBStrToHPStr(BfspLastPp02poId.PadRight(8), 8)
                        Else
                            .BfspLastPp02poId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If BfspLastRfuId IsNot Nothing Then
                            .BfspLastRfuId = QSSHPNET.VBStrToHPStr(BfspLastRfuId.PadRight(8), 8)
                        Else
                            .BfspLastRfuId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        ' Dates go straight to VBDateToHPUnsignedNum with no null check, so an
                        ' unset date is handled only by that helper. The other layout passes the
                        ' same four dates and the audit date to VBDateToCOMP instead.
                        .BfspLastSynchDate = QSSHPNET.VBDateToHPUnsignedNum(BfspLastSynchDate)
                        .BfspLastPp0020Date = QSSHPNET.VBDateToHPUnsignedNum(BfspLastPp0020Date)
                        .BfspLastPp02poDate = QSSHPNET.VBDateToHPUnsignedNum(BfspLastPp02poDate)
                        .BfspLastRfuDate = QSSHPNET.VBDateToHPUnsignedNum(BfspLastRfuDate)
                        ' Time values go through VarToHPUnsignedNum with the arguments 8 and 0,
                        ' the same pair used for the counter and the audit time. The other layout
                        ' calls VarToCOMP with that same pair.
                        .BfspLastSynchTime = QSSHPNET.VarToHPUnsignedNum(BfspLastSynchTime, 8, 0)
                        .BfspLastPp0020Time = QSSHPNET.VarToHPUnsignedNum(BfspLastPp0020Time, 8, 0)
                        .BfspLastPp02poTime = QSSHPNET.VarToHPUnsignedNum(BfspLastPp02poTime, 8, 0)
                        .BfspLastRfuTime = QSSHPNET.VarToHPUnsignedNum(BfspLastRfuTime, 8, 0)
                        If BfspCtlReqSchedule IsNot Nothing Then
                            ' The eight flag members that follow are single-character slots.
                            ' PadRight(1) turns an empty string into one space, and Nothing also
                            ' becomes one space, so an unset flag reads as a blank in the output.
                            .BfspCtlReqSchedule = QSSHPNET.VBStrToHPStr(BfspCtlReqSchedule.PadRight(1), 1)
                        Else
                            .BfspCtlReqSchedule = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If BfspCtlReqRange IsNot Nothing Then
                            .BfspCtlReqRange = QSSHPNET.VBStrToHPStr(BfspCtlReqRange.PadRight(1), 1)
                        Else
                            .BfspCtlReqRange = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If BfspUseFteAdj IsNot Nothing Then
                            .BfspUseFteAdj = QSSHPNET.VBStrToHPStr(BfspUseFteAdj.PadRight(1), 1)
                        Else
                            .BfspUseFteAdj = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If BfspManufactureFte IsNot Nothing Then
                            .BfspManufactureFte = QSSHPNET.VBStrToHPStr(BfspManufactureFte.PadRight(1), 1)
                        Else
                            .BfspManufactureFte = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If BfspLockPos IsNot Nothing Then
                            .BfspLockPos = QSSHPNET.VBStrToHPStr(BfspLockPos.PadRight(1), 1)
                        Else
                            .BfspLockPos = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If BfspQuestionPreset IsNot Nothing Then
                            .BfspQuestionPreset = QSSHPNET.VBStrToHPStr(BfspQuestionPreset.PadRight(1), 1)
                        Else
                            .BfspQuestionPreset = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If BfspEnforceBfte IsNot Nothing Then
                            .BfspEnforceBfte = QSSHPNET.VBStrToHPStr(BfspEnforceBfte.PadRight(1), 1)
                        Else
                            .BfspEnforceBfte = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If BfspRequireDesc IsNot Nothing Then
                            .BfspRequireDesc = QSSHPNET.VBStrToHPStr(BfspRequireDesc.PadRight(1), 1)
                        Else
                            .BfspRequireDesc = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If BfspFlagRfu IsNot Nothing Then
                            ' BfspFlagRfu is twelve characters wide in both layouts.
                            .BfspFlagRfu = QSSHPNET.VBStrToHPStr(BfspFlagRfu.PadRight(12), 12)
                        Else
                            .BfspFlagRfu = QSSHPNET.VBStrToHPStr(Space(12), 12)
                        End If
                        ' The counter BfspNextId is numeric and is converted like the times, with
                        ' no null check.
                        .BfspNextId = QSSHPNET.VarToHPUnsignedNum(BfspNextId, 8, 0)
                        If BfspAuditId IsNot Nothing Then
                            ' The audit id is eight characters here and four in the other layout,
                            ' matching the widths of the last-run ids.
                            .BfspAuditId = QSSHPNET.VBStrToHPStr(BfspAuditId.PadRight(8), 8)
                        Else
                            .BfspAuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        .BfspAuditDate = QSSHPNET.VBDateToHPUnsignedNum(BfspAuditDate)
                        .BfspAuditTime = QSSHPNET.VarToHPUnsignedNum(BfspAuditTime, 8, 0)
                        ' The five display codes, BfspAcDisp(0) to BfspAcDisp(4), are written only
                        ' in this layout; the other branch never reads them. The array must exist
                        ' with at least five elements, or the call fails into the catch block.
                        If BfspAcDisp(0) IsNot Nothing Then
                            .BfspAcDisp_1 = QSSHPNET.VBStrToHPStr(BfspAcDisp(0).PadRight(2), 2)
                        Else
                            .BfspAcDisp_1 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If BfspAcDisp(1) IsNot Nothing Then
                            .BfspAcDisp_2 = QSSHPNET.VBStrToHPStr(BfspAcDisp(1).PadRight(2), 2)
                        Else
                            .BfspAcDisp_2 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If BfspAcDisp(2) IsNot Nothing Then
                            .BfspAcDisp_3 = QSSHPNET.VBStrToHPStr(BfspAcDisp(2).PadRight(2), 2)
                        Else
                            .BfspAcDisp_3 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If BfspAcDisp(3) IsNot Nothing Then
                            .BfspAcDisp_4 = QSSHPNET.VBStrToHPStr(BfspAcDisp(3).PadRight(2), 2)
                        Else
                            .BfspAcDisp_4 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If BfspAcDisp(4) IsNot Nothing Then
                            .BfspAcDisp_5 = QSSHPNET.VBStrToHPStr(BfspAcDisp(4).PadRight(2), 2)
                        Else
                            .BfspAcDisp_5 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                    End With
                    ' Assigning to the function name sets the return value, taken from the
                    ' buffer's own rendering. If anything above throws, this line is skipped and
                    ' the function exits through the catch block instead of returning.
                    AsString = sQDBIInt.AsString
                Catch ex As Exception
                    ' The message box shows the class, structure, message and stack trace before
                    ' the rethrow. Because it is a modal dialog, the caller sees the exception
                    ' only after the dialog is closed.
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>M_BFTE_SYS_PARMS.  " _
                        & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    ' The new ApplicationException carries the original message and stack trace as
                    ' text only. The caught exception is not attached as its inner exception, so
                    ' callers can catch ApplicationException but cannot recover the original
                    ' exception type from it.
                    Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>M_BFTE_SYS_PARMS.  " _
                        & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                ' Every format name other than QDBI lands here, so this is the default layout.
                Try
                    ' The same pad-or-blank pattern writes into sHPInt. Widths differ from the
                    ' QDBI layout for the district, year, last-run ids and audit id, and no
                    ' display codes are written.
                    With sHPInt
                        If BfspDist IsNot Nothing Then
                            ' The district takes two characters here: "7" becomes "7" plus one
                            ' space and goes through plain VBStrToHPStr rather than InflateString.
                            .BfspDist = QSSHPNET.VBStrToHPStr(BfspDist.PadRight(2), 2)
                        Else
                            .BfspDist = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If BfspYear IsNot Nothing Then
                            ' The year is stored as two plain characters, not through
                            ' VBStrToQDBIYear. A four-character year is passed unshortened with
                            ' width 2, so what ends up in the slot depends on VBStrToHPStr.
                            .BfspYear = QSSHPNET.VBStrToHPStr(BfspYear.PadRight(2), 2)
                        Else
                            .BfspYear = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        ' BfspAcField needs at least eight elements here too, just as in the QDBI
                        ' layout.
                        If BfspAcField(0) IsNot Nothing Then
                            .BfspAcField_1 = QSSHPNET.VBStrToHPStr(BfspAcField(0).PadRight(2), 2)
                        Else
                            .BfspAcField_1 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If BfspAcField(1) IsNot Nothing Then
                            .BfspAcField_2 = QSSHPNET.VBStrToHPStr(BfspAcField(1).PadRight(2), 2)
                        Else
                            .BfspAcField_2 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If BfspAcField(2) IsNot Nothing Then
                            .BfspAcField_3 = QSSHPNET.VBStrToHPStr(BfspAcField(2).PadRight(2), 2)
                        Else
                            .BfspAcField_3 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If BfspAcField(3) IsNot Nothing Then
                            .BfspAcField_4 = QSSHPNET.VBStrToHPStr(BfspAcField(3).PadRight(2), 2)
                        Else
                            .BfspAcField_4 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If BfspAcField(4) IsNot Nothing Then
                            .BfspAcField_5 = QSSHPNET.VBStrToHPStr(BfspAcField(4).PadRight(2), 2)
                        Else
                            .BfspAcField_5 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If BfspAcField(5) IsNot Nothing Then
                            .BfspAcField_6 = QSSHPNET.VBStrToHPStr(BfspAcField(5).PadRight(2), 2)
                        Else
                            .BfspAcField_6 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If BfspAcField(6) IsNot Nothing Then
                            .BfspAcField_7 = QSSHPNET.VBStrToHPStr(BfspAcField(6).PadRight(2), 2)
                        Else
                            .BfspAcField_7 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If BfspAcField(7) IsNot Nothing Then
                            .BfspAcField_8 = QSSHPNET.VBStrToHPStr(BfspAcField(7).PadRight(2), 2)
                        Else
                            .BfspAcField_8 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If BfspAcHeading IsNot Nothing Then
                            .BfspAcHeading = QSSHPNET.VBStrToHPStr(BfspAcHeading.PadRight(20), 20)
                        Else
                            .BfspAcHeading = QSSHPNET.VBStrToHPStr(Space(20), 20)
                        End If
                        If BfspAcPrompt IsNot Nothing Then
                            .BfspAcPrompt = QSSHPNET.VBStrToHPStr(BfspAcPrompt.PadRight(12), 12)
                        Else
                            .BfspAcPrompt = QSSHPNET.VBStrToHPStr(Space(12), 12)
                        End If
                        If BfspLastSynchId IsNot Nothing Then
                            ' Ids are four characters in this layout, so "AB" becomes "AB" plus
                            ' two spaces.
                            .BfspLastSynchId = QSSHPNET.VBStrToHPStr(BfspLastSynchId.PadRight(4), 4)
                        Else
                            .BfspLastSynchId = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If
                        If BfspLastPp0020Id IsNot Nothing Then
                            .BfspLastPp0020Id = QSSHPNET.VBStrToHPStr(BfspLastPp0020Id.PadRight(4), 4)
                        Else
                            .BfspLastPp0020Id = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If
                        If BfspLastPp02poId IsNot Nothing Then
                            .BfspLastPp02poId = QSSHPNET.VBStrToHPStr(BfspLastPp02poId.PadRight(4), 4)
                        Else
                            .BfspLastPp02poId = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If
                        If BfspLastRfuId IsNot Nothing Then
                            .BfspLastRfuId = QSSHPNET.VBStrToHPStr(BfspLastRfuId.PadRight(4), 4)
                        Else
                            .BfspLastRfuId = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If
                        ' VBDateToCOMP replaces the unsigned-number conversion of the other layout
                        ' for the four last-run dates. No null check precedes these calls.
                        .BfspLastSynchDate = QSSHPNET.VBDateToCOMP(BfspLastSynchDate)
                        .BfspLastPp0020Date = QSSHPNET.VBDateToCOMP(BfspLastPp0020Date)
                        .BfspLastPp02poDate = QSSHPNET.VBDateToCOMP(BfspLastPp02poDate)
                        .BfspLastRfuDate = QSSHPNET.VBDateToCOMP(BfspLastRfuDate)
                        ' Times use VarToCOMP with the same 8 and 0 arguments that the other
                        ' layout passes to VarToHPUnsignedNum.
                        .BfspLastSynchTime = QSSHPNET.VarToCOMP(BfspLastSynchTime, 8, 0)
                        .BfspLastPp0020Time = QSSHPNET.VarToCOMP(BfspLastPp0020Time, 8, 0)
                        .BfspLastPp02poTime = QSSHPNET.VarToCOMP(BfspLastPp02poTime, 8, 0)
                        .BfspLastRfuTime = QSSHPNET.VarToCOMP(BfspLastRfuTime, 8, 0)
                        If BfspCtlReqSchedule IsNot Nothing Then
                            .BfspCtlReqSchedule = QSSHPNET.VBStrToHPStr(BfspCtlReqSchedule.PadRight(1), 1)
                        Else
                            .BfspCtlReqSchedule = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If BfspCtlReqRange IsNot Nothing Then
                            .BfspCtlReqRange = QSSHPNET.VBStrToHPStr(BfspCtlReqRange.PadRight(1), 1)
                        Else
                            .BfspCtlReqRange = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If BfspUseFteAdj IsNot Nothing Then
                            .BfspUseFteAdj = QSSHPNET.VBStrToHPStr(BfspUseFteAdj.PadRight(1), 1)
                        Else
                            .BfspUseFteAdj = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If BfspManufactureFte IsNot Nothing Then
                            .BfspManufactureFte = QSSHPNET.VBStrToHPStr(BfspManufactureFte.PadRight(1), 1)
                        Else
                            .BfspManufactureFte = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If BfspLockPos IsNot Nothing Then
                            .BfspLockPos = QSSHPNET.VBStrToHPStr(BfspLockPos.PadRight(1), 1)
                        Else
                            .BfspLockPos = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If BfspQuestionPreset IsNot Nothing Then
                            .BfspQuestionPreset = QSSHPNET.VBStrToHPStr(BfspQuestionPreset.PadRight(1), 1)
                        Else
                            .BfspQuestionPreset = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If BfspEnforceBfte IsNot Nothing Then
                            .BfspEnforceBfte = QSSHPNET.VBStrToHPStr(BfspEnforceBfte.PadRight(1), 1)
                        Else
                            .BfspEnforceBfte = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If BfspRequireDesc IsNot Nothing Then
                            .BfspRequireDesc = QSSHPNET.VBStrToHPStr(BfspRequireDesc.PadRight(1), 1)
                        Else
                            .BfspRequireDesc = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If BfspFlagRfu IsNot Nothing Then
                            .BfspFlagRfu = QSSHPNET.VBStrToHPStr(BfspFlagRfu.PadRight(12), 12)
                        Else
                            .BfspFlagRfu = QSSHPNET.VBStrToHPStr(Space(12), 12)
                        End If
                        ' In this layout the counter is converted through VarToCOMP, like the
                        ' times.
                        .BfspNextId = QSSHPNET.VarToCOMP(BfspNextId, 8, 0)
                        If BfspAuditId IsNot Nothing Then
                            ' The audit id is four characters here and eight in the QDBI layout.
                            .BfspAuditId = QSSHPNET.VBStrToHPStr(BfspAuditId.PadRight(4), 4)
                        Else
                            .BfspAuditId = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If
                        .BfspAuditDate = QSSHPNET.VBDateToCOMP(BfspAuditDate)
                        ' This is the last member written for this layout. BfspAcDisp is never
                        ' read on this path, so that array need not exist when a non-QDBI format
                        ' is requested.
                        .BfspAuditTime = QSSHPNET.VarToCOMP(BfspAuditTime, 8, 0)
                    End With
                    ' Returns the string rendered by sHPInt, on the same terms as the QDBI branch.
                    AsString = sHPInt.AsString
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>M_BFTE_SYS_PARMS.  " _
                        & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    ' This branch reports and rethrows the same way as the QDBI branch, with
                    ' identical text. As a result, the message does not say which layout was being
                    ' built.
                    Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>M_BFTE_SYS_PARMS.  " _
                        & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function

    End Structure

End Class
