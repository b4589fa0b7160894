' Turns one D_WRH_HISTORY work-request history record into a fixed-width string in one of two
' layouts, chosen by a format name. AsString copies each member into a layout holder: sQDBIInt for
' "QDBI" and sHPInt for every other name. Text members are padded to a set width and dates and
' amounts go through encoders specific to each layout, then the holder's own AsString builds the
' result. A null text member becomes blanks of the field width, so each field keeps its width. On
' any failure a message box is shown and the error is rethrown as ApplicationException.
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetBase.QSSHPNET

Partial Public Class RETSYS

''' <summary>
''' This is at the WR level and contains the history of the WR.  This structure is duplicated from one in LIS.
''' </summary>
    Partial Public Structure D_WRH_HISTORY
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever
        'wr number
        'discontinued indicator ssn
        'ssn-number-redefined
        'social security number
        'the date in which the wr was paid
        'calculate retro flag
        'create retro transaction flag
        'default replacement period
        'stars default service beginning date
        'stars default service ending date
        'the persons default service date
        'account class
        'labor rate for the segment, usually from classcat
        'rate type codes from class/category file defines how segment hours have to be entered either 40 hours per week or 2080 hours per year.
        'hours or money worked for the segment.
        'type of pay for segment. i.e. regular labor or shift differential.
        'standard deduction profile for this wr.
        'the pay schedule, i.e. monthly, semi monthly, biweekly. this is used for total compensation worksheets.
        'is the staff unavailable for service?
        'has the wr been created from an existing one
        'retro base amount must default to pay-rate
        'this is the formula deductions that apply to this staff
        'this is the wr number that the staff usually works
        'default period pay period for this wr
        'the services begin date
        'the services end date
        'staff who last updated this record
        'date record was last updated
        'time record was last updated

        Public Function AsString(ByVal DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.AsString
        ' The format name is upper-cased and trimmed before matching, so "qdbi" or " QDBI " both
        ' pick the QDBI layout. Every other value, including an empty string, falls to Case Else
        ' and the other layout.
        Select Case Trim(UCase(DataFormatString))

            Case "QDBI"
                Try
                    ' This block writes no DwhSsn0 field. Its discontinued-SSN field is three
                    ' characters built by InflateString instead of the two-plus-one split used by
                    ' the other layout.
                    With sQDBIInt
                        ' Text fields follow one pattern. A null member becomes Space(width);
                        ' otherwise PadRight adds trailing blanks up to the width before
                        ' VBStrToHPStr converts it at that width. For example, work-request number
                        ' "A12" becomes "A12" followed by five spaces. PadRight never shortens, so
                        ' a value longer than eight characters reaches VBStrToHPStr at its full
                        ' length.
                        If Me.DwhWrNo IsNot Nothing Then
                            .DwhWrNo = VBStrToHPStr(Me.DwhWrNo.PadRight(8), 8)
                        Else
                            .DwhWrNo = VBStrToHPStr(Space(8), 8)
                        End If
                        If Me.DwhDiSsn IsNot Nothing Then
                            ' This is the only text field in the QDBI block that goes through
                            ' InflateString, with width 3, fill "0" and False, rather than
                            ' VBStrToHPStr. A null member is first turned into three spaces and
                            ' then handed to the same call.
                            .DwhDiSsn = InflateString(Me.DwhDiSsn.PadRight(3), 3, "0", False)
                        Else
                            .DwhDiSsn = InflateString(Space(3), 3, "0", False)
                        End If
                        If Me.DwhSsn IsNot Nothing Then
                            .DwhSsn = VBStrToHPStr(Me.DwhSsn.PadRight(9), 9)
                        Else
                            .DwhSsn = VBStrToHPStr(Space(9), 9)
                        End If
                        ' Dates in this layout are encoded by VBDateToHPUnsignedNum and get no
                        ' null check here, unlike the text fields. How an unset date comes out
                        ' depends on that converter.
                        .DwhDatePaid = VBDateToHPUnsignedNum(Me.DwhDatePaid)
                        If Me.DwhCalcRetFlag IsNot Nothing Then
                            .DwhCalcRetFlag = VBStrToHPStr(Me.DwhCalcRetFlag.PadRight(1), 1)
                        Else
                            .DwhCalcRetFlag = VBStrToHPStr(Space(1), 1)
                        End If
                        If Me.DwhCreateRetFlag IsNot Nothing Then
                            .DwhCreateRetFlag = VBStrToHPStr(Me.DwhCreateRetFlag.PadRight(1), 1)
                        Else
                            .DwhCreateRetFlag = VBStrToHPStr(Space(1), 1)
                        End If
                        If Me.DwhDfltRepPeriod IsNot Nothing Then
                            .DwhDfltRepPeriod = VBStrToHPStr(Me.DwhDfltRepPeriod.PadRight(4), 4)
                        Else
                            .DwhDfltRepPeriod = VBStrToHPStr(Space(4), 4)
                        End If
                        .DwhDfltStrsServBegDate = VBDateToHPUnsignedNum(Me.DwhDfltStrsServBegDate)
                        .DwhDfltStrsServEndDate = VBDateToHPUnsignedNum(Me.DwhDfltStrsServEndDate)
                        If Me.DwhDfltPersServDate IsNot Nothing Then
                            .DwhDfltPersServDate = VBStrToHPStr(Me.DwhDfltPersServDate.PadRight(4), 4)
                        Else
                            .DwhDfltPersServDate = VBStrToHPStr(Space(4), 4)
                        End If
                        ' Account class is 50 characters wide in the QDBI layout but 40 in the
                        ' other, so one value can be padded to different lengths depending on the
                        ' format name.
                        If Me.DwhAcctclass IsNot Nothing Then
                            .DwhAcctclass = VBStrToHPStr(Me.DwhAcctclass.PadRight(50), 50)
                        Else
                            .DwhAcctclass = VBStrToHPStr(Space(50), 50)
                        End If
                        ' Pay rate passes 5 and 2 to VarToQDBISignedNum. The other layout passes
                        ' the same pair to VarToCOMP3, so the two layouts differ only in the
                        ' encoder used for this amount.
                        .DwhPayRate = VarToQDBISignedNum(Me.DwhPayRate, 5, 2)
                        If Me.DwhRateType IsNot Nothing Then
                            .DwhRateType = VBStrToHPStr(Me.DwhRateType.PadRight(2), 2)
                        Else
                            .DwhRateType = VBStrToHPStr(Space(2), 2)
                        End If
                        ' Units use the same 5 and 2 arguments as pay rate, in both layouts.
                        .DwhUnits = VarToQDBISignedNum(Me.DwhUnits, 5, 2)
                        If Me.DwhPayType IsNot Nothing Then
                            .DwhPayType = VBStrToHPStr(Me.DwhPayType.PadRight(4), 4)
                        Else
                            .DwhPayType = VBStrToHPStr(Space(4), 4)
                        End If
                        If Me.DwhStaDedProfle IsNot Nothing Then
                            .DwhStaDedProfle = VBStrToHPStr(Me.DwhStaDedProfle.PadRight(6), 6)
                        Else
                            .DwhStaDedProfle = VBStrToHPStr(Space(6), 6)
                        End If
                        If Me.DwhPaySched IsNot Nothing Then
                            .DwhPaySched = VBStrToHPStr(Me.DwhPaySched.PadRight(6), 6)
                        Else
                            .DwhPaySched = VBStrToHPStr(Space(6), 6)
                        End If
                        If Me.DwhSui IsNot Nothing Then
                            .DwhSui = VBStrToHPStr(Me.DwhSui.PadRight(1), 1)
                        Else
                            .DwhSui = VBStrToHPStr(Space(1), 1)
                        End If
                        If Me.DwhTwin IsNot Nothing Then
                            .DwhTwin = VBStrToHPStr(Me.DwhTwin.PadRight(1), 1)
                        Else
                            .DwhTwin = VBStrToHPStr(Space(1), 1)
                        End If
                        ' Retro base gets 6 and 2, not the 5 and 2 used for pay rate and units.
                        ' This holds in both layouts.
                        .DwhRetBase = VarToQDBISignedNum(Me.DwhRetBase, 6, 2)
                        If Me.DwhRetCodes IsNot Nothing Then
                            .DwhRetCodes = VBStrToHPStr(Me.DwhRetCodes.PadRight(6), 6)
                        Else
                            .DwhRetCodes = VBStrToHPStr(Space(6), 6)
                        End If
                        If Me.DwhPersWsc IsNot Nothing Then
                            .DwhPersWsc = VBStrToHPStr(Me.DwhPersWsc.PadRight(4), 4)
                        Else
                            .DwhPersWsc = VBStrToHPStr(Space(4), 4)
                        End If
                        If Me.DwhRepPeriod IsNot Nothing Then
                            .DwhRepPeriod = VBStrToHPStr(Me.DwhRepPeriod.PadRight(4), 4)
                        Else
                            .DwhRepPeriod = VBStrToHPStr(Space(4), 4)
                        End If
                        .DwhSvcBegDate = VBDateToHPUnsignedNum(Me.DwhSvcBegDate)
                        .DwhSvcEndDate = VBDateToHPUnsignedNum(Me.DwhSvcEndDate)
                        ' The audit id is padded to 8 characters here, but only to 4 in the other
                        ' layout.
                        If Me.DwhAuditId IsNot Nothing Then
                            .DwhAuditId = VBStrToHPStr(Me.DwhAuditId.PadRight(8), 8)
                        Else
                            .DwhAuditId = VBStrToHPStr(Space(8), 8)
                        End If
                        .DwhAuditDate = VBDateToHPUnsignedNum(Me.DwhAuditDate)
                        ' Audit time is the only value sent to VarToHPUnsignedNum, with 6 and 0.
                        ' The audit date just above goes through the date encoder instead.
                        .DwhAuditTime = VarToHPUnsignedNum(Me.DwhAuditTime, 6, 0)
                    End With
                    ' The result is whatever sQDBIInt.AsString makes of the fields just set. Field
                    ' order and total length come from that holder, not from the order of the
                    ' assignments above.
                    Return sQDBIInt.AsString()
                Catch e As Exception
                    ' Any exception in the block first shows its message and stack trace in a
                    ' MsgBox, which blocks until dismissed. The same text is then thrown as
                    ' ApplicationException without the original exception attached, so callers get
                    ' only the text. The same handling is repeated in the other branch.
                    MsgBox("Error in public AsString.  Class>RETSYS and structure>D_WRH_HISTORY.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in public AsString.  Class>RETSYS and structure>D_WRH_HISTORY.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try


        ' Every format name other than QDBI lands here and fills sHPInt. The fields come in the
        ' same order as the QDBI block but use COMP-style encoders for dates and numbers.
        Case Else
                Try
                    With sHPInt
                        If Me.DwhWrNo IsNot Nothing Then
                            .DwhWrNo = VBStrToHPStr(Me.DwhWrNo.PadRight(8), 8)
                        Else
                            .DwhWrNo = VBStrToHPStr(Space(8), 8)
                        End If
                        ' The discontinued-SSN field is two characters here and passes through
                        ' VBStrToHPStr like the other text. DwhSsn0, a one-character field that
                        ' only this layout writes, follows it.
                        If Me.DwhDiSsn IsNot Nothing Then
                            .DwhDiSsn = VBStrToHPStr(Me.DwhDiSsn.PadRight(2), 2)
                        Else
                            .DwhDiSsn = VBStrToHPStr(Space(2), 2)
                        End If
                        If Me.DwhSsn0 IsNot Nothing Then
                            .DwhSsn0 = VBStrToHPStr(Me.DwhSsn0.PadRight(1), 1)
                        Else
                            .DwhSsn0 = VBStrToHPStr(Space(1), 1)
                        End If
                        If Me.DwhSsn IsNot Nothing Then
                            .DwhSsn = VBStrToHPStr(Me.DwhSsn.PadRight(9), 9)
                        Else
                            .DwhSsn = VBStrToHPStr(Space(9), 9)
                        End If
                        ' Dates here go through VBDateToCOMP instead of VBDateToHPUnsignedNum. As
                        ' in the QDBI block, there is no null check before the call.
                        .DwhDatePaid = VBDateToCOMP(Me.DwhDatePaid)
                        If Me.DwhCalcRetFlag IsNot Nothing Then
                            .DwhCalcRetFlag = VBStrToHPStr(Me.DwhCalcRetFlag.PadRight(1), 1)
                        Else
                            .DwhCalcRetFlag = VBStrToHPStr(Space(1), 1)
                        End If
                        If Me.DwhCreateRetFlag IsNot Nothing Then
                            .DwhCreateRetFlag = VBStrToHPStr(Me.DwhCreateRetFlag.PadRight(1), 1)
                        Else
                            .DwhCreateRetFlag = VBStrToHPStr(Space(1), 1)
                        End If
                        If Me.DwhDfltRepPeriod IsNot Nothing Then
                            .DwhDfltRepPeriod = VBStrToHPStr(Me.DwhDfltRepPeriod.PadRight(4), 4)
                        Else
                            .DwhDfltRepPeriod = VBStrToHPStr(Space(4), 4)
                        End If
                        .DwhDfltStrsServBegDate = VBDateToCOMP(Me.DwhDfltStrsServBegDate)
                        .DwhDfltStrsServEndDate = VBDateToCOMP(Me.DwhDfltStrsServEndDate)
                        If Me.DwhDfltPersServDate IsNot Nothing Then
                            .DwhDfltPersServDate = VBStrToHPStr(Me.DwhDfltPersServDate.PadRight(4), 4)
                        Else
                            .DwhDfltPersServDate = VBStrToHPStr(Space(4), 4)
                        End If
                        If Me.DwhAcctclass IsNot Nothing Then
                            ' Account class is 40 characters here against 50 in the QDBI layout. A
                            ' 45-character value is padded to nothing here and reaches
                            ' VBStrToHPStr at 45 characters with width 40.
                            .DwhAcctclass = VBStrToHPStr(Me.DwhAcctclass.PadRight(40), 40)
                        Else
                            .DwhAcctclass = VBStrToHPStr(Space(40), 40)
                        End If
                        ' VarToCOMP3 takes the same 5 and 2 arguments that VarToQDBISignedNum gets
                        ' for pay rate in the other layout.
                        .DwhPayRate = VarToCOMP3(Me.DwhPayRate, 5, 2)
                        If Me.DwhRateType IsNot Nothing Then
                            .DwhRateType = VBStrToHPStr(Me.DwhRateType.PadRight(2), 2)
                        Else
                            .DwhRateType = VBStrToHPStr(Space(2), 2)
                        End If
                        .DwhUnits = VarToCOMP3(Me.DwhUnits, 5, 2)
                        If Me.DwhPayType IsNot Nothing Then
                            .DwhPayType = VBStrToHPStr(Me.DwhPayType.PadRight(4), 4)
                        Else
                            .DwhPayType = VBStrToHPStr(Space(4), 4)
                        End If
                        If Me.DwhStaDedProfle IsNot Nothing Then
                            .DwhStaDedProfle = VBStrToHPStr(Me.DwhStaDedProfle.PadRight(6), 6)
                        Else
                            .DwhStaDedProfle = VBStrToHPStr(Space(6), 6)
                        End If
                        If Me.DwhPaySched IsNot Nothing Then
                            .DwhPaySched = VBStrToHPStr(Me.DwhPaySched.PadRight(6), 6)
                        Else
                            .DwhPaySched = VBStrToHPStr(Space(6), 6)
                        End If
                        If Me.DwhSui IsNot Nothing Then
                            .DwhSui = VBStrToHPStr(Me.DwhSui.PadRight(1), 1)
                        Else
                            .DwhSui = VBStrToHPStr(Space(1), 1)
                        End If
                        If Me.DwhTwin IsNot Nothing Then
                            .DwhTwin = VBStrToHPStr(Me.DwhTwin.PadRight(1), 1)
                        Else
                            .DwhTwin = VBStrToHPStr(Space(1), 1)
                        End If
                        ' Retro base keeps its 6 and 2 arguments, matching the QDBI block, with
                        ' VarToCOMP3 as the encoder.
                        .DwhRetBase = VarToCOMP3(Me.DwhRetBase, 6, 2)
                        If Me.DwhRetCodes IsNot Nothing Then
                            .DwhRetCodes = VBStrToHPStr(Me.DwhRetCodes.PadRight(6), 6)
                        Else
                            .DwhRetCodes = VBStrToHPStr(Space(6), 6)
                        End If
                        If Me.DwhPersWsc IsNot Nothing Then
                            .DwhPersWsc = VBStrToHPStr(Me.DwhPersWsc.PadRight(4), 4)
                        Else
                            .DwhPersWsc = VBStrToHPStr(Space(4), 4)
                        End If
                        If Me.DwhRepPeriod IsNot Nothing Then
                            .DwhRepPeriod = VBStrToHPStr(Me.DwhRepPeriod.PadRight(4), 4)
                        Else
                            .DwhRepPeriod = VBStrToHPStr(Space(4), 4)
                        End If
                        .DwhSvcBegDate = VBDateToCOMP(Me.DwhSvcBegDate)
                        .DwhSvcEndDate = VBDateToCOMP(Me.DwhSvcEndDate)
                        ' The audit id is padded to 4 here, half its QDBI width. A six-character
                        ' id gets no padding and reaches VBStrToHPStr at six characters with width
                        ' 4, while the QDBI layout pads the same id to 8.
                        If Me.DwhAuditId IsNot Nothing Then
                            .DwhAuditId = VBStrToHPStr(Me.DwhAuditId.PadRight(4), 4)
                        Else
                            .DwhAuditId = VBStrToHPStr(Space(4), 4)
                        End If
                        ' The audit date uses VBDateToCOMP like the other dates in this layout.
                        .DwhAuditDate = VBDateToCOMP(Me.DwhAuditDate)
                        ' Audit time uses VarToCOMP with 6 and 0, not VarToCOMP3 as the amounts
                        ' do. It is the only value in this layout encoded that way.
                        .DwhAuditTime = VarToCOMP(Me.DwhAuditTime, 6, 0)
                    End With
                    ' The result is built by sHPInt.AsString from the fields just set. Its layout
                    ' is fixed by that holder, not by the order of the assignments above.
                    Return sHPInt.AsString()
                Catch e As Exception
                    MsgBox("Error in public AsString.  Class>RETSYS and structure>D_WRH_HISTORY.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in public AsString.  Class>RETSYS and structure>D_WRH_HISTORY.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try

            End Select

        End Function

    End Structure ' D_WRH_HISTORY
End Class 'RETSYS
