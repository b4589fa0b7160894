' Serializes one PC_POS_ALLOCATION record into a fixed-width string, in one of two record layouts
' chosen by a format code. AsString copies each member into a shared buffer structure: sQDBIInt
' for the "QDBI" layout, sHPInt for every other code. Each member passes through a QSSHPNET
' encoder with a fixed width. The method then returns the buffer's own AsString result. Nothing
' strings become all-space fields of the same width, so every field keeps its width. Any
' conversion failure shows a message box and is rethrown as an ApplicationException.
Option Strict Off
Option Explicit On

Imports System
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetShared
Imports LorroZo.QSSPPAYShared
Imports LorroZo.Glb
Imports LorroZo.SharedDatabase

Partial Public Class PERPAY

    Partial Public Structure PC_POS_ALLOCATION
        Implements IMasterfileRetriever

        ''' <summary>
        ''' Implements IMasterfileRetriever.AsString. The format code is matched after trimming and
        ''' upper-casing, so "qdbi", " QDBI " and "QDBI" all select the QDBI layout. Any other value
        ''' falls to the HP layout, including an empty string or an unknown code such as "XYZ".
        ''' </summary>
        Public Function AsString(DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            ' Assigned only at the end of a Try block that completes. Every failure path rethrows,
            ' so the final Return is reached only after one branch has set this.
            Dim sReturnValue As String

            ' Normalizing here lets callers pass the code in any case and with surrounding blanks.
            ' For example, "  qdbi " becomes "QDBI".
            Dim sCase As String = Trim(UCase(DataFormatString))

            Select Case sCase
                Case "QDBI"
                    Try
                        With PERPAY.PC_POS_ALLOCATION.sQDBIInt
                            ' Every string member follows this pattern. Nothing is replaced by
                            ' spaces of the field width, and any other value is right-padded to
                            ' that width before encoding. For example, "7" becomes "7  " for this
                            ' 3-wide field. PadRight never shortens a value, so a longer value
                            ' reaches the encoder at its full length.
                            If PcpaDiNo Is Nothing Then
                                ' Unlike the HP layout, which uses VBStrToHPStr here, the QDBI
                                ' layout encodes this field with InflateString, passing "0" and
                                ' False. In the Nothing case the input is three spaces.
                                .PcpaDiNo = QSSHPNET.InflateString(Space(3), 3, "0", False)
                            Else
                                .PcpaDiNo = QSSHPNET.InflateString(PcpaDiNo.PadRight(3), 3, "0", False)
                            End If
                            If PcpaYrNo Is Nothing Then
                                ' The year member gets its own QDBI year encoder with the "XXXX"
                                ' argument, where the HP layout treats it as a plain 4-wide
                                ' string. A Nothing year is passed as four spaces rather than
                                ' skipped.
                                .PcpaYrNo = QSSHPNET.VBStrToQDBIYear(Space(4), "XXXX")
                            Else
                                .PcpaYrNo = QSSHPNET.VBStrToQDBIYear(PcpaYrNo.PadRight(4), "XXXX")
                            End If
                            If PcpaPosition Is Nothing Then
                                .PcpaPosition = QSSHPNET.VBStrToHPStr(Space(6), 6)
                            Else
                                .PcpaPosition = QSSHPNET.VBStrToHPStr(PcpaPosition.PadRight(6), 6)
                            End If
                            ' Date members have no Nothing check here. Whatever value they hold
                            ' goes straight to VBDateToHPUnsignedNum, and that encoder decides how
                            ' an unset date is represented.
                            .PcpaDateStart = QSSHPNET.VBDateToHPUnsignedNum(PcpaDateStart)
                            .PcpaDateEnd = QSSHPNET.VBDateToHPUnsignedNum(PcpaDateEnd)
                            If PcpaLocation Is Nothing Then
                                .PcpaLocation = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            Else
                                .PcpaLocation = QSSHPNET.VBStrToHPStr(PcpaLocation.PadRight(4), 4)
                            End If
                            If PcpaFunction Is Nothing Then
                                .PcpaFunction = QSSHPNET.VBStrToHPStr(Space(6), 6)
                            Else
                                .PcpaFunction = QSSHPNET.VBStrToHPStr(PcpaFunction.PadRight(6), 6)
                            End If
                            ' The percentage uses the QDBI signed-number encoder with the
                            ' arguments 3 and 4. The HP branch passes the same 3 and 4 to
                            ' VarToCOMP3, so both layouts describe the number with the same pair.
                            .PcpaPercentage = QSSHPNET.VarToQDBISignedNum(PcpaPercentage, 3, 4)
                            If PcpaFundingClass Is Nothing Then
                                .PcpaFundingClass = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            Else
                                .PcpaFundingClass = QSSHPNET.VBStrToHPStr(PcpaFundingClass.PadRight(4), 4)
                            End If
                            If PcpaComment Is Nothing Then
                                .PcpaComment = QSSHPNET.VBStrToHPStr(Space(30), 30)
                            Else
                                .PcpaComment = QSSHPNET.VBStrToHPStr(PcpaComment.PadRight(30), 30)
                            End If
                            ' The seven day/start/end groups repeat one shape. Each has a 1-wide
                            ' day string followed by two times encoded with 8 and 0. Groups 1 to 7
                            ' are written in order and are identical in both layouts.
                            If PcpaWork_day1 Is Nothing Then
                                .PcpaWork_day1 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            Else
                                .PcpaWork_day1 = QSSHPNET.VBStrToHPStr(PcpaWork_day1.PadRight(1), 1)
                            End If
                            ' Times go through VarToHPUnsignedNum with 8 and 0 in both layouts,
                            ' and without a Nothing check, unlike the string members.
                            .PcpaWork_startTime1 = QSSHPNET.VarToHPUnsignedNum(PcpaWork_startTime1, 8, 0)
                            .PcpaWork_endTime1 = QSSHPNET.VarToHPUnsignedNum(PcpaWork_endTime1, 8, 0)
                            If PcpaWork_day2 Is Nothing Then
                                .PcpaWork_day2 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            Else
                                .PcpaWork_day2 = QSSHPNET.VBStrToHPStr(PcpaWork_day2.PadRight(1), 1)
                            End If
                            .PcpaWork_startTime2 = QSSHPNET.VarToHPUnsignedNum(PcpaWork_startTime2, 8, 0)
                            .PcpaWork_endTime2 = QSSHPNET.VarToHPUnsignedNum(PcpaWork_endTime2, 8, 0)
                            If PcpaWork_day3 Is Nothing Then
                                .PcpaWork_day3 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            Else
                                .PcpaWork_day3 = QSSHPNET.VBStrToHPStr(PcpaWork_day3.PadRight(1), 1)
                            End If
                            .PcpaWork_startTime3 = QSSHPNET.VarToHPUnsignedNum(PcpaWork_startTime3, 8, 0)
                            .PcpaWork_endTime3 = QSSHPNET.VarToHPUnsignedNum(PcpaWork_endTime3, 8, 0)
                            If PcpaWork_day4 Is Nothing Then
                                .PcpaWork_day4 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            Else
                                .PcpaWork_day4 = QSSHPNET.VBStrToHPStr(PcpaWork_day4.PadRight(1), 1)
                            End If
                            .PcpaWork_startTime4 = QSSHPNET.VarToHPUnsignedNum(PcpaWork_startTime4, 8, 0)
                            .PcpaWork_endTime4 = QSSHPNET.VarToHPUnsignedNum(PcpaWork_endTime4, 8, 0)
                            If PcpaWork_day5 Is Nothing Then
                                .PcpaWork_day5 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            Else
                                .PcpaWork_day5 = QSSHPNET.VBStrToHPStr(PcpaWork_day5.PadRight(1), 1)
                            End If
                            .PcpaWork_startTime5 = QSSHPNET.VarToHPUnsignedNum(PcpaWork_startTime5, 8, 0)
                            .PcpaWork_endTime5 = QSSHPNET.VarToHPUnsignedNum(PcpaWork_endTime5, 8, 0)
                            If PcpaWork_day6 Is Nothing Then
                                .PcpaWork_day6 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            Else
                                .PcpaWork_day6 = QSSHPNET.VBStrToHPStr(PcpaWork_day6.PadRight(1), 1)
                            End If
                            .PcpaWork_startTime6 = QSSHPNET.VarToHPUnsignedNum(PcpaWork_startTime6, 8, 0)
                            .PcpaWork_endTime6 = QSSHPNET.VarToHPUnsignedNum(PcpaWork_endTime6, 8, 0)
                            If PcpaWork_day7 Is Nothing Then
                                .PcpaWork_day7 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            Else
                                .PcpaWork_day7 = QSSHPNET.VBStrToHPStr(PcpaWork_day7.PadRight(1), 1)
                            End If
                            .PcpaWork_startTime7 = QSSHPNET.VarToHPUnsignedNum(PcpaWork_startTime7, 8, 0)
                            .PcpaWork_endTime7 = QSSHPNET.VarToHPUnsignedNum(PcpaWork_endTime7, 8, 0)
                            ' The audit trio closes the record. It is an 8-wide id string, a date
                            ' through the same encoder as the start and end dates, and a time
                            ' encoded with 8 and 0 like the work times.
                            If PcpaAuditId Is Nothing Then
                                .PcpaAuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                            Else
                                .PcpaAuditId = QSSHPNET.VBStrToHPStr(PcpaAuditId.PadRight(8), 8)
                            End If
                            .PcpaAuditDate = QSSHPNET.VBDateToHPUnsignedNum(PcpaAuditDate)
                            .PcpaAuditTime = QSSHPNET.VarToHPUnsignedNum(PcpaAuditTime, 8, 0)
                        End With
                        ' The string comes from the shared buffer's own AsString, so the field
                        ' order and layout are whatever that structure defines. This method only
                        ' fills the buffer's members.
                        sReturnValue = PERPAY.PC_POS_ALLOCATION.sQDBIInt.AsString()
                    Catch oEx As Exception
                        ' A message box is shown before rethrowing, so a failing call blocks on
                        ' user interaction in this branch.
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>PC_POS_ALLOCATION.  " & "message>" & oEx.Message.ToString & "<stacktrace>" & oEx.StackTrace.ToString)
                        ' The new exception repeats the original message and stack trace as text
                        ' but is not given the original as its inner exception. Callers that need
                        ' the underlying exception type see only ApplicationException.
                        Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>PC_POS_ALLOCATION.  " & "message>" & oEx.Message.ToString & "<stacktrace>" & oEx.StackTrace.ToString)
                    End Try
                ' This branch is the default for every code other than "QDBI", not only for "HP".
                Case Else ' Case "HP"
                    Try
                        With PERPAY.PC_POS_ALLOCATION.sHPInt
                            If PcpaDiNo Is Nothing Then
                                ' In this layout the first field is a plain 3-wide string. There
                                ' is no zero-fill argument as in the QDBI branch, so "7" is passed
                                ' as "7  ".
                                .PcpaDiNo = QSSHPNET.VBStrToHPStr(Space(3), 3)
                            Else
                                .PcpaDiNo = QSSHPNET.VBStrToHPStr(PcpaDiNo.PadRight(3), 3)
                            End If
                            If PcpaYrNo Is Nothing Then
                                ' The year is a 4-wide string here, with no year-specific
                                ' encoding. For example, "24" is passed as "24  " and Nothing as
                                ' four spaces.
                                .PcpaYrNo = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            Else
                                .PcpaYrNo = QSSHPNET.VBStrToHPStr(PcpaYrNo.PadRight(4), 4)
                            End If
                            If PcpaPosition Is Nothing Then
                                .PcpaPosition = QSSHPNET.VBStrToHPStr(Space(6), 6)
                            Else
                                .PcpaPosition = QSSHPNET.VBStrToHPStr(PcpaPosition.PadRight(6), 6)
                            End If
                            .PcpaDateStart = QSSHPNET.VBDateToHPUnsignedNum(PcpaDateStart)
                            .PcpaDateEnd = QSSHPNET.VBDateToHPUnsignedNum(PcpaDateEnd)
                            If PcpaLocation Is Nothing Then
                                .PcpaLocation = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            Else
                                .PcpaLocation = QSSHPNET.VBStrToHPStr(PcpaLocation.PadRight(4), 4)
                            End If
                            If PcpaFunction Is Nothing Then
                                .PcpaFunction = QSSHPNET.VBStrToHPStr(Space(6), 6)
                            Else
                                .PcpaFunction = QSSHPNET.VBStrToHPStr(PcpaFunction.PadRight(6), 6)
                            End If
                            ' This is the only numeric member whose encoder differs between the
                            ' layouts: VarToCOMP3 here, the QDBI signed-number encoder there. Both
                            ' receive the same 3 and 4 arguments.
                            .PcpaPercentage = QSSHPNET.VarToCOMP3(PcpaPercentage, 3, 4)
                            If PcpaFundingClass Is Nothing Then
                                .PcpaFundingClass = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            Else
                                .PcpaFundingClass = QSSHPNET.VBStrToHPStr(PcpaFundingClass.PadRight(4), 4)
                            End If
                            If PcpaComment Is Nothing Then
                                .PcpaComment = QSSHPNET.VBStrToHPStr(Space(30), 30)
                            Else
                                .PcpaComment = QSSHPNET.VBStrToHPStr(PcpaComment.PadRight(30), 30)
                            End If
                            If PcpaWork_day1 Is Nothing Then
                                .PcpaWork_day1 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            Else
                                .PcpaWork_day1 = QSSHPNET.VBStrToHPStr(PcpaWork_day1.PadRight(1), 1)
                            End If
                            ' The work-time encoding matches the QDBI branch exactly. A change to
                            ' one branch's day or time handling has to be repeated in the other
                            ' for the layouts to stay in step.
                            .PcpaWork_startTime1 = QSSHPNET.VarToHPUnsignedNum(PcpaWork_startTime1, 8, 0)
                            .PcpaWork_endTime1 = QSSHPNET.VarToHPUnsignedNum(PcpaWork_endTime1, 8, 0)
                            If PcpaWork_day2 Is Nothing Then
                                .PcpaWork_day2 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            Else
                                .PcpaWork_day2 = QSSHPNET.VBStrToHPStr(PcpaWork_day2.PadRight(1), 1)
                            End If
                            .PcpaWork_startTime2 = QSSHPNET.VarToHPUnsignedNum(PcpaWork_startTime2, 8, 0)
                            .PcpaWork_endTime2 = QSSHPNET.VarToHPUnsignedNum(PcpaWork_endTime2, 8, 0)
                            If PcpaWork_day3 Is Nothing Then
                                .PcpaWork_day3 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            Else
                                .PcpaWork_day3 = QSSHPNET.VBStrToHPStr(PcpaWork_day3.PadRight(1), 1)
                            End If
                            .PcpaWork_startTime3 = QSSHPNET.VarToHPUnsignedNum(PcpaWork_startTime3, 8, 0)
                            .PcpaWork_endTime3 = QSSHPNET.VarToHPUnsignedNum(PcpaWork_endTime3, 8, 0)
                            If PcpaWork_day4 Is Nothing Then
                                .PcpaWork_day4 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            Else
                                .PcpaWork_day4 = QSSHPNET.VBStrToHPStr(PcpaWork_day4.PadRight(1), 1)
                            End If
                            .PcpaWork_startTime4 = QSSHPNET.VarToHPUnsignedNum(PcpaWork_startTime4, 8, 0)
                            .PcpaWork_endTime4 = QSSHPNET.VarToHPUnsignedNum(PcpaWork_endTime4, 8, 0)
                            If PcpaWork_day5 Is Nothing Then
                                .PcpaWork_day5 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            Else
                                .PcpaWork_day5 = QSSHPNET.VBStrToHPStr(PcpaWork_day5.PadRight(1), 1)
                            End If
                            .PcpaWork_startTime5 = QSSHPNET.VarToHPUnsignedNum(PcpaWork_startTime5, 8, 0)
                            .PcpaWork_endTime5 = QSSHPNET.VarToHPUnsignedNum(PcpaWork_endTime5, 8, 0)
                            If PcpaWork_day6 Is Nothing Then
                                .PcpaWork_day6 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            Else
                                .PcpaWork_day6 = QSSHPNET.VBStrToHPStr(PcpaWork_day6.PadRight(1), 1)
                            End If
                            .PcpaWork_startTime6 = QSSHPNET.VarToHPUnsignedNum(PcpaWork_startTime6, 8, 0)
                            .PcpaWork_endTime6 = QSSHPNET.VarToHPUnsignedNum(PcpaWork_endTime6, 8, 0)
                            If PcpaWork_day7 Is Nothing Then
                                .PcpaWork_day7 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            Else
                                .PcpaWork_day7 = QSSHPNET.VBStrToHPStr(PcpaWork_day7.PadRight(1), 1)
                            End If
                            .PcpaWork_startTime7 = QSSHPNET.VarToHPUnsignedNum(PcpaWork_startTime7, 8, 0)
                            .PcpaWork_endTime7 = QSSHPNET.VarToHPUnsignedNum(PcpaWork_endTime7, 8, 0)
                            If PcpaAuditId Is Nothing Then
                                .PcpaAuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                            Else
                                .PcpaAuditId = QSSHPNET.VBStrToHPStr(PcpaAuditId.PadRight(8), 8)
                            End If
                            .PcpaAuditDate = QSSHPNET.VBDateToHPUnsignedNum(PcpaAuditDate)
                            .PcpaAuditTime = QSSHPNET.VarToHPUnsignedNum(PcpaAuditTime, 8, 0)
                        End With
                        ' The result is built from sHPInt, never sQDBIInt, so the two layouts can
                        ' be produced independently within one call sequence.
                        sReturnValue = PERPAY.PC_POS_ALLOCATION.sHPInt.AsString()
                    Catch oEx As Exception
                        ' The error text is identical to the QDBI branch, so the message does not
                        ' show which layout was being built when the failure happened.
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>PC_POS_ALLOCATION.  " & "message>" & oEx.Message.ToString & "<stacktrace>" & oEx.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>PC_POS_ALLOCATION.  " & "message>" & oEx.Message.ToString & "<stacktrace>" & oEx.StackTrace.ToString)
                    End Try
            End Select

            ' Reached only when the chosen branch completed, and it returns that branch's buffer
            ' string unchanged.
            Return sReturnValue
        End Function

    End Structure

End Class
