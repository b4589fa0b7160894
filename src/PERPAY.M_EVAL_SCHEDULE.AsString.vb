' Serializes one M_EVAL_SCHEDULE record into fixed-width text in one of two layouts, chosen by the
' caller's format argument. "QDBI" selects one layout, matched without regard to case or
' surrounding spaces, and every other value selects the HP layout. Each branch copies the
' structure's own members, field by field, into a separate layout structure (sQDBIInt or sHPInt).
' Text is padded to fixed widths, and numbers and the audit date go through QSSHPNET helpers with
' per-field widths. The method then returns that layout structure's own AsString result. The
' branches handle Code, Name, NameAbbr, ProbRev and RegRev the same way, and differ in the Dist
' and AuditId widths and in the converters used for the block-out arrays, AuditDate and AuditTime.
Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetBase.QSSINT

Partial Public Class PERPAY
    'PERPAY Database Class 
    'Release ID: S08.00.00 
    'Release Date: 06/12/08

    Partial Public Structure M_EVAL_SCHEDULE

        Implements IMasterfileRetriever

        'ASCII Representation of Data Structure for M_EVAL_SCHEDULE masterfile
        Public Overloads Function AsString(ByVal DataFormatString As String) As String Implements IMasterfileRetriever.AsString
            ' Assigned only at the end of each branch, and every other way out of the Select is a
            ' thrown exception, so the Return below always gets a value set by one of the two
            ' layouts.
            Dim ReturnString As String
            'Determine whether the return string is needed in QDBI format or HP-Basic format
            Select Case Trim(UCase(DataFormatString))
                ' Trim and UCase run first, so "qdbi" or " QDBI " both land here. Any other
                ' string, including a misspelling, silently takes the HP layout in Case Else
                ' instead of raising an error.
                Case "QDBI"

                    ' Covers every field conversion and the final serialization, so a failure in
                    ' any QSSHPNET helper, or a bad array index, is reported the same way.
                    Try

                        ' Every member below is written into sQDBIInt, and the text returned at
                        ' the end comes from that structure, not from this record directly.
                        With sQDBIInt
                            ' A Nothing text field is replaced by spaces of the full width, so a
                            ' record with unset strings still yields a complete fixed-width image
                            ' instead of a NullReferenceException from PadRight.
                            If Not Dist Is Nothing Then
                                ' In this layout Dist is padded to 3 characters and handed to
                                ' InflateString with width 3 and "0" as the next argument, unlike
                                ' the HP layout, which pads to 2 and uses VBStrToHPStr. For
                                ' example, "7" becomes "7" plus two spaces before the call.
                                ' PadRight never shortens, so a value longer than 3 reaches the
                                ' helper at its full length.
                                .Dist = QSSHPNET.InflateString(Dist.PadRight(3), 3, "0", False)
                            Else
                                .Dist = QSSHPNET.InflateString(Space(3), 3, "0", False)
                            End If
                            If Not Code Is Nothing Then
                                ' Code, Name and NameAbbr use the same widths (6, 30 and 8) in
                                ' both layouts. For example, Code "AB" is passed as "AB" followed
                                ' by four spaces.
                                .Code = QSSHPNET.VBStrToHPStr(Code.PadRight(6), 6)
                            Else
                                .Code = QSSHPNET.VBStrToHPStr(Space(6), 6)
                            End If
                            If Not Name Is Nothing Then
                                .Name = QSSHPNET.VBStrToHPStr(Name.PadRight(30), 30)
                            Else
                                .Name = QSSHPNET.VBStrToHPStr(Space(30), 30)
                            End If
                            If Not NameAbbr Is Nothing Then
                                .NameAbbr = QSSHPNET.VBStrToHPStr(NameAbbr.PadRight(8), 8)
                            Else
                                .NameAbbr = QSSHPNET.VBStrToHPStr(Space(8), 8)
                            End If
                            ' ProbRev1 to ProbRev4 and RegRev1 to RegRev4 are each converted with
                            ' width 2 and 0 as the last argument, and the HP branch makes the same
                            ' call.
                            .ProbRev1 = QSSHPNET.VarToHPUnsignedNum(ProbRev1, 2, 0)
                            .ProbRev2 = QSSHPNET.VarToHPUnsignedNum(ProbRev2, 2, 0)
                            .ProbRev3 = QSSHPNET.VarToHPUnsignedNum(ProbRev3, 2, 0)
                            .ProbRev4 = QSSHPNET.VarToHPUnsignedNum(ProbRev4, 2, 0)
                            .RegRev1 = QSSHPNET.VarToHPUnsignedNum(RegRev1, 2, 0)
                            .RegRev2 = QSSHPNET.VarToHPUnsignedNum(RegRev2, 2, 0)
                            .RegRev3 = QSSHPNET.VarToHPUnsignedNum(RegRev3, 2, 0)
                            .RegRev4 = QSSHPNET.VarToHPUnsignedNum(RegRev4, 2, 0)
                            ' The three block-out arrays are read at indexes 0 to 19 into members
                            ' suffixed _1 to _20, so each array must hold at least 20 elements. A
                            ' shorter array throws IndexOutOfRangeException and a Nothing array
                            ' throws NullReferenceException, and the Catch below handles both.
                            ' Entries past index 19 are never written.
                            .BlockOutBeg_1 = QSSHPNET.VarToHPUnsignedNum(BlockOutBeg(0), 4, 0)
                            .BlockOutBeg_2 = QSSHPNET.VarToHPUnsignedNum(BlockOutBeg(1), 4, 0)
                            .BlockOutBeg_3 = QSSHPNET.VarToHPUnsignedNum(BlockOutBeg(2), 4, 0)
                            .BlockOutBeg_4 = QSSHPNET.VarToHPUnsignedNum(BlockOutBeg(3), 4, 0)
                            .BlockOutBeg_5 = QSSHPNET.VarToHPUnsignedNum(BlockOutBeg(4), 4, 0)
                            .BlockOutBeg_6 = QSSHPNET.VarToHPUnsignedNum(BlockOutBeg(5), 4, 0)
                            .BlockOutBeg_7 = QSSHPNET.VarToHPUnsignedNum(BlockOutBeg(6), 4, 0)
                            .BlockOutBeg_8 = QSSHPNET.VarToHPUnsignedNum(BlockOutBeg(7), 4, 0)
                            .BlockOutBeg_9 = QSSHPNET.VarToHPUnsignedNum(BlockOutBeg(8), 4, 0)
                            .BlockOutBeg_10 = QSSHPNET.VarToHPUnsignedNum(BlockOutBeg(9), 4, 0)
                            .BlockOutBeg_11 = QSSHPNET.VarToHPUnsignedNum(BlockOutBeg(10), 4, 0)
                            .BlockOutBeg_12 = QSSHPNET.VarToHPUnsignedNum(BlockOutBeg(11), 4, 0)
                            .BlockOutBeg_13 = QSSHPNET.VarToHPUnsignedNum(BlockOutBeg(12), 4, 0)
                            .BlockOutBeg_14 = QSSHPNET.VarToHPUnsignedNum(BlockOutBeg(13), 4, 0)
                            .BlockOutBeg_15 = QSSHPNET.VarToHPUnsignedNum(BlockOutBeg(14), 4, 0)
                            .BlockOutBeg_16 = QSSHPNET.VarToHPUnsignedNum(BlockOutBeg(15), 4, 0)
                            .BlockOutBeg_17 = QSSHPNET.VarToHPUnsignedNum(BlockOutBeg(16), 4, 0)
                            .BlockOutBeg_18 = QSSHPNET.VarToHPUnsignedNum(BlockOutBeg(17), 4, 0)
                            .BlockOutBeg_19 = QSSHPNET.VarToHPUnsignedNum(BlockOutBeg(18), 4, 0)
                            .BlockOutBeg_20 = QSSHPNET.VarToHPUnsignedNum(BlockOutBeg(19), 4, 0)
                            ' End values follow the same index-to-suffix mapping, with
                            ' BlockOutEnd(0) going to BlockOutEnd_1 and BlockOutEnd(19) to
                            ' BlockOutEnd_20, at width 4 like the beginning values.
                            .BlockOutEnd_1 = QSSHPNET.VarToHPUnsignedNum(BlockOutEnd(0), 4, 0)
                            .BlockOutEnd_2 = QSSHPNET.VarToHPUnsignedNum(BlockOutEnd(1), 4, 0)
                            .BlockOutEnd_3 = QSSHPNET.VarToHPUnsignedNum(BlockOutEnd(2), 4, 0)
                            .BlockOutEnd_4 = QSSHPNET.VarToHPUnsignedNum(BlockOutEnd(3), 4, 0)
                            .BlockOutEnd_5 = QSSHPNET.VarToHPUnsignedNum(BlockOutEnd(4), 4, 0)
                            .BlockOutEnd_6 = QSSHPNET.VarToHPUnsignedNum(BlockOutEnd(5), 4, 0)
                            .BlockOutEnd_7 = QSSHPNET.VarToHPUnsignedNum(BlockOutEnd(6), 4, 0)
                            .BlockOutEnd_8 = QSSHPNET.VarToHPUnsignedNum(BlockOutEnd(7), 4, 0)
                            .BlockOutEnd_9 = QSSHPNET.VarToHPUnsignedNum(BlockOutEnd(8), 4, 0)
                            .BlockOutEnd_10 = QSSHPNET.VarToHPUnsignedNum(BlockOutEnd(9), 4, 0)
                            .BlockOutEnd_11 = QSSHPNET.VarToHPUnsignedNum(BlockOutEnd(10), 4, 0)
                            .BlockOutEnd_12 = QSSHPNET.VarToHPUnsignedNum(BlockOutEnd(11), 4, 0)
                            .BlockOutEnd_13 = QSSHPNET.VarToHPUnsignedNum(BlockOutEnd(12), 4, 0)
                            .BlockOutEnd_14 = QSSHPNET.VarToHPUnsignedNum(BlockOutEnd(13), 4, 0)
                            .BlockOutEnd_15 = QSSHPNET.VarToHPUnsignedNum(BlockOutEnd(14), 4, 0)
                            .BlockOutEnd_16 = QSSHPNET.VarToHPUnsignedNum(BlockOutEnd(15), 4, 0)
                            .BlockOutEnd_17 = QSSHPNET.VarToHPUnsignedNum(BlockOutEnd(16), 4, 0)
                            .BlockOutEnd_18 = QSSHPNET.VarToHPUnsignedNum(BlockOutEnd(17), 4, 0)
                            .BlockOutEnd_19 = QSSHPNET.VarToHPUnsignedNum(BlockOutEnd(18), 4, 0)
                            .BlockOutEnd_20 = QSSHPNET.VarToHPUnsignedNum(BlockOutEnd(19), 4, 0)
                            ' Skip-week entries also use width 4 and 0, and only the first 20
                            ' entries are serialized.
                            .BlockOutSkipWeeks_1 = QSSHPNET.VarToHPUnsignedNum(BlockOutSkipWeeks(0), 4, 0)
                            .BlockOutSkipWeeks_2 = QSSHPNET.VarToHPUnsignedNum(BlockOutSkipWeeks(1), 4, 0)
                            .BlockOutSkipWeeks_3 = QSSHPNET.VarToHPUnsignedNum(BlockOutSkipWeeks(2), 4, 0)
                            .BlockOutSkipWeeks_4 = QSSHPNET.VarToHPUnsignedNum(BlockOutSkipWeeks(3), 4, 0)
                            .BlockOutSkipWeeks_5 = QSSHPNET.VarToHPUnsignedNum(BlockOutSkipWeeks(4), 4, 0)
                            .BlockOutSkipWeeks_6 = QSSHPNET.VarToHPUnsignedNum(BlockOutSkipWeeks(5), 4, 0)
                            .BlockOutSkipWeeks_7 = QSSHPNET.VarToHPUnsignedNum(BlockOutSkipWeeks(6), 4, 0)
                            .BlockOutSkipWeeks_8 = QSSHPNET.VarToHPUnsignedNum(BlockOutSkipWeeks(7), 4, 0)
                            .BlockOutSkipWeeks_9 = QSSHPNET.VarToHPUnsignedNum(BlockOutSkipWeeks(8), 4, 0)
                            .BlockOutSkipWeeks_10 = QSSHPNET.VarToHPUnsignedNum(BlockOutSkipWeeks(9), 4, 0)
                            .BlockOutSkipWeeks_11 = QSSHPNET.VarToHPUnsignedNum(BlockOutSkipWeeks(10), 4, 0)
                            .BlockOutSkipWeeks_12 = QSSHPNET.VarToHPUnsignedNum(BlockOutSkipWeeks(11), 4, 0)
                            .BlockOutSkipWeeks_13 = QSSHPNET.VarToHPUnsignedNum(BlockOutSkipWeeks(12), 4, 0)
                            .BlockOutSkipWeeks_14 = QSSHPNET.VarToHPUnsignedNum(BlockOutSkipWeeks(13), 4, 0)
                            .BlockOutSkipWeeks_15 = QSSHPNET.VarToHPUnsignedNum(BlockOutSkipWeeks(14), 4, 0)
                            .BlockOutSkipWeeks_16 = QSSHPNET.VarToHPUnsignedNum(BlockOutSkipWeeks(15), 4, 0)
                            .BlockOutSkipWeeks_17 = QSSHPNET.VarToHPUnsignedNum(BlockOutSkipWeeks(16), 4, 0)
                            .BlockOutSkipWeeks_18 = QSSHPNET.VarToHPUnsignedNum(BlockOutSkipWeeks(17), 4, 0)
                            .BlockOutSkipWeeks_19 = QSSHPNET.VarToHPUnsignedNum(BlockOutSkipWeeks(18), 4, 0)
                            .BlockOutSkipWeeks_20 = QSSHPNET.VarToHPUnsignedNum(BlockOutSkipWeeks(19), 4, 0)
                            ' AuditId is 8 characters wide here but 4 in the HP layout. With
                            ' PadRight(8), "ABC" is sent as "ABC" plus five spaces, and a Nothing
                            ' value becomes eight spaces.
                            If Not AuditId Is Nothing Then
                                .AuditId = QSSHPNET.VBStrToHPStr(AuditId.PadRight(8), 8)
                            Else
                                .AuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                            End If
                            ' AuditDate goes through a dedicated date converter that takes no
                            ' width arguments, unlike every numeric field in this branch.
                            .AuditDate = QSSHPNET.VBDateToHPUnsignedNum(AuditDate)
                            ' AuditTime is the only numeric field given width 8.
                            .AuditTime = QSSHPNET.VarToHPUnsignedNum(AuditTime, 8, 0)
                            ' The order and widths of the returned text are set by
                            ' sQDBIInt.AsString. The order of the assignments above does not
                            ' affect it, because each assignment targets a named member.
                            ReturnString = sQDBIInt.AsString
                        End With

                    Catch ex As Exception
                        ' MsgBox is modal, so the box appears and must be dismissed before the
                        ' exception reaches the caller. Its text includes the original message and
                        ' stack trace.
                        MsgBox("Error in public AsString.  Class>PERPAY" & _
                        " and structure>M_EVAL_SCHEDULE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        ' The caller receives an ApplicationException whose message embeds the
                        ' original details. The original exception object is not attached as an
                        ' inner exception, so its type survives only in the text.
                        Throw New ApplicationException("Error in public AsString.  Class>PERPAY" & _
                        " and structure>M_EVAL_SCHEDULE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try

                ' Reached for every format string other than QDBI after trimming and upper-casing.
                Case Else

                    Try
                        ' The member names match the QDBI branch, but the values are written into
                        ' sHPInt and serialized by its own AsString, so the two layouts never
                        ' share a buffer.
                        With sHPInt
                            ' Dist is padded to 2 characters here and converted with VBStrToHPStr
                            ' instead of InflateString. For example, "7" becomes "7" plus one
                            ' space, and a Nothing value becomes two spaces.
                            If Not Dist Is Nothing Then
                                .Dist = QSSHPNET.VBStrToHPStr(Dist.PadRight(2), 2)
                            Else
                                .Dist = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Not Code Is Nothing Then
                                .Code = QSSHPNET.VBStrToHPStr(Code.PadRight(6), 6)
                            Else
                                .Code = QSSHPNET.VBStrToHPStr(Space(6), 6)
                            End If
                            If Not Name Is Nothing Then
                                .Name = QSSHPNET.VBStrToHPStr(Name.PadRight(30), 30)
                            Else
                                .Name = QSSHPNET.VBStrToHPStr(Space(30), 30)
                            End If
                            If Not NameAbbr Is Nothing Then
                                .NameAbbr = QSSHPNET.VBStrToHPStr(NameAbbr.PadRight(8), 8)
                            Else
                                .NameAbbr = QSSHPNET.VBStrToHPStr(Space(8), 8)
                            End If
                            ' These eight values use the same converter and width 2 as in the QDBI
                            ' branch, so they are converted the same way in both layouts.
                            .ProbRev1 = QSSHPNET.VarToHPUnsignedNum(ProbRev1, 2, 0)
                            .ProbRev2 = QSSHPNET.VarToHPUnsignedNum(ProbRev2, 2, 0)
                            .ProbRev3 = QSSHPNET.VarToHPUnsignedNum(ProbRev3, 2, 0)
                            .ProbRev4 = QSSHPNET.VarToHPUnsignedNum(ProbRev4, 2, 0)
                            .RegRev1 = QSSHPNET.VarToHPUnsignedNum(RegRev1, 2, 0)
                            .RegRev2 = QSSHPNET.VarToHPUnsignedNum(RegRev2, 2, 0)
                            .RegRev3 = QSSHPNET.VarToHPUnsignedNum(RegRev3, 2, 0)
                            .RegRev4 = QSSHPNET.VarToHPUnsignedNum(RegRev4, 2, 0)
                            ' Block-out values use VarToCOMP with width 4 and 0 in this layout
                            ' instead of VarToHPUnsignedNum. The same 20-element minimum applies
                            ' to all three arrays, with the same exceptions if an array is short
                            ' or Nothing.
                            .BlockOutBeg_1 = QSSHPNET.VarToCOMP(BlockOutBeg(0), 4, 0)
                            .BlockOutBeg_2 = QSSHPNET.VarToCOMP(BlockOutBeg(1), 4, 0)
                            .BlockOutBeg_3 = QSSHPNET.VarToCOMP(BlockOutBeg(2), 4, 0)
                            .BlockOutBeg_4 = QSSHPNET.VarToCOMP(BlockOutBeg(3), 4, 0)
                            .BlockOutBeg_5 = QSSHPNET.VarToCOMP(BlockOutBeg(4), 4, 0)
                            .BlockOutBeg_6 = QSSHPNET.VarToCOMP(BlockOutBeg(5), 4, 0)
                            .BlockOutBeg_7 = QSSHPNET.VarToCOMP(BlockOutBeg(6), 4, 0)
                            .BlockOutBeg_8 = QSSHPNET.VarToCOMP(BlockOutBeg(7), 4, 0)
                            .BlockOutBeg_9 = QSSHPNET.VarToCOMP(BlockOutBeg(8), 4, 0)
                            .BlockOutBeg_10 = QSSHPNET.VarToCOMP(BlockOutBeg(9), 4, 0)
                            .BlockOutBeg_11 = QSSHPNET.VarToCOMP(BlockOutBeg(10), 4, 0)
                            .BlockOutBeg_12 = QSSHPNET.VarToCOMP(BlockOutBeg(11), 4, 0)
                            .BlockOutBeg_13 = QSSHPNET.VarToCOMP(BlockOutBeg(12), 4, 0)
                            .BlockOutBeg_14 = QSSHPNET.VarToCOMP(BlockOutBeg(13), 4, 0)
                            .BlockOutBeg_15 = QSSHPNET.VarToCOMP(BlockOutBeg(14), 4, 0)
                            .BlockOutBeg_16 = QSSHPNET.VarToCOMP(BlockOutBeg(15), 4, 0)
                            .BlockOutBeg_17 = QSSHPNET.VarToCOMP(BlockOutBeg(16), 4, 0)
                            .BlockOutBeg_18 = QSSHPNET.VarToCOMP(BlockOutBeg(17), 4, 0)
                            .BlockOutBeg_19 = QSSHPNET.VarToCOMP(BlockOutBeg(18), 4, 0)
                            .BlockOutBeg_20 = QSSHPNET.VarToCOMP(BlockOutBeg(19), 4, 0)
                            .BlockOutEnd_1 = QSSHPNET.VarToCOMP(BlockOutEnd(0), 4, 0)
                            .BlockOutEnd_2 = QSSHPNET.VarToCOMP(BlockOutEnd(1), 4, 0)
                            .BlockOutEnd_3 = QSSHPNET.VarToCOMP(BlockOutEnd(2), 4, 0)
                            .BlockOutEnd_4 = QSSHPNET.VarToCOMP(BlockOutEnd(3), 4, 0)
                            .BlockOutEnd_5 = QSSHPNET.VarToCOMP(BlockOutEnd(4), 4, 0)
                            .BlockOutEnd_6 = QSSHPNET.VarToCOMP(BlockOutEnd(5), 4, 0)
                            .BlockOutEnd_7 = QSSHPNET.VarToCOMP(BlockOutEnd(6), 4, 0)
                            .BlockOutEnd_8 = QSSHPNET.VarToCOMP(BlockOutEnd(7), 4, 0)
                            .BlockOutEnd_9 = QSSHPNET.VarToCOMP(BlockOutEnd(8), 4, 0)
                            .BlockOutEnd_10 = QSSHPNET.VarToCOMP(BlockOutEnd(9), 4, 0)
                            .BlockOutEnd_11 = QSSHPNET.VarToCOMP(BlockOutEnd(10), 4, 0)
                            .BlockOutEnd_12 = QSSHPNET.VarToCOMP(BlockOutEnd(11), 4, 0)
                            .BlockOutEnd_13 = QSSHPNET.VarToCOMP(BlockOutEnd(12), 4, 0)
                            .BlockOutEnd_14 = QSSHPNET.VarToCOMP(BlockOutEnd(13), 4, 0)
                            .BlockOutEnd_15 = QSSHPNET.VarToCOMP(BlockOutEnd(14), 4, 0)
                            .BlockOutEnd_16 = QSSHPNET.VarToCOMP(BlockOutEnd(15), 4, 0)
                            .BlockOutEnd_17 = QSSHPNET.VarToCOMP(BlockOutEnd(16), 4, 0)
                            .BlockOutEnd_18 = QSSHPNET.VarToCOMP(BlockOutEnd(17), 4, 0)
                            .BlockOutEnd_19 = QSSHPNET.VarToCOMP(BlockOutEnd(18), 4, 0)
                            .BlockOutEnd_20 = QSSHPNET.VarToCOMP(BlockOutEnd(19), 4, 0)
                            .BlockOutSkipWeeks_1 = QSSHPNET.VarToCOMP(BlockOutSkipWeeks(0), 4, 0)
                            .BlockOutSkipWeeks_2 = QSSHPNET.VarToCOMP(BlockOutSkipWeeks(1), 4, 0)
                            .BlockOutSkipWeeks_3 = QSSHPNET.VarToCOMP(BlockOutSkipWeeks(2), 4, 0)
                            .BlockOutSkipWeeks_4 = QSSHPNET.VarToCOMP(BlockOutSkipWeeks(3), 4, 0)
                            .BlockOutSkipWeeks_5 = QSSHPNET.VarToCOMP(BlockOutSkipWeeks(4), 4, 0)
                            .BlockOutSkipWeeks_6 = QSSHPNET.VarToCOMP(BlockOutSkipWeeks(5), 4, 0)
                            .BlockOutSkipWeeks_7 = QSSHPNET.VarToCOMP(BlockOutSkipWeeks(6), 4, 0)
                            .BlockOutSkipWeeks_8 = QSSHPNET.VarToCOMP(BlockOutSkipWeeks(7), 4, 0)
                            .BlockOutSkipWeeks_9 = QSSHPNET.VarToCOMP(BlockOutSkipWeeks(8), 4, 0)
                            .BlockOutSkipWeeks_10 = QSSHPNET.VarToCOMP(BlockOutSkipWeeks(9), 4, 0)
                            .BlockOutSkipWeeks_11 = QSSHPNET.VarToCOMP(BlockOutSkipWeeks(10), 4, 0)
                            .BlockOutSkipWeeks_12 = QSSHPNET.VarToCOMP(BlockOutSkipWeeks(11), 4, 0)
                            .BlockOutSkipWeeks_13 = QSSHPNET.VarToCOMP(BlockOutSkipWeeks(12), 4, 0)
                            .BlockOutSkipWeeks_14 = QSSHPNET.VarToCOMP(BlockOutSkipWeeks(13), 4, 0)
                            .BlockOutSkipWeeks_15 = QSSHPNET.VarToCOMP(BlockOutSkipWeeks(14), 4, 0)
                            .BlockOutSkipWeeks_16 = QSSHPNET.VarToCOMP(BlockOutSkipWeeks(15), 4, 0)
                            .BlockOutSkipWeeks_17 = QSSHPNET.VarToCOMP(BlockOutSkipWeeks(16), 4, 0)
                            .BlockOutSkipWeeks_18 = QSSHPNET.VarToCOMP(BlockOutSkipWeeks(17), 4, 0)
                            .BlockOutSkipWeeks_19 = QSSHPNET.VarToCOMP(BlockOutSkipWeeks(18), 4, 0)
                            .BlockOutSkipWeeks_20 = QSSHPNET.VarToCOMP(BlockOutSkipWeeks(19), 4, 0)
                            ' AuditId is padded to 4 characters in this layout, so "ABC" becomes
                            ' "ABC" plus one space. PadRight does not trim a longer identifier, so
                            ' its length is left to VBStrToHPStr.
                            If Not AuditId Is Nothing Then
                                .AuditId = QSSHPNET.VBStrToHPStr(AuditId.PadRight(4), 4)
                            Else
                                .AuditId = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If
                            ' The date and time converters also switch to their COMP variants
                            ' here, and AuditTime still gets width 8.
                            .AuditDate = QSSHPNET.VBDateToCOMP(AuditDate)
                            .AuditTime = QSSHPNET.VarToCOMP(AuditTime, 8, 0)
                            ' The returned text is whatever sHPInt.AsString produces from the
                            ' members just assigned.
                            ReturnString = sHPInt.AsString
                        End With
                    Catch ex As Exception
                        ' Reported the same way as in the QDBI branch: a modal message first, then
                        ' an ApplicationException carrying the same text.
                        MsgBox("Error in public AsString.  Class>PERPAY" & _
                        " and structure>M_EVAL_SCHEDULE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>PERPAY" & _
                        " and structure>M_EVAL_SCHEDULE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try

            End Select
            ' Reached only when the chosen branch finished without an exception, so ReturnString
            ' has been set by exactly one layout.
            Return ReturnString

        End Function

    End Structure


End Class
