' Builds a fixed-layout text form of one PYH_D_CL_SENIORITY record through the
' IMasterfileRetriever.AsString member, choosing between two layouts by a format name. The name
' "QDBI" fills the sQDBIInt buffer and any other name fills sHPInt; in both, each structure member
' goes through a QSSHPNet helper with its own width or numeric arguments, and the buffer's own
' AsString produces the returned text. The two layouts share most fields but differ in some
' widths, in which helpers convert dates and numbers, and in which fields exist: Ssn0, DiNo and
' Rfu are written only in the non-QDBI layout. Any failure during conversion shows a message box
' and is rethrown as ApplicationException.
Partial Public Class PERPAY

    Partial Public Structure PYH_D_CL_SENIORITY
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever
#Region " Structure Code "

        ''' <summary>
        ''' Returns the record as text in the layout named by DataFormatString. The structure's own
        ''' members are only read; the chosen buffer is overwritten field by field and then
        ''' rendered, so the listed fields reflect the current member values and the format name
        ''' rather than anything left from an earlier call.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString

            ' Trimming and upper-casing make the match ignore case and surrounding blanks: " qdbi
            ' " and "Qdbi" both become "QDBI". Anything else, including an empty string or a near
            ' miss such as "QDB", selects the non-QDBI layout instead of failing.
            Dim dataFormat As String = Trim(UCase(DataFormatString))

            ' There are only two outcomes; no case rejects an unknown format name.
            Select Case dataFormat
                ' QDBI layout. This branch has its own Try, but its error text is word for word
                ' the same as the other branch's, so the message does not show which layout
                ' failed.
                Case "QDBI"
                    Try

                        ' The With block writes straight into sQDBIInt, so each assignment below
                        ' changes that buffer itself, and it still holds this record's converted
                        ' values after the method returns, until the next call overwrites them.
                        With sQDBIInt

                            ' String members can be Nothing, so each is checked first: a Nothing
                            ' value is replaced by spaces of the field's width, which gives the
                            ' helper the same input as an all-blank value. The same pattern
                            ' repeats for every string field below, each with its own width.
                            If Not DiSsn Is Nothing Then
                                ' Only DiSsn uses InflateString, with width 3 and fill "0"; the
                                ' other layout writes it as a plain 2-wide string. PadRight only
                                ' widens, so "7" becomes "7  ", while a longer value such as
                                ' "ABCD" reaches the helper with all four characters.
                                .DiSsn = TELTANORNetBase.QSSHPNet.InflateString(DiSsn.PadRight(3), 3, "0", False)
                            Else
                                .DiSsn = TELTANORNetBase.QSSHPNet.InflateString(Space(3), 3, "0", False)
                            End If

                            ' Numeric and date members get no Nothing check and go straight to
                            ' their helper. The other layout passes the same (9, 0) pair for Ssn,
                            ' so resizing this field means changing both branches.
                            .Ssn = TELTANORNetBase.QSSHPNet.VarToHPUnsignedNum(Ssn, 9, 0)

                            If Not AuditId Is Nothing Then
                                ' AuditId is 8 wide in this layout but 4 wide in the other, so the
                                ' same value is prepared differently: "AB12" becomes "AB12    "
                                ' here and stays "AB12" there.
                                .AuditId = TELTANORNetBase.QSSHPNet.VBStrToHPStr(AuditId.PadRight(8), 8)
                            Else
                                .AuditId = TELTANORNetBase.QSSHPNet.VBStrToHPStr(Space(8), 8)
                            End If

                            ' In this layout dates go through VBDateToHPUnsignedNum; the other
                            ' layout uses VBDateToCOMP for the same AuditDate and EffDate members.
                            ' Neither date helper takes a width argument.
                            .AuditDate = TELTANORNetBase.QSSHPNet.VBDateToHPUnsignedNum(AuditDate)

                            .AuditTime = TELTANORNetBase.QSSHPNet.VarToHPUnsignedNum(AuditTime, 8, 0)

                            If Not WrNo Is Nothing Then
                                .WrNo = TELTANORNetBase.QSSHPNet.VBStrToHPStr(WrNo.PadRight(8), 8)
                            Else
                                .WrNo = TELTANORNetBase.QSSHPNet.VBStrToHPStr(Space(8), 8)
                            End If

                            If Not YrNo Is Nothing Then
                                ' YrNo is the only field sent through VBStrToQDBIYear, with a
                                ' 4-wide padded value and the pattern "XXXX". The other layout
                                ' writes YrNo as a plain 2-wide string, so the two branches
                                ' prepare the same member to different widths.
                                .YrNo = TELTANORNetBase.QSSHPNet.VBStrToQDBIYear(YrNo.PadRight(4), "XXXX")
                            Else
                                .YrNo = TELTANORNetBase.QSSHPNet.VBStrToQDBIYear(Space(4), "XXXX")
                            End If

                            .EffDate = TELTANORNetBase.QSSHPNet.VBDateToHPUnsignedNum(EffDate)

                            ' PayPerBeg and PayPerEnd use the same unsigned helper and (8, 0) pair
                            ' as AuditTime; the other layout passes the same pair to VarToCOMP
                            ' instead.
                            .PayPerBeg = TELTANORNetBase.QSSHPNet.VarToHPUnsignedNum(PayPerBeg, 8, 0)

                            .PayPerEnd = TELTANORNetBase.QSSHPNet.VarToHPUnsignedNum(PayPerEnd, 8, 0)

                            If Not Position Is Nothing Then
                                ' From Position through Step the string widths are the same in
                                ' both layouts (6, 6, 4, 6, 2, 4, 2, 4, 2), so these blocks differ
                                ' only in which buffer receives the value.
                                .Position = TELTANORNetBase.QSSHPNet.VBStrToHPStr(Position.PadRight(6), 6)
                            Else
                                .Position = TELTANORNetBase.QSSHPNet.VBStrToHPStr(Space(6), 6)
                            End If

                            If Not JobCode Is Nothing Then
                                .JobCode = TELTANORNetBase.QSSHPNet.VBStrToHPStr(JobCode.PadRight(6), 6)
                            Else
                                .JobCode = TELTANORNetBase.QSSHPNet.VBStrToHPStr(Space(6), 6)
                            End If

                            If Not JobCategory Is Nothing Then
                                .JobCategory = TELTANORNetBase.QSSHPNet.VBStrToHPStr(JobCategory.PadRight(4), 4)
                            Else
                                .JobCategory = TELTANORNetBase.QSSHPNet.VBStrToHPStr(Space(4), 4)
                            End If

                            If Not JobFamily Is Nothing Then
                                .JobFamily = TELTANORNetBase.QSSHPNet.VBStrToHPStr(JobFamily.PadRight(6), 6)
                            Else
                                .JobFamily = TELTANORNetBase.QSSHPNet.VBStrToHPStr(Space(6), 6)
                            End If

                            If Not BuNo Is Nothing Then
                                .BuNo = TELTANORNetBase.QSSHPNet.VBStrToHPStr(BuNo.PadRight(2), 2)
                            Else
                                .BuNo = TELTANORNetBase.QSSHPNet.VBStrToHPStr(Space(2), 2)
                            End If

                            If Not Location Is Nothing Then
                                .Location = TELTANORNetBase.QSSHPNet.VBStrToHPStr(Location.PadRight(4), 4)
                            Else
                                .Location = TELTANORNetBase.QSSHPNet.VBStrToHPStr(Space(4), 4)
                            End If

                            If Not SalSched Is Nothing Then
                                .SalSched = TELTANORNetBase.QSSHPNet.VBStrToHPStr(SalSched.PadRight(2), 2)
                            Else
                                .SalSched = TELTANORNetBase.QSSHPNet.VBStrToHPStr(Space(2), 2)
                            End If

                            If Not Range Is Nothing Then
                                .Range = TELTANORNetBase.QSSHPNet.VBStrToHPStr(Range.PadRight(4), 4)
                            Else
                                .Range = TELTANORNetBase.QSSHPNet.VBStrToHPStr(Space(4), 4)
                            End If

                            ' Step is bracketed because it is a Visual Basic keyword; the member
                            ' access .Step needs no brackets because the leading dot already marks
                            ' it as a member.
                            If Not [Step] Is Nothing Then
                                .Step = TELTANORNetBase.QSSHPNet.VBStrToHPStr([Step].PadRight(2), 2)
                            Else
                                .Step = TELTANORNetBase.QSSHPNet.VBStrToHPStr(Space(2), 2)
                            End If

                            ' Signed values here all go through VarToQDBISignedNum with two
                            ' numeric arguments per field: Fte (3, 4), MoYr (2, 2), DaYr (4, 2),
                            ' HrDa (2, 2), SenHours (8, 3), Gross and Net (9, 2), Rate and Units
                            ' (5, 2). The other branch passes identical pairs, so the two lists
                            ' have to be kept matching.
                            .Fte = TELTANORNetBase.QSSHPNet.VarToQDBISignedNum(Fte, 3, 4)

                            .MoYr = TELTANORNetBase.QSSHPNet.VarToQDBISignedNum(MoYr, 2, 2)

                            .DaYr = TELTANORNetBase.QSSHPNet.VarToQDBISignedNum(DaYr, 4, 2)

                            .HrDa = TELTANORNetBase.QSSHPNet.VarToQDBISignedNum(HrDa, 2, 2)

                            .SenHours = TELTANORNetBase.QSSHPNet.VarToQDBISignedNum(SenHours, 8, 3)

                            .Gross = TELTANORNetBase.QSSHPNet.VarToQDBISignedNum(Gross, 9, 2)

                            .Net = TELTANORNetBase.QSSHPNet.VarToQDBISignedNum(Net, 9, 2)

                            .Rate = TELTANORNetBase.QSSHPNet.VarToQDBISignedNum(Rate, 5, 2)

                            .Units = TELTANORNetBase.QSSHPNet.VarToQDBISignedNum(Units, 5, 2)

                            ' RateType, UnitType and all twenty flags are 1 wide: Nothing or an
                            ' empty string becomes a single space, and a value longer than one
                            ' character is passed on without being shortened.
                            If Not RateType Is Nothing Then
                                .RateType = TELTANORNetBase.QSSHPNet.VBStrToHPStr(RateType.PadRight(1), 1)
                            Else
                                .RateType = TELTANORNetBase.QSSHPNet.VBStrToHPStr(Space(1), 1)
                            End If

                            If Not UnitType Is Nothing Then
                                .UnitType = TELTANORNetBase.QSSHPNet.VBStrToHPStr(UnitType.PadRight(1), 1)
                            Else
                                .UnitType = TELTANORNetBase.QSSHPNet.VBStrToHPStr(Space(1), 1)
                            End If

                            If Not PayType Is Nothing Then
                                .PayType = TELTANORNetBase.QSSHPNet.VBStrToHPStr(PayType.PadRight(4), 4)
                            Else
                                .PayType = TELTANORNetBase.QSSHPNet.VBStrToHPStr(Space(4), 4)
                            End If

                            If Not PaySchedule Is Nothing Then
                                .PaySchedule = TELTANORNetBase.QSSHPNet.VBStrToHPStr(PaySchedule.PadRight(6), 6)
                            Else
                                .PaySchedule = TELTANORNetBase.QSSHPNet.VBStrToHPStr(Space(6), 6)
                            End If

                            ' MiscFlag is read by zero-based index 0 through 19 into buffer fields
                            ' numbered 1 through 20, so MiscFlag(k) lands in MiscFlag_(k+1). The
                            ' array must exist and hold at least 20 elements; if it is Nothing or
                            ' shorter, the access throws and the Catch below reports it. Elements
                            ' past index 19 are ignored.
                            If Not MiscFlag(0) Is Nothing Then
                                .MiscFlag_1 = TELTANORNetBase.QSSHPNet.VBStrToHPStr(MiscFlag(0).PadRight(1), 1)
                            Else
                                .MiscFlag_1 = TELTANORNetBase.QSSHPNet.VBStrToHPStr(Space(1), 1)
                            End If

                            If Not MiscFlag(1) Is Nothing Then
                                .MiscFlag_2 = TELTANORNetBase.QSSHPNet.VBStrToHPStr(MiscFlag(1).PadRight(1), 1)
                            Else
                                .MiscFlag_2 = TELTANORNetBase.QSSHPNet.VBStrToHPStr(Space(1), 1)
                            End If

                            If Not MiscFlag(2) Is Nothing Then
                                .MiscFlag_3 = TELTANORNetBase.QSSHPNet.VBStrToHPStr(MiscFlag(2).PadRight(1), 1)
                            Else
                                .MiscFlag_3 = TELTANORNetBase.QSSHPNet.VBStrToHPStr(Space(1), 1)
                            End If

                            If Not MiscFlag(3) Is Nothing Then
                                .MiscFlag_4 = TELTANORNetBase.QSSHPNet.VBStrToHPStr(MiscFlag(3).PadRight(1), 1)
                            Else
                                .MiscFlag_4 = TELTANORNetBase.QSSHPNet.VBStrToHPStr(Space(1), 1)
                            End If

                            If Not MiscFlag(4) Is Nothing Then
                                .MiscFlag_5 = TELTANORNetBase.QSSHPNet.VBStrToHPStr(MiscFlag(4).PadRight(1), 1)
                            Else
                                .MiscFlag_5 = TELTANORNetBase.QSSHPNet.VBStrToHPStr(Space(1), 1)
                            End If

                            If Not MiscFlag(5) Is Nothing Then
                                .MiscFlag_6 = TELTANORNetBase.QSSHPNet.VBStrToHPStr(MiscFlag(5).PadRight(1), 1)
                            Else
                                .MiscFlag_6 = TELTANORNetBase.QSSHPNet.VBStrToHPStr(Space(1), 1)
                            End If

                            If Not MiscFlag(6) Is Nothing Then
                                .MiscFlag_7 = TELTANORNetBase.QSSHPNet.VBStrToHPStr(MiscFlag(6).PadRight(1), 1)
                            Else
                                .MiscFlag_7 = TELTANORNetBase.QSSHPNet.VBStrToHPStr(Space(1), 1)
                            End If

                            If Not MiscFlag(7) Is Nothing Then
                                .MiscFlag_8 = TELTANORNetBase.QSSHPNet.VBStrToHPStr(MiscFlag(7).PadRight(1), 1)
                            Else
                                .MiscFlag_8 = TELTANORNetBase.QSSHPNet.VBStrToHPStr(Space(1), 1)
                            End If

                            If Not MiscFlag(8) Is Nothing Then
                                .MiscFlag_9 = TELTANORNetBase.QSSHPNet.VBStrToHPStr(MiscFlag(8).PadRight(1), 1)
                            Else
                                .MiscFlag_9 = TELTANORNetBase.QSSHPNet.VBStrToHPStr(Space(1), 1)
                            End If

                            ' From here the field suffix has two digits, but the offset of one
                            ' between index and name is unchanged: index 9 fills MiscFlag_10, and
                            ' index 19 fills MiscFlag_20.
                            If Not MiscFlag(9) Is Nothing Then
                                .MiscFlag_10 = TELTANORNetBase.QSSHPNet.VBStrToHPStr(MiscFlag(9).PadRight(1), 1)
                            Else
                                .MiscFlag_10 = TELTANORNetBase.QSSHPNet.VBStrToHPStr(Space(1), 1)
                            End If

                            If Not MiscFlag(10) Is Nothing Then
                                .MiscFlag_11 = TELTANORNetBase.QSSHPNet.VBStrToHPStr(MiscFlag(10).PadRight(1), 1)
                            Else
                                .MiscFlag_11 = TELTANORNetBase.QSSHPNet.VBStrToHPStr(Space(1), 1)
                            End If

                            If Not MiscFlag(11) Is Nothing Then
                                .MiscFlag_12 = TELTANORNetBase.QSSHPNet.VBStrToHPStr(MiscFlag(11).PadRight(1), 1)
                            Else
                                .MiscFlag_12 = TELTANORNetBase.QSSHPNet.VBStrToHPStr(Space(1), 1)
                            End If

                            If Not MiscFlag(12) Is Nothing Then
                                .MiscFlag_13 = TELTANORNetBase.QSSHPNet.VBStrToHPStr(MiscFlag(12).PadRight(1), 1)
                            Else
                                .MiscFlag_13 = TELTANORNetBase.QSSHPNet.VBStrToHPStr(Space(1), 1)
                            End If

                            If Not MiscFlag(13) Is Nothing Then
                                .MiscFlag_14 = TELTANORNetBase.QSSHPNet.VBStrToHPStr(MiscFlag(13).PadRight(1), 1)
                            Else
                                .MiscFlag_14 = TELTANORNetBase.QSSHPNet.VBStrToHPStr(Space(1), 1)
                            End If

                            If Not MiscFlag(14) Is Nothing Then
                                .MiscFlag_15 = TELTANORNetBase.QSSHPNet.VBStrToHPStr(MiscFlag(14).PadRight(1), 1)
                            Else
                                .MiscFlag_15 = TELTANORNetBase.QSSHPNet.VBStrToHPStr(Space(1), 1)
                            End If

                            If Not MiscFlag(15) Is Nothing Then
                                .MiscFlag_16 = TELTANORNetBase.QSSHPNet.VBStrToHPStr(MiscFlag(15).PadRight(1), 1)
                            Else
                                .MiscFlag_16 = TELTANORNetBase.QSSHPNet.VBStrToHPStr(Space(1), 1)
                            End If

                            If Not MiscFlag(16) Is Nothing Then
                                .MiscFlag_17 = TELTANORNetBase.QSSHPNet.VBStrToHPStr(MiscFlag(16).PadRight(1), 1)
                            Else
                                .MiscFlag_17 = TELTANORNetBase.QSSHPNet.VBStrToHPStr(Space(1), 1)
                            End If

                            If Not MiscFlag(17) Is Nothing Then
                                .MiscFlag_18 = TELTANORNetBase.QSSHPNet.VBStrToHPStr(MiscFlag(17).PadRight(1), 1)
                            Else
                                .MiscFlag_18 = TELTANORNetBase.QSSHPNet.VBStrToHPStr(Space(1), 1)
                            End If

                            If Not MiscFlag(18) Is Nothing Then
                                .MiscFlag_19 = TELTANORNetBase.QSSHPNet.VBStrToHPStr(MiscFlag(18).PadRight(1), 1)
                            Else
                                .MiscFlag_19 = TELTANORNetBase.QSSHPNet.VBStrToHPStr(Space(1), 1)
                            End If

                            If Not MiscFlag(19) Is Nothing Then
                                .MiscFlag_20 = TELTANORNetBase.QSSHPNet.VBStrToHPStr(MiscFlag(19).PadRight(1), 1)
                            Else
                                .MiscFlag_20 = TELTANORNetBase.QSSHPNet.VBStrToHPStr(Space(1), 1)
                            End If

                            ' Remarks is the widest string in this layout at 16 characters, the
                            ' same width the other layout uses.
                            If Not Remarks Is Nothing Then
                                .Remarks = TELTANORNetBase.QSSHPNet.VBStrToHPStr(Remarks.PadRight(16), 16)
                            Else
                                .Remarks = TELTANORNetBase.QSSHPNet.VBStrToHPStr(Space(16), 16)
                            End If

                            ' WorkCalendar is the last field this layout fills. The other layout
                            ' adds a 46-wide Rfu after it, which has no QDBI counterpart.
                            If Not WorkCalendar Is Nothing Then
                                .WorkCalendar = TELTANORNetBase.QSSHPNet.VBStrToHPStr(WorkCalendar.PadRight(4), 4)
                            Else
                                .WorkCalendar = TELTANORNetBase.QSSHPNet.VBStrToHPStr(Space(4), 4)
                            End If

                            ' The returned text comes from the buffer's own AsString, called only
                            ' after every field above has been assigned.
                            Return sQDBIInt.AsString()
                        End With

                    Catch Except As Exception
                        ' MsgBox shows a modal dialog with the error message and stack trace
                        ' joined into one string. The method does not reach the rethrow until the
                        ' dialog is dismissed.
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>PYH_D_CL_SENIORITY.  message>" & Except.Message.ToString() & "<stacktrace>" & Except.StackTrace.ToString())
                        ' The new ApplicationException carries the original message and stack
                        ' trace only as text. The caught exception is not passed as its inner
                        ' exception, so a caller catching by type always sees
                        ' ApplicationException, whatever actually failed.
                        Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>PYH_D_CL_SENIORITY.  message>" & Except.Message.ToString() & "<stacktrace>" & Except.StackTrace.ToString())
                    End Try

                ' Every format name other than "QDBI" lands here and fills sHPInt. This layout
                ' writes three fields the QDBI one does not: Ssn0, DiNo and Rfu.
                Case Else
                    Try

                        ' As in the QDBI branch, the With block writes directly into sHPInt, which
                        ' keeps this record's values after the method returns.
                        With sHPInt

                            If Not DiSsn Is Nothing Then
                                ' Here DiSsn is an ordinary 2-wide string rather than
                                ' InflateString with width 3; a three-character value such as
                                ' "123" is passed whole because PadRight(2) leaves it unchanged.
                                .DiSsn = TELTANORNetBase.QSSHPNet.VBStrToHPStr(DiSsn.PadRight(2), 2)
                            Else
                                .DiSsn = TELTANORNetBase.QSSHPNet.VBStrToHPStr(Space(2), 2)
                            End If

                            ' Ssn0 exists only in this layout and is converted with (1, 0), just
                            ' before Ssn with (9, 0).
                            .Ssn0 = TELTANORNetBase.QSSHPNet.VarToHPUnsignedNum(Ssn0, 1, 0)

                            .Ssn = TELTANORNetBase.QSSHPNet.VarToHPUnsignedNum(Ssn, 9, 0)

                            ' DiNo is also written only in this layout, as a 2-wide string that
                            ' becomes two spaces when Nothing.
                            If Not DiNo Is Nothing Then
                                .DiNo = TELTANORNetBase.QSSHPNet.VBStrToHPStr(DiNo.PadRight(2), 2)
                            Else
                                .DiNo = TELTANORNetBase.QSSHPNet.VBStrToHPStr(Space(2), 2)
                            End If

                            ' AuditId is only 4 wide here, half its QDBI width, so a value of 5 to
                            ' 8 characters that fits the QDBI field is longer than this one.
                            If Not AuditId Is Nothing Then
                                .AuditId = TELTANORNetBase.QSSHPNet.VBStrToHPStr(AuditId.PadRight(4), 4)
                            Else
                                .AuditId = TELTANORNetBase.QSSHPNet.VBStrToHPStr(Space(4), 4)
                            End If

                            ' Dates and unsigned numbers use the COMP helpers in this layout:
                            ' VBDateToCOMP for AuditDate and EffDate, and VarToCOMP with (8, 0)
                            ' for AuditTime, PayPerBeg and PayPerEnd.
                            .AuditDate = TELTANORNetBase.QSSHPNet.VBDateToCOMP(AuditDate)

                            .AuditTime = TELTANORNetBase.QSSHPNet.VarToCOMP(AuditTime, 8, 0)

                            If Not WrNo Is Nothing Then
                                .WrNo = TELTANORNetBase.QSSHPNet.VBStrToHPStr(WrNo.PadRight(8), 8)
                            Else
                                .WrNo = TELTANORNetBase.QSSHPNet.VBStrToHPStr(Space(8), 8)
                            End If

                            ' YrNo is a plain 2-wide string here, without the "XXXX" pattern the
                            ' QDBI branch gives VBStrToQDBIYear. A four-character value is not cut
                            ' to two by PadRight and reaches the helper whole.
                            If Not YrNo Is Nothing Then
                                .YrNo = TELTANORNetBase.QSSHPNet.VBStrToHPStr(YrNo.PadRight(2), 2)
                            Else
                                .YrNo = TELTANORNetBase.QSSHPNet.VBStrToHPStr(Space(2), 2)
                            End If

                            .EffDate = TELTANORNetBase.QSSHPNet.VBDateToCOMP(EffDate)

                            .PayPerBeg = TELTANORNetBase.QSSHPNet.VarToCOMP(PayPerBeg, 8, 0)

                            .PayPerEnd = TELTANORNetBase.QSSHPNet.VarToCOMP(PayPerEnd, 8, 0)

                            If Not Position Is Nothing Then
                                .Position = TELTANORNetBase.QSSHPNet.VBStrToHPStr(Position.PadRight(6), 6)
                            Else
                                .Position = TELTANORNetBase.QSSHPNet.VBStrToHPStr(Space(6), 6)
                            End If

                            If Not JobCode Is Nothing Then
                                .JobCode = TELTANORNetBase.QSSHPNet.VBStrToHPStr(JobCode.PadRight(6), 6)
                            Else
                                .JobCode = TELTANORNetBase.QSSHPNet.VBStrToHPStr(Space(6), 6)
                            End If

                            If Not JobCategory Is Nothing Then
                                .JobCategory = TELTANORNetBase.QSSHPNet.VBStrToHPStr(JobCategory.PadRight(4), 4)
                            Else
                                .JobCategory = TELTANORNetBase.QSSHPNet.VBStrToHPStr(Space(4), 4)
                            End If

                            If Not JobFamily Is Nothing Then
                                .JobFamily = TELTANORNetBase.QSSHPNet.VBStrToHPStr(JobFamily.PadRight(6), 6)
                            Else
                                .JobFamily = TELTANORNetBase.QSSHPNet.VBStrToHPStr(Space(6), 6)
                            End If

                            If Not BuNo Is Nothing Then
                                .BuNo = TELTANORNetBase.QSSHPNet.VBStrToHPStr(BuNo.PadRight(2), 2)
                            Else
                                .BuNo = TELTANORNetBase.QSSHPNet.VBStrToHPStr(Space(2), 2)
                            End If

                            If Not Location Is Nothing Then
                                .Location = TELTANORNetBase.QSSHPNet.VBStrToHPStr(Location.PadRight(4), 4)
                            Else
                                .Location = TELTANORNetBase.QSSHPNet.VBStrToHPStr(Space(4), 4)
                            End If

                            If Not SalSched Is Nothing Then
                                .SalSched = TELTANORNetBase.QSSHPNet.VBStrToHPStr(SalSched.PadRight(2), 2)
                            Else
                                .SalSched = TELTANORNetBase.QSSHPNet.VBStrToHPStr(Space(2), 2)
                            End If

                            If Not Range Is Nothing Then
                                .Range = TELTANORNetBase.QSSHPNet.VBStrToHPStr(Range.PadRight(4), 4)
                            Else
                                .Range = TELTANORNetBase.QSSHPNet.VBStrToHPStr(Space(4), 4)
                            End If

                            If Not [Step] Is Nothing Then
                                .Step = TELTANORNetBase.QSSHPNet.VBStrToHPStr([Step].PadRight(2), 2)
                            Else
                                .Step = TELTANORNetBase.QSSHPNet.VBStrToHPStr(Space(2), 2)
                            End If

                            ' Signed numbers are split between two helpers here: Fte, SenHours,
                            ' Gross, Net, Rate and Units use VarToCOMP3, while MoYr, DaYr and HrDa
                            ' use VarToCOMP. The QDBI branch sends all nine through one helper,
                            ' but with the same argument pairs field for field.
                            .Fte = TELTANORNetBase.QSSHPNet.VarToCOMP3(Fte, 3, 4)

                            ' MoYr, DaYr and HrDa are the only signed fields sent to VarToCOMP
                            ' rather than VarToCOMP3; switching the helper for one of them changes
                            ' that field's output in this layout only.
                            .MoYr = TELTANORNetBase.QSSHPNet.VarToCOMP(MoYr, 2, 2)

                            .DaYr = TELTANORNetBase.QSSHPNet.VarToCOMP(DaYr, 4, 2)

                            .HrDa = TELTANORNetBase.QSSHPNet.VarToCOMP(HrDa, 2, 2)

                            .SenHours = TELTANORNetBase.QSSHPNet.VarToCOMP3(SenHours, 8, 3)

                            .Gross = TELTANORNetBase.QSSHPNet.VarToCOMP3(Gross, 9, 2)

                            .Net = TELTANORNetBase.QSSHPNet.VarToCOMP3(Net, 9, 2)

                            .Rate = TELTANORNetBase.QSSHPNet.VarToCOMP3(Rate, 5, 2)

                            .Units = TELTANORNetBase.QSSHPNet.VarToCOMP3(Units, 5, 2)

                            If Not RateType Is Nothing Then
                                .RateType = TELTANORNetBase.QSSHPNet.VBStrToHPStr(RateType.PadRight(1), 1)
                            Else
                                .RateType = TELTANORNetBase.QSSHPNet.VBStrToHPStr(Space(1), 1)
                            End If

                            If Not UnitType Is Nothing Then
                                .UnitType = TELTANORNetBase.QSSHPNet.VBStrToHPStr(UnitType.PadRight(1), 1)
                            Else
                                .UnitType = TELTANORNetBase.QSSHPNet.VBStrToHPStr(Space(1), 1)
                            End If

                            If Not PayType Is Nothing Then
                                .PayType = TELTANORNetBase.QSSHPNet.VBStrToHPStr(PayType.PadRight(4), 4)
                            Else
                                .PayType = TELTANORNetBase.QSSHPNet.VBStrToHPStr(Space(4), 4)
                            End If

                            If Not PaySchedule Is Nothing Then
                                .PaySchedule = TELTANORNetBase.QSSHPNet.VBStrToHPStr(PaySchedule.PadRight(6), 6)
                            Else
                                .PaySchedule = TELTANORNetBase.QSSHPNet.VBStrToHPStr(Space(6), 6)
                            End If

                            ' The same index-to-name mapping as the QDBI branch applies:
                            ' MiscFlag(0) through MiscFlag(19) fill MiscFlag_1 through
                            ' MiscFlag_20, and the array again needs at least 20 elements.
                            If Not MiscFlag(0) Is Nothing Then
                                .MiscFlag_1 = TELTANORNetBase.QSSHPNet.VBStrToHPStr(MiscFlag(0).PadRight(1), 1)
                            Else
                                .MiscFlag_1 = TELTANORNetBase.QSSHPNet.VBStrToHPStr(Space(1), 1)
                            End If

                            If Not MiscFlag(1) Is Nothing Then
                                .MiscFlag_2 = TELTANORNetBase.QSSHPNet.VBStrToHPStr(MiscFlag(1).PadRight(1), 1)
                            Else
                                .MiscFlag_2 = TELTANORNetBase.QSSHPNet.VBStrToHPStr(Space(1), 1)
                            End If

                            If Not MiscFlag(2) Is Nothing Then
                                .MiscFlag_3 = TELTANORNetBase.QSSHPNet.VBStrToHPStr(MiscFlag(2).PadRight(1), 1)
                            Else
                                .MiscFlag_3 = TELTANORNetBase.QSSHPNet.VBStrToHPStr(Space(1), 1)
                            End If

                            If Not MiscFlag(3) Is Nothing Then
                                .MiscFlag_4 = TELTANORNetBase.QSSHPNet.VBStrToHPStr(MiscFlag(3).PadRight(1), 1)
                            Else
                                .MiscFlag_4 = TELTANORNetBase.QSSHPNet.VBStrToHPStr(Space(1), 1)
                            End If

                            If Not MiscFlag(4) Is Nothing Then
                                .MiscFlag_5 = TELTANORNetBase.QSSHPNet.VBStrToHPStr(MiscFlag(4).PadRight(1), 1)
                            Else
                                .MiscFlag_5 = TELTANORNetBase.QSSHPNet.VBStrToHPStr(Space(1), 1)
                            End If

                            If Not MiscFlag(5) Is Nothing Then
                                .MiscFlag_6 = TELTANORNetBase.QSSHPNet.VBStrToHPStr(MiscFlag(5).PadRight(1), 1)
                            Else
                                .MiscFlag_6 = TELTANORNetBase.QSSHPNet.VBStrToHPStr(Space(1), 1)
                            End If

                            If Not MiscFlag(6) Is Nothing Then
                                .MiscFlag_7 = TELTANORNetBase.QSSHPNet.VBStrToHPStr(MiscFlag(6).PadRight(1), 1)
                            Else
                                .MiscFlag_7 = TELTANORNetBase.QSSHPNet.VBStrToHPStr(Space(1), 1)
                            End If

                            If Not MiscFlag(7) Is Nothing Then
                                .MiscFlag_8 = TELTANORNetBase.QSSHPNet.VBStrToHPStr(MiscFlag(7).PadRight(1), 1)
                            Else
                                .MiscFlag_8 = TELTANORNetBase.QSSHPNet.VBStrToHPStr(Space(1), 1)
                            End If

                            If Not MiscFlag(8) Is Nothing Then
                                .MiscFlag_9 = TELTANORNetBase.QSSHPNet.VBStrToHPStr(MiscFlag(8).PadRight(1), 1)
                            Else
                                .MiscFlag_9 = TELTANORNetBase.QSSHPNet.VBStrToHPStr(Space(1), 1)
                            End If

                            If Not MiscFlag(9) Is Nothing Then
                                .MiscFlag_10 = TELTANORNetBase.QSSHPNet.VBStrToHPStr(MiscFlag(9).PadRight(1), 1)
                            Else
                                .MiscFlag_10 = TELTANORNetBase.QSSHPNet.VBStrToHPStr(Space(1), 1)
                            End If

                            If Not MiscFlag(10) Is Nothing Then
                                .MiscFlag_11 = TELTANORNetBase.QSSHPNet.VBStrToHPStr(MiscFlag(10).PadRight(1), 1)
                            Else
                                .MiscFlag_11 = TELTANORNetBase.QSSHPNet.VBStrToHPStr(Space(1), 1)
                            End If

                            If Not MiscFlag(11) Is Nothing Then
                                .MiscFlag_12 = TELTANORNetBase.QSSHPNet.VBStrToHPStr(MiscFlag(11).PadRight(1), 1)
                            Else
                                .MiscFlag_12 = TELTANORNetBase.QSSHPNet.VBStrToHPStr(Space(1), 1)
                            End If

                            If Not MiscFlag(12) Is Nothing Then
                                .MiscFlag_13 = TELTANORNetBase.QSSHPNet.VBStrToHPStr(MiscFlag(12).PadRight(1), 1)
                            Else
                                .MiscFlag_13 = TELTANORNetBase.QSSHPNet.VBStrToHPStr(Space(1), 1)
                            End If

                            If Not MiscFlag(13) Is Nothing Then
                                .MiscFlag_14 = TELTANORNetBase.QSSHPNet.VBStrToHPStr(MiscFlag(13).PadRight(1), 1)
                            Else
                                .MiscFlag_14 = TELTANORNetBase.QSSHPNet.VBStrToHPStr(Space(1), 1)
                            End If

                            If Not MiscFlag(14) Is Nothing Then
                                .MiscFlag_15 = TELTANORNetBase.QSSHPNet.VBStrToHPStr(MiscFlag(14).PadRight(1), 1)
                            Else
                                .MiscFlag_15 = TELTANORNetBase.QSSHPNet.VBStrToHPStr(Space(1), 1)
                            End If

                            If Not MiscFlag(15) Is Nothing Then
                                .MiscFlag_16 = TELTANORNetBase.QSSHPNet.VBStrToHPStr(MiscFlag(15).PadRight(1), 1)
                            Else
                                .MiscFlag_16 = TELTANORNetBase.QSSHPNet.VBStrToHPStr(Space(1), 1)
                            End If

                            If Not MiscFlag(16) Is Nothing Then
                                .MiscFlag_17 = TELTANORNetBase.QSSHPNet.VBStrToHPStr(MiscFlag(16).PadRight(1), 1)
                            Else
                                .MiscFlag_17 = TELTANORNetBase.QSSHPNet.VBStrToHPStr(Space(1), 1)
                            End If

                            If Not MiscFlag(17) Is Nothing Then
                                .MiscFlag_18 = TELTANORNetBase.QSSHPNet.VBStrToHPStr(MiscFlag(17).PadRight(1), 1)
                            Else
                                .MiscFlag_18 = TELTANORNetBase.QSSHPNet.VBStrToHPStr(Space(1), 1)
                            End If

                            If Not MiscFlag(18) Is Nothing Then
                                .MiscFlag_19 = TELTANORNetBase.QSSHPNet.VBStrToHPStr(MiscFlag(18).PadRight(1), 1)
                            Else
                                .MiscFlag_19 = TELTANORNetBase.QSSHPNet.VBStrToHPStr(Space(1), 1)
                            End If

                            If Not MiscFlag(19) Is Nothing Then
                                .MiscFlag_20 = TELTANORNetBase.QSSHPNet.VBStrToHPStr(MiscFlag(19).PadRight(1), 1)
                            Else
                                .MiscFlag_20 = TELTANORNetBase.QSSHPNet.VBStrToHPStr(Space(1), 1)
                            End If

                            ' Remarks keeps the same 16-character width as in the QDBI branch.
                            If Not Remarks Is Nothing Then
                                .Remarks = TELTANORNetBase.QSSHPNet.VBStrToHPStr(Remarks.PadRight(16), 16)
                            Else
                                .Remarks = TELTANORNetBase.QSSHPNet.VBStrToHPStr(Space(16), 16)
                            End If

                            If Not WorkCalendar Is Nothing Then
                                .WorkCalendar = TELTANORNetBase.QSSHPNet.VBStrToHPStr(WorkCalendar.PadRight(4), 4)
                            Else
                                .WorkCalendar = TELTANORNetBase.QSSHPNet.VBStrToHPStr(Space(4), 4)
                            End If

                            ' Rfu is written only in this layout and is its widest field at 46
                            ' characters; a Nothing value becomes 46 spaces, so the field always
                            ' gets a full-width value.
                            If Not Rfu Is Nothing Then
                                .Rfu = TELTANORNetBase.QSSHPNet.VBStrToHPStr(Rfu.PadRight(46), 46)
                            Else
                                .Rfu = TELTANORNetBase.QSSHPNet.VBStrToHPStr(Space(46), 46)
                            End If

                            ' Returns the text from sHPInt.AsString once all the fields above, Rfu
                            ' included, have been assigned.
                            Return sHPInt.AsString()
                        End With

                    Catch Except As Exception
                        ' Same dialog-then-rethrow handling and word-for-word the same message as
                        ' the QDBI branch.
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>PYH_D_CL_SENIORITY.  message>" & Except.Message.ToString() & "<stacktrace>" & Except.StackTrace.ToString())
                        ' A failure in any one field ends the whole conversion: no partial string
                        ' is returned, and the fields already written stay in sHPInt.
                        Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>PYH_D_CL_SENIORITY.  message>" & Except.Message.ToString() & "<stacktrace>" & Except.StackTrace.ToString())
                    End Try

            End Select

        End Function

#End Region

    End Structure

End Class
