' Holds one record's fields as .NET values and turns them into a fixed-layout string through
' AsString, which picks a layout by format name. For "QDBI", each field is converted and copied
' into the matching member of sQDBIInt, and sQDBIInt then renders the combined string. In that
' copy, strings are padded to fixed widths, numbers are passed with per-field digit arguments,
' dates get their own conversion, and the arrays are unrolled into numbered members. Any other
' format name fills only the division number of sHPInt and renders that. Both paths show a message
' box and then rethrow when a conversion fails.
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetBase.QSSHPNET
Imports LorroZo.TELTANORNetShared.TELTANORNetShCopyFields


Partial Public Class PERPAY
    '
    Partial Public Structure PCFREC
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever
        '
        Public PcfDiNo As Integer 'Division/Link #
        ''' <summary>
        ''' In the QDBI layout this is written by VarToHPUnsignedNum with arguments 9 and 0, the
        ''' same as the record number below.
        ''' </summary>
        Public PcfSsn As Integer 'Soc Sec # (Primary Key)
        Public PcfRecNumber As Integer 'Record Number
        ''' <summary>
        ''' Written as 2 characters in the QDBI layout, and Nothing becomes 2 spaces; the version
        ''' below is 1 character.
        ''' </summary>
        Public PcfRecType As String 'Rec Type (Primary Key)
        Public PcfVersion As String 'Version # (Primary Key)
        Public PcfSeqNo As Integer 'Seq # (Primary Key)
        Public PcfPosSeqNo As Integer 'Posn Seq #
        Public PcfJobCode As Integer 'Job Code
        Public PcfPayBaseOver As String 'Base Override
        Public PcfRetBaseOver As String 'Retro Override
        ''' <summary>
        ''' The hourly and daily rates are written with the signed conversion and arguments 7 and 2,
        ''' like the money amounts further down.
        ''' </summary>
        Public PcfRateHr As Double 'Hourly Rate
        Public PcfRateDa As Double 'Daily Rate
        Public PcfSched As String 'Schedule
        Public PcfRange As String 'Range
        Public PcfStep As Integer 'Step
        ''' <summary>
        ''' Days per year, hours per day and months per year use the unsigned conversion with 2 as
        ''' the last argument, while FTE uses the signed conversion with arguments 3 and 4.
        ''' </summary>
        Public PcfDaysYear As Double 'Days per Year
        Public PcfHoursDay As Double 'Hours per Day
        Public PcfMonthsYear As Double 'Months per Year
        Public PcfFte As Double 'F.T.E.
        Public PcfWorkCalendar As Integer 'Work Calendar
        Public PcfWorkLocation As Integer 'Work Location
        Public PcfBuNo As String 'Bargaining Unit #
        Public PcfClass As String 'Class
        Public PcfLinkage As String 'Linkage
        ''' <summary>
        ''' Date fields are value types, so they are never Nothing; an unset date is passed to
        ''' VBDateToHPUnsignedNum as the default Date value.
        ''' </summary>
        Public PcfDateStart As Date 'Begin Date
        Public PcfDateEnd As Date 'End Date
        Public PcfPayBase As Double 'Base Pay Amt
        Public PcfRetBase As Double 'Base Retro Amt
        Public PcfPayBonus As Double 'Bonus Pay
        Public PcfRetBonus As Double 'Bonus Retro
        Public PcfPayBonusAddtl As Double 'Bonus Addtl Pay
        Public PcfRetBonusAddtl As Double 'Bonus Addtl Retro
        Public PcfPayBonusPercent As Double 'Bonus Addtl %
        Public PcfPayBonusPctAmt As Double 'Bonus Addtl % Amt
        Public PcfRetBonusPctAmt As Double 'Bonus Addtl % Amt
        ''' <summary>
        ''' VBFixedArray(7) declares bounds 0 to 7, which is 8 elements, and AsString reads indexes
        ''' 0 through 7. The array must be allocated before AsString is called, or the indexing
        ''' throws and the error path runs.
        ''' </summary>
        <ArraySize(7), VBFixedArray(7)> Public PcfFteCode As String() 'Budget Code
        ''' <summary>
        ''' VBFixedArray(9) declares bounds 0 to 9, which is 10 elements per array, and AsString
        ''' reads every one of them. These three arrays must also be allocated before the call.
        ''' </summary>
        <ArraySize(9), VBFixedArray(9)> Public PcfBonusCode As String() 'Bonus Code
        <ArraySize(9), VBFixedArray(9)> Public PcfBonusPay As Double() 'Bonus Pay
        <ArraySize(9), VBFixedArray(9)> Public PcfBonusRet As Double() 'Bonus Retro
        Public PcfAuditValidFlag As String 'Audit Valid
        Public PcfAuditId As String 'Audit User# From PR
        Public PcfAuditDate As Date 'Date of Tran
        ''' <summary>
        ''' Written as 23 characters, the widest string in the QDBI layout.
        ''' </summary>
        Public PcfRfu As String 'RFU
        '
        '
        Public Overloads Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            ' The format name is upper-cased and trimmed before matching, so " qdbi" selects the
            ' QDBI layout. Every other value, including an empty one, falls to Case Else.
            Select Case Trim(UCase(DataFormatString))
                Case "QDBI"
                    Try
                        With sQDBIInt
                            ' The division number uses InflateString with width 3 and fill "0".
                            ' The Case Else layout gives it 2 digits through VarToHPUnsignedNum
                            ' instead, so the two layouts do not encode it the same way.
                            .PcfDiNo = InflateString(PcfDiNo, 3, "0", False)
                            ' Integer counts and keys go through the unsigned conversion with 0 as
                            ' the last argument. Signed amounts use VarToQDBISignedNum instead.
                            .PcfSsn = VarToHPUnsignedNum(PcfSsn, 9, 0)
                            .PcfRecNumber = VarToHPUnsignedNum(PcfRecNumber, 9, 0)
                            ' Each string follows one rule: Nothing becomes spaces of the field
                            ' width, and otherwise the value is right-padded to that width. For
                            ' example, "A" in this 2-wide field becomes "A ". PadRight never
                            ' shortens, so a longer value reaches VBStrToHPStr at full length and
                            ' the width argument decides what is kept.
                            If PcfRecType Is Nothing Then
                                .PcfRecType = VBStrToHPStr(Space(2), 2)
                            Else
                                .PcfRecType = VBStrToHPStr(PcfRecType.PadRight(2), 2)
                            End If
                            If PcfVersion Is Nothing Then
                                .PcfVersion = VBStrToHPStr(Space(1), 1)
                            Else
                                .PcfVersion = VBStrToHPStr(PcfVersion.PadRight(1), 1)
                            End If
                            ' The sequence number and position sequence number both use 2 digits,
                            ' and the job code uses 6.
                            .PcfSeqNo = VarToHPUnsignedNum(PcfSeqNo, 2, 0)
                            .PcfPosSeqNo = VarToHPUnsignedNum(PcfPosSeqNo, 2, 0)
                            .PcfJobCode = VarToHPUnsignedNum(PcfJobCode, 6, 0)
                            If PcfPayBaseOver Is Nothing Then
                                .PcfPayBaseOver = VBStrToHPStr(Space(1), 1)
                            Else
                                .PcfPayBaseOver = VBStrToHPStr(PcfPayBaseOver.PadRight(1), 1)
                            End If
                            If PcfRetBaseOver Is Nothing Then
                                .PcfRetBaseOver = VBStrToHPStr(Space(1), 1)
                            Else
                                .PcfRetBaseOver = VBStrToHPStr(PcfRetBaseOver.PadRight(1), 1)
                            End If
                            ' Rates use the signed conversion, so a negative value is passed
                            ' through rather than rejected at this step.
                            .PcfRateHr = VarToQDBISignedNum(PcfRateHr, 7, 2)
                            .PcfRateDa = VarToQDBISignedNum(PcfRateDa, 7, 2)
                            If PcfSched Is Nothing Then
                                .PcfSched = VBStrToHPStr(Space(2), 2)
                            Else
                                .PcfSched = VBStrToHPStr(PcfSched.PadRight(2), 2)
                            End If
                            If PcfRange Is Nothing Then
                                .PcfRange = VBStrToHPStr(Space(4), 4)
                            Else
                                .PcfRange = VBStrToHPStr(PcfRange.PadRight(4), 4)
                            End If
                            ' Step uses 2 digits, and the calendar and location codes below use 4
                            ' each.
                            .PcfStep = VarToHPUnsignedNum(PcfStep, 2, 0)
                            .PcfDaysYear = VarToHPUnsignedNum(PcfDaysYear, 4, 2)
                            .PcfHoursDay = VarToHPUnsignedNum(PcfHoursDay, 2, 2)
                            .PcfMonthsYear = VarToHPUnsignedNum(PcfMonthsYear, 2, 2)
                            ' FTE and the bonus percentage are the only two fields written with
                            ' arguments 3 and 4, which leaves more room after the point than the
                            ' money fields have.
                            .PcfFte = VarToQDBISignedNum(PcfFte, 3, 4)
                            .PcfWorkCalendar = VarToHPUnsignedNum(PcfWorkCalendar, 4, 0)
                            .PcfWorkLocation = VarToHPUnsignedNum(PcfWorkLocation, 4, 0)
                            If PcfBuNo Is Nothing Then
                                .PcfBuNo = VBStrToHPStr(Space(2), 2)
                            Else
                                .PcfBuNo = VBStrToHPStr(PcfBuNo.PadRight(2), 2)
                            End If
                            If PcfClass Is Nothing Then
                                .PcfClass = VBStrToHPStr(Space(2), 2)
                            Else
                                .PcfClass = VBStrToHPStr(PcfClass.PadRight(2), 2)
                            End If
                            If PcfLinkage Is Nothing Then
                                .PcfLinkage = VBStrToHPStr(Space(2), 2)
                            Else
                                .PcfLinkage = VBStrToHPStr(PcfLinkage.PadRight(2), 2)
                            End If
                            ' Start, end and audit dates all use the same date conversion with no
                            ' width argument, so their size comes from VBDateToHPUnsignedNum
                            ' itself.
                            .PcfDateStart = VBDateToHPUnsignedNum(PcfDateStart)
                            .PcfDateEnd = VBDateToHPUnsignedNum(PcfDateEnd)
                            ' All base, bonus and retro amounts share the signed form with
                            ' arguments 7 and 2, so a change to money precision has to touch each
                            ' of these lines.
                            .PcfPayBase = VarToQDBISignedNum(PcfPayBase, 7, 2)
                            .PcfRetBase = VarToQDBISignedNum(PcfRetBase, 7, 2)
                            .PcfPayBonus = VarToQDBISignedNum(PcfPayBonus, 7, 2)
                            .PcfRetBonus = VarToQDBISignedNum(PcfRetBonus, 7, 2)
                            .PcfPayBonusAddtl = VarToQDBISignedNum(PcfPayBonusAddtl, 7, 2)
                            .PcfRetBonusAddtl = VarToQDBISignedNum(PcfRetBonusAddtl, 7, 2)
                            .PcfPayBonusPercent = VarToQDBISignedNum(PcfPayBonusPercent, 3, 4)
                            .PcfPayBonusPctAmt = VarToQDBISignedNum(PcfPayBonusPctAmt, 7, 2)
                            .PcfRetBonusPctAmt = VarToQDBISignedNum(PcfRetBonusPctAmt, 7, 2)
                            ' The zero-based array entries map to one-based members, so index 0
                            ' goes to PcfFteCode_1 and index 7 goes to PcfFteCode_8. Each entry is
                            ' one character wide, and a Nothing element becomes a single space.
                            If PcfFteCode(0) Is Nothing Then
                                .PcfFteCode_1 = VBStrToHPStr(Space(1), 1)
                            Else
                                .PcfFteCode_1 = VBStrToHPStr(PcfFteCode(0).PadRight(1), 1)
                            End If
                            If PcfFteCode(1) Is Nothing Then
                                .PcfFteCode_2 = VBStrToHPStr(Space(1), 1)
                            Else
                                .PcfFteCode_2 = VBStrToHPStr(PcfFteCode(1).PadRight(1), 1)
                            End If
                            If PcfFteCode(2) Is Nothing Then
                                .PcfFteCode_3 = VBStrToHPStr(Space(1), 1)
                            Else
                                .PcfFteCode_3 = VBStrToHPStr(PcfFteCode(2).PadRight(1), 1)
                            End If
                            If PcfFteCode(3) Is Nothing Then
                                .PcfFteCode_4 = VBStrToHPStr(Space(1), 1)
                            Else
                                .PcfFteCode_4 = VBStrToHPStr(PcfFteCode(3).PadRight(1), 1)
                            End If
                            If PcfFteCode(4) Is Nothing Then
                                .PcfFteCode_5 = VBStrToHPStr(Space(1), 1)
                            Else
                                .PcfFteCode_5 = VBStrToHPStr(PcfFteCode(4).PadRight(1), 1)
                            End If
                            If PcfFteCode(5) Is Nothing Then
                                .PcfFteCode_6 = VBStrToHPStr(Space(1), 1)
                            Else
                                .PcfFteCode_6 = VBStrToHPStr(PcfFteCode(5).PadRight(1), 1)
                            End If
                            If PcfFteCode(6) Is Nothing Then
                                .PcfFteCode_7 = VBStrToHPStr(Space(1), 1)
                            Else
                                .PcfFteCode_7 = VBStrToHPStr(PcfFteCode(6).PadRight(1), 1)
                            End If
                            If PcfFteCode(7) Is Nothing Then
                                .PcfFteCode_8 = VBStrToHPStr(Space(1), 1)
                            Else
                                .PcfFteCode_8 = VBStrToHPStr(PcfFteCode(7).PadRight(1), 1)
                            End If
                            ' The ten bonus codes are 6 characters each, with index 0 going to
                            ' PcfBonusCode_1 through index 9 going to PcfBonusCode_10. A code such
                            ' as "AB" is stored as "AB" plus four spaces.
                            If PcfBonusCode(0) Is Nothing Then
                                .PcfBonusCode_1 = VBStrToHPStr(Space(6), 6)
                            Else
                                .PcfBonusCode_1 = VBStrToHPStr(PcfBonusCode(0).PadRight(6), 6)
                            End If
                            If PcfBonusCode(1) Is Nothing Then
                                .PcfBonusCode_2 = VBStrToHPStr(Space(6), 6)
                            Else
                                .PcfBonusCode_2 = VBStrToHPStr(PcfBonusCode(1).PadRight(6), 6)
                            End If
                            If PcfBonusCode(2) Is Nothing Then
                                .PcfBonusCode_3 = VBStrToHPStr(Space(6), 6)
                            Else
                                .PcfBonusCode_3 = VBStrToHPStr(PcfBonusCode(2).PadRight(6), 6)
                            End If
                            If PcfBonusCode(3) Is Nothing Then
                                .PcfBonusCode_4 = VBStrToHPStr(Space(6), 6)
                            Else
                                .PcfBonusCode_4 = VBStrToHPStr(PcfBonusCode(3).PadRight(6), 6)
                            End If
                            If PcfBonusCode(4) Is Nothing Then
                                .PcfBonusCode_5 = VBStrToHPStr(Space(6), 6)
                            Else
                                .PcfBonusCode_5 = VBStrToHPStr(PcfBonusCode(4).PadRight(6), 6)
                            End If
                            If PcfBonusCode(5) Is Nothing Then
                                .PcfBonusCode_6 = VBStrToHPStr(Space(6), 6)
                            Else
                                .PcfBonusCode_6 = VBStrToHPStr(PcfBonusCode(5).PadRight(6), 6)
                            End If
                            If PcfBonusCode(6) Is Nothing Then
                                .PcfBonusCode_7 = VBStrToHPStr(Space(6), 6)
                            Else
                                .PcfBonusCode_7 = VBStrToHPStr(PcfBonusCode(6).PadRight(6), 6)
                            End If
                            If PcfBonusCode(7) Is Nothing Then
                                .PcfBonusCode_8 = VBStrToHPStr(Space(6), 6)
                            Else
                                .PcfBonusCode_8 = VBStrToHPStr(PcfBonusCode(7).PadRight(6), 6)
                            End If
                            If PcfBonusCode(8) Is Nothing Then
                                .PcfBonusCode_9 = VBStrToHPStr(Space(6), 6)
                            Else
                                .PcfBonusCode_9 = VBStrToHPStr(PcfBonusCode(8).PadRight(6), 6)
                            End If
                            If PcfBonusCode(9) Is Nothing Then
                                .PcfBonusCode_10 = VBStrToHPStr(Space(6), 6)
                            Else
                                .PcfBonusCode_10 = VBStrToHPStr(PcfBonusCode(9).PadRight(6), 6)
                            End If
                            ' Double elements cannot be Nothing, so the bonus pay and retro
                            ' entries have no null check; unset entries are passed as 0.
                            .PcfBonusPay_1 = VarToQDBISignedNum(PcfBonusPay(0), 7, 2)
                            .PcfBonusPay_2 = VarToQDBISignedNum(PcfBonusPay(1), 7, 2)
                            .PcfBonusPay_3 = VarToQDBISignedNum(PcfBonusPay(2), 7, 2)
                            .PcfBonusPay_4 = VarToQDBISignedNum(PcfBonusPay(3), 7, 2)
                            .PcfBonusPay_5 = VarToQDBISignedNum(PcfBonusPay(4), 7, 2)
                            .PcfBonusPay_6 = VarToQDBISignedNum(PcfBonusPay(5), 7, 2)
                            .PcfBonusPay_7 = VarToQDBISignedNum(PcfBonusPay(6), 7, 2)
                            .PcfBonusPay_8 = VarToQDBISignedNum(PcfBonusPay(7), 7, 2)
                            .PcfBonusPay_9 = VarToQDBISignedNum(PcfBonusPay(8), 7, 2)
                            .PcfBonusPay_10 = VarToQDBISignedNum(PcfBonusPay(9), 7, 2)
                            ' Retro bonus amounts mirror the pay amounts one for one, with the
                            ' same index shift and the same 7 and 2 arguments.
                            .PcfBonusRet_1 = VarToQDBISignedNum(PcfBonusRet(0), 7, 2)
                            .PcfBonusRet_2 = VarToQDBISignedNum(PcfBonusRet(1), 7, 2)
                            .PcfBonusRet_3 = VarToQDBISignedNum(PcfBonusRet(2), 7, 2)
                            .PcfBonusRet_4 = VarToQDBISignedNum(PcfBonusRet(3), 7, 2)
                            .PcfBonusRet_5 = VarToQDBISignedNum(PcfBonusRet(4), 7, 2)
                            .PcfBonusRet_6 = VarToQDBISignedNum(PcfBonusRet(5), 7, 2)
                            .PcfBonusRet_7 = VarToQDBISignedNum(PcfBonusRet(6), 7, 2)
                            .PcfBonusRet_8 = VarToQDBISignedNum(PcfBonusRet(7), 7, 2)
                            .PcfBonusRet_9 = VarToQDBISignedNum(PcfBonusRet(8), 7, 2)
                            .PcfBonusRet_10 = VarToQDBISignedNum(PcfBonusRet(9), 7, 2)
                            ' The audit flag is 1 character wide and the audit id is 8, and both
                            ' follow the same Nothing-to-spaces rule as the other strings.
                            If PcfAuditValidFlag Is Nothing Then
                                .PcfAuditValidFlag = VBStrToHPStr(Space(1), 1)
                            Else
                                .PcfAuditValidFlag = VBStrToHPStr(PcfAuditValidFlag.PadRight(1), 1)
                            End If
                            If PcfAuditId Is Nothing Then
                                .PcfAuditId = VBStrToHPStr(Space(8), 8)
                            Else
                                .PcfAuditId = VBStrToHPStr(PcfAuditId.PadRight(8), 8)
                            End If
                            .PcfAuditDate = VBDateToHPUnsignedNum(PcfAuditDate)
                            If PcfRfu Is Nothing Then
                                .PcfRfu = VBStrToHPStr(Space(23), 23)
                            Else
                                .PcfRfu = VBStrToHPStr(PcfRfu.PadRight(23), 23)
                            End If
                            ' Rendering happens only after every member has been assigned. If any
                            ' conversion above throws, no string is returned and the catch block
                            ' runs instead.
                            AsString = sQDBIInt.AsString
                        End With
                    Catch excp As Exception
                        ' The message box blocks until it is dismissed, and then a new
                        ' ApplicationException is thrown. The new exception carries the original
                        ' message and stack trace as text only and does not set InnerException, so
                        ' callers cannot test for the original exception type.
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>PCFREC.  message>" _
                               & excp.Message.ToString & "<stacktrace>" & excp.StackTrace.ToString)

                        Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>PCFREC.  message>" _
                               & excp.Message.ToString & "<stacktrace>" & excp.StackTrace.ToString)
                    End Try
                ' Any name other than QDBI selects this short layout, which writes the division
                ' number alone.
                Case Else
                    Try
                        With sHPInt
                            ' The division number, as a 2-digit number, is the only field of
                            ' this layout.
                            .PcfDiNo = VarToHPUnsignedNum(PcfDiNo, 2, 0)
                            ' The result is whatever sHPInt renders after its division number is
                            ' set.
                            AsString = .AsString
                        End With
                    Catch excp As Exception
                        ' Same reporting as the QDBI path: a message box, then an
                        ' ApplicationException built from the same text.
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>PCFREC.  message>" _
                               & excp.Message.ToString & "<stacktrace>" & excp.StackTrace.ToString)

                        Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>PCFREC.  message>" _
                               & excp.Message.ToString & "<stacktrace>" & excp.StackTrace.ToString)
                    End Try
            End Select
        End Function
    End Structure
End Class
