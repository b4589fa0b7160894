' Serializes one deduction-history record, held in the D_DED_HISTORY structure nested in PERPAY,
' into fixed-layout text for the IMasterfileRetriever.AsString contract. The caller names a
' format, and the single method copies every field of the structure into one of two internal
' record buffers: sQDBIInt for the QDBI layout, or sHPInt for every other format name. Each value
' is converted with a width-specific helper, and the method then returns that buffer's own
' AsString. Both buffers are filled in the same field order. They differ in the SSN prefix,
' operator id, dates, audit time, money and percentage encodings, and PdhSsn0 is written only in
' the non-QDBI layout. Any exception during the copy is shown to the user and rethrown as an
' ApplicationException.
Imports System.Data.SqlClient
Imports LorroZo.TELTANORNetBase.QSSHPNET
Imports LorroZo.TELTANORNetBase.TELTANORNetDataBase

Partial Public Class PERPAY

    Partial Public Structure D_DED_HISTORY : Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Builds the record text for the requested format by filling one buffer field by field and
        ''' returning that buffer's AsString. The selector is trimmed and upper-cased before
        ''' matching, so " qdbi" and "QDBI " both choose the QDBI layout. Every other value,
        ''' including a misspelled or unknown name, falls through to the Case Else layout instead of
        ''' raising an error. All numeric and date encoding is delegated to the conversion helpers;
        ''' this method only decides which helper and which width arguments each field gets.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString

            AsString = ""

            ' Everything below is inside one Try, so a failure in any conversion, PadRight call or
            ' array index abandons the whole record. No partially built string is ever returned.
            Try
                ' Trim(UCase(...)) normalizes the selector: for example, " Qdbi " becomes "QDBI"
                ' and takes the first branch, while "HP" or any other text goes to Case Else.
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        ' QDBI layout. Inside the With block, each .Name assignment targets the
                        ' sQDBIInt buffer, while each Me.Name reads the source value from this
                        ' structure, so the two same-named sides must not be confused when
                        ' editing.
                        With Me.sQDBIInt
                            'Load the structure.
                            'Load the common data
                            If Me.PdhDiSsn IsNot Nothing Then
                                ' The SSN prefix is padded to three characters and then passed
                                ' through InflateString with "0" and False, not through
                                ' VBStrToHPStr. The Case Else layout stores the same field as two
                                ' characters with VBStrToHPStr, so the two formats do not agree on
                                ' this field.
                                .PdhDiSsn = LorroZo.TELTANORNetBase.QSSHPNET.InflateString(Me.PdhDiSsn.PadRight(3), 3, "0", False)
                            Else
                                ' A Nothing prefix becomes three spaces before the same
                                ' InflateString call, so the buffer field is set on both paths.
                                ' Calling PadRight on Nothing would throw instead.
                                .PdhDiSsn = LorroZo.TELTANORNetBase.QSSHPNET.InflateString(Space(3), 3, "0", False)
                            End If
                            ' PdhSsn and PdhWrNo use the unsigned converter with width arguments 9
                            ' and 8 and 0 as the last argument. The Case Else layout passes the
                            ' same arguments, plus a separate PdhSsn0 that this layout does not
                            ' write.
                            .PdhSsn = VarToHPUnsignedNum(Me.PdhSsn, 9, 0)
                            .PdhWrNo = VarToHPUnsignedNum(Me.PdhWrNo, 8, 0)
                            ' All four dates in this layout go through VBDateToHPUnsignedNum,
                            ' whereas Case Else uses VBDateToCOMP for the same four dates. A
                            ' change of date encoding therefore has to be made on all four lines
                            ' of the branch concerned.
                            .PdhDatePaid = VBDateToHPUnsignedNum(Me.PdhDatePaid)
                            .PdhDatePerStart = VBDateToHPUnsignedNum(Me.PdhDatePerStart)
                            .PdhDatePerEnd = VBDateToHPUnsignedNum(Me.PdhDatePerEnd)
                            .PdhDateChanged = VBDateToHPUnsignedNum(Me.PdhDateChanged)
                            ' Audit time is an unsigned number with arguments 8, 0 here. The other
                            ' layout passes the same 8, 0 to VarToCOMP instead.
                            .PdhAuditTime = VarToHPUnsignedNum(Me.PdhAuditTime, 8, 0)
                            ' Text fields follow one pattern throughout both layouts. A value is
                            ' PadRight-ed to the field width and handed to VBStrToHPStr with that
                            ' width, and Nothing is replaced by Space(width). The Nothing check
                            ' must come first because PadRight on Nothing would throw and abort
                            ' the record. For example, "JD" becomes "JD" followed by six spaces
                            ' for this eight-character operator id.
                            If Me.PdhOperId IsNot Nothing Then
                                .PdhOperId = VBStrToHPStr(Me.PdhOperId.PadRight(8), 8)
                            Else
                                ' With no operator id, eight spaces are sent, keeping the field at
                                ' its full width.
                                .PdhOperId = VBStrToHPStr(Space(8), 8)
                            End If

                            ' PdhSeq is two characters in both layouts.
                            If Me.PdhSeq IsNot Nothing Then
                                .PdhSeq = VBStrToHPStr(Me.PdhSeq.PadRight(2), 2)
                            Else
                                ' A Nothing sequence becomes two spaces rather than an empty
                                ' value, so later fields are not shifted.
                                .PdhSeq = VBStrToHPStr(Space(2), 2)
                            End If
                            ' PdhDedSched, PdhDedCode, PdhEmpeAmt, PdhEmprAmt, PdhSubj, PdhType,
                            ' PdhBalAmt, PdhEmpePct and PdhEmprPct are read at indexes 0 to 5 and
                            ' written to buffer fields _1 to _6. Each of these arrays must
                            ' therefore exist and hold at least six elements. A Nothing array or a
                            ' shorter one raises an exception that ends in the Catch, and elements
                            ' past index 5 are ignored.
                            If Me.PdhDedSched(0) IsNot Nothing Then
                                ' For example, a schedule of "M" is sent as "M" plus one space.
                                .PdhDedSched_1 = VBStrToHPStr(Me.PdhDedSched(0).PadRight(2), 2)
                            Else
                                .PdhDedSched_1 = VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PdhDedSched(1) IsNot Nothing Then
                                .PdhDedSched_2 = VBStrToHPStr(Me.PdhDedSched(1).PadRight(2), 2)
                            Else
                                .PdhDedSched_2 = VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PdhDedSched(2) IsNot Nothing Then
                                .PdhDedSched_3 = VBStrToHPStr(Me.PdhDedSched(2).PadRight(2), 2)
                            Else
                                .PdhDedSched_3 = VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PdhDedSched(3) IsNot Nothing Then
                                .PdhDedSched_4 = VBStrToHPStr(Me.PdhDedSched(3).PadRight(2), 2)
                            Else
                                .PdhDedSched_4 = VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PdhDedSched(4) IsNot Nothing Then
                                .PdhDedSched_5 = VBStrToHPStr(Me.PdhDedSched(4).PadRight(2), 2)
                            Else
                                .PdhDedSched_5 = VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PdhDedSched(5) IsNot Nothing Then
                                .PdhDedSched_6 = VBStrToHPStr(Me.PdhDedSched(5).PadRight(2), 2)
                            Else
                                .PdhDedSched_6 = VBStrToHPStr(Space(2), 2)
                            End If
                            'Deduction code
                            .PdhDedCode_1 = VarToHPUnsignedNum(Me.PdhDedCode(0), 4, 0)
                            ' Deduction codes use the same unsigned converter with 4, 0 in both
                            ' layouts. Only the amounts and percentages change encoding between
                            ' the two formats.
                            .PdhDedCode_2 = VarToHPUnsignedNum(Me.PdhDedCode(1), 4, 0)
                            .PdhDedCode_3 = VarToHPUnsignedNum(Me.PdhDedCode(2), 4, 0)
                            .PdhDedCode_4 = VarToHPUnsignedNum(Me.PdhDedCode(3), 4, 0)
                            .PdhDedCode_5 = VarToHPUnsignedNum(Me.PdhDedCode(4), 4, 0)
                            .PdhDedCode_6 = VarToHPUnsignedNum(Me.PdhDedCode(5), 4, 0)
                            'Employee Amount
                            .PdhEmpeAmt_1 = VarToQDBISignedNum(Me.PdhEmpeAmt(0), 5, 2)
                            ' Employee and employer amounts pass 5, 2 to VarToQDBISignedNum here.
                            ' The other layout passes the same 5, 2 to VarToCOMP3, so the two
                            ' branches stay numerically parallel.
                            .PdhEmpeAmt_2 = VarToQDBISignedNum(Me.PdhEmpeAmt(1), 5, 2)
                            .PdhEmpeAmt_3 = VarToQDBISignedNum(Me.PdhEmpeAmt(2), 5, 2)
                            .PdhEmpeAmt_4 = VarToQDBISignedNum(Me.PdhEmpeAmt(3), 5, 2)
                            .PdhEmpeAmt_5 = VarToQDBISignedNum(Me.PdhEmpeAmt(4), 5, 2)
                            .PdhEmpeAmt_6 = VarToQDBISignedNum(Me.PdhEmpeAmt(5), 5, 2)
                            'employer Amount
                            .PdhEmprAmt_1 = VarToQDBISignedNum(Me.PdhEmprAmt(0), 5, 2)
                            .PdhEmprAmt_2 = VarToQDBISignedNum(Me.PdhEmprAmt(1), 5, 2)
                            .PdhEmprAmt_3 = VarToQDBISignedNum(Me.PdhEmprAmt(2), 5, 2)
                            .PdhEmprAmt_4 = VarToQDBISignedNum(Me.PdhEmprAmt(3), 5, 2)
                            .PdhEmprAmt_5 = VarToQDBISignedNum(Me.PdhEmprAmt(4), 5, 2)
                            .PdhEmprAmt_6 = VarToQDBISignedNum(Me.PdhEmprAmt(5), 5, 2)
                            'PdhRule x 6
                            If Me.PdhRule1 IsNot Nothing Then
                                ' Each of the six rule slots pairs a two-character PdhRuleN with a
                                ' one-character PdhDecBalN and a one-character PdhFlagRfuN. These
                                ' are separate scalar fields numbered 1 to 6, not arrays, so
                                ' unlike the indexed groups they do not depend on an array
                                ' existing.
                                .PdhRule1 = VBStrToHPStr(Me.PdhRule1.PadRight(2), 2)
                            Else
                                .PdhRule1 = VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PdhDecBal1 IsNot Nothing Then
                                ' The one-character fields still use PadRight(1): "Y" stays "Y",
                                ' and Nothing becomes a single space.
                                .PdhDecBal1 = VBStrToHPStr(Me.PdhDecBal1.PadRight(1), 1)
                            Else
                                .PdhDecBal1 = VBStrToHPStr(Space(1), 1)
                            End If
                            If Me.PdhFlagRfu1 IsNot Nothing Then
                                .PdhFlagRfu1 = VBStrToHPStr(Me.PdhFlagRfu1.PadRight(1), 1)
                            Else
                                .PdhFlagRfu1 = VBStrToHPStr(Space(1), 1)
                            End If

                            ' Slots 2 through 6 repeat slot 1 with only the digit changed. A width
                            ' change to one slot has to be repeated in every slot and in the Case
                            ' Else copy of this block.
                            If Me.PdhRule2 IsNot Nothing Then
                                .PdhRule2 = VBStrToHPStr(Me.PdhRule2.PadRight(2), 2)
                            Else
                                .PdhRule2 = VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PdhDecBal2 IsNot Nothing Then
                                .PdhDecBal2 = VBStrToHPStr(Me.PdhDecBal2.PadRight(1), 1)
                            Else
                                .PdhDecBal2 = VBStrToHPStr(Space(1), 1)
                            End If
                            If Me.PdhFlagRfu2 IsNot Nothing Then
                                .PdhFlagRfu2 = VBStrToHPStr(Me.PdhFlagRfu2.PadRight(1), 1)
                            Else
                                .PdhFlagRfu2 = VBStrToHPStr(Space(1), 1)
                            End If

                            If Me.PdhRule3 IsNot Nothing Then
                                .PdhRule3 = VBStrToHPStr(Me.PdhRule3.PadRight(2), 2)
                            Else
                                .PdhRule3 = VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PdhDecBal3 IsNot Nothing Then
                                .PdhDecBal3 = VBStrToHPStr(Me.PdhDecBal3.PadRight(1), 1)
                            Else
                                .PdhDecBal3 = VBStrToHPStr(Space(1), 1)
                            End If
                            If Me.PdhFlagRfu3 IsNot Nothing Then
                                .PdhFlagRfu3 = VBStrToHPStr(Me.PdhFlagRfu3.PadRight(1), 1)
                            Else
                                .PdhFlagRfu3 = VBStrToHPStr(Space(1), 1)
                            End If

                            If Me.PdhRule4 IsNot Nothing Then
                                .PdhRule4 = VBStrToHPStr(Me.PdhRule4.PadRight(2), 2)
                            Else
                                .PdhRule4 = VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PdhDecBal4 IsNot Nothing Then
                                .PdhDecBal4 = VBStrToHPStr(Me.PdhDecBal4.PadRight(1), 1)
                            Else
                                .PdhDecBal4 = VBStrToHPStr(Space(1), 1)
                            End If
                            If Me.PdhFlagRfu4 IsNot Nothing Then
                                .PdhFlagRfu4 = VBStrToHPStr(Me.PdhFlagRfu4.PadRight(1), 1)
                            Else
                                .PdhFlagRfu4 = VBStrToHPStr(Space(1), 1)
                            End If

                            If Me.PdhRule5 IsNot Nothing Then
                                .PdhRule5 = VBStrToHPStr(Me.PdhRule5.PadRight(2), 2)
                            Else
                                .PdhRule5 = VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PdhDecBal5 IsNot Nothing Then
                                .PdhDecBal5 = VBStrToHPStr(Me.PdhDecBal5.PadRight(1), 1)
                            Else
                                .PdhDecBal5 = VBStrToHPStr(Space(1), 1)
                            End If
                            If Me.PdhFlagRfu5 IsNot Nothing Then
                                .PdhFlagRfu5 = VBStrToHPStr(Me.PdhFlagRfu5.PadRight(1), 1)
                            Else
                                .PdhFlagRfu5 = VBStrToHPStr(Space(1), 1)
                            End If

                            If Me.PdhRule6 IsNot Nothing Then
                                .PdhRule6 = VBStrToHPStr(Me.PdhRule6.PadRight(2), 2)
                            Else
                                .PdhRule6 = VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PdhDecBal6 IsNot Nothing Then
                                .PdhDecBal6 = VBStrToHPStr(Me.PdhDecBal6.PadRight(1), 1)
                            Else
                                .PdhDecBal6 = VBStrToHPStr(Space(1), 1)
                            End If
                            If Me.PdhFlagRfu6 IsNot Nothing Then
                                .PdhFlagRfu6 = VBStrToHPStr(Me.PdhFlagRfu6.PadRight(1), 1)
                            Else
                                .PdhFlagRfu6 = VBStrToHPStr(Space(1), 1)
                            End If

                            ' Subject values are unsigned with the arguments 2, 0 in both layouts.
                            .PdhSubj_1 = VarToHPUnsignedNum(Me.PdhSubj(0), 2, 0)
                            .PdhSubj_2 = VarToHPUnsignedNum(Me.PdhSubj(1), 2, 0)
                            .PdhSubj_3 = VarToHPUnsignedNum(Me.PdhSubj(2), 2, 0)
                            .PdhSubj_4 = VarToHPUnsignedNum(Me.PdhSubj(3), 2, 0)
                            .PdhSubj_5 = VarToHPUnsignedNum(Me.PdhSubj(4), 2, 0)
                            .PdhSubj_6 = VarToHPUnsignedNum(Me.PdhSubj(5), 2, 0)
                            ' Type codes are two-character text with the same Nothing-to-spaces
                            ' fallback used for the schedules.
                            If Me.PdhType(0) IsNot Nothing Then
                                .PdhType_1 = VBStrToHPStr(Me.PdhType(0).PadRight(2), 2)
                            Else
                                .PdhType_1 = VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PdhType(1) IsNot Nothing Then
                                .PdhType_2 = VBStrToHPStr(Me.PdhType(1).PadRight(2), 2)
                            Else
                                .PdhType_2 = VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PdhType(2) IsNot Nothing Then
                                .PdhType_3 = VBStrToHPStr(Me.PdhType(2).PadRight(2), 2)
                            Else
                                .PdhType_3 = VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PdhType(3) IsNot Nothing Then
                                .PdhType_4 = VBStrToHPStr(Me.PdhType(3).PadRight(2), 2)
                            Else
                                .PdhType_4 = VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PdhType(4) IsNot Nothing Then
                                .PdhType_5 = VBStrToHPStr(Me.PdhType(4).PadRight(2), 2)
                            Else
                                .PdhType_5 = VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PdhType(5) IsNot Nothing Then
                                .PdhType_6 = VBStrToHPStr(Me.PdhType(5).PadRight(2), 2)
                            Else
                                .PdhType_6 = VBStrToHPStr(Space(2), 2)
                            End If
                            ' Balance amounts use the same 5, 2 arguments as the employee and
                            ' employer amounts.
                            .PdhBalAmt_1 = VarToQDBISignedNum(Me.PdhBalAmt(0), 5, 2)
                            .PdhBalAmt_2 = VarToQDBISignedNum(Me.PdhBalAmt(1), 5, 2)
                            .PdhBalAmt_3 = VarToQDBISignedNum(Me.PdhBalAmt(2), 5, 2)
                            .PdhBalAmt_4 = VarToQDBISignedNum(Me.PdhBalAmt(3), 5, 2)
                            .PdhBalAmt_5 = VarToQDBISignedNum(Me.PdhBalAmt(4), 5, 2)
                            .PdhBalAmt_6 = VarToQDBISignedNum(Me.PdhBalAmt(5), 5, 2)
                            ' Percentages use the arguments 3, 4 instead of the 5, 2 used for
                            ' money. This split is the same in both layouts, so a percentage must
                            ' not be copied into an amount slot or the reverse.
                            .PdhEmpePct_1 = VarToQDBISignedNum(Me.PdhEmpePct(0), 3, 4)
                            .PdhEmpePct_2 = VarToQDBISignedNum(Me.PdhEmpePct(1), 3, 4)
                            .PdhEmpePct_3 = VarToQDBISignedNum(Me.PdhEmpePct(2), 3, 4)
                            .PdhEmpePct_4 = VarToQDBISignedNum(Me.PdhEmpePct(3), 3, 4)
                            .PdhEmpePct_5 = VarToQDBISignedNum(Me.PdhEmpePct(4), 3, 4)
                            .PdhEmpePct_6 = VarToQDBISignedNum(Me.PdhEmpePct(5), 3, 4)
                            .PdhEmprPct_1 = VarToQDBISignedNum(Me.PdhEmprPct(0), 3, 4)
                            .PdhEmprPct_2 = VarToQDBISignedNum(Me.PdhEmprPct(1), 3, 4)
                            .PdhEmprPct_3 = VarToQDBISignedNum(Me.PdhEmprPct(2), 3, 4)
                            .PdhEmprPct_4 = VarToQDBISignedNum(Me.PdhEmprPct(3), 3, 4)
                            .PdhEmprPct_5 = VarToQDBISignedNum(Me.PdhEmprPct(4), 3, 4)
                            .PdhEmprPct_6 = VarToQDBISignedNum(Me.PdhEmprPct(5), 3, 4)


                            ' The buffer's AsString builds the final text from the fields just
                            ' set. Returning here leaves the Select, so the Case Else block never
                            ' runs for QDBI.
                            Return .AsString

                        End With


                    ' Every selector other than QDBI uses the sHPInt layout. There is no separate
                    ' check of the format name, so an unexpected name still produces a record in
                    ' this layout.
                    Case Else    'If QDBI=False

                        ' sHPInt is filled in the same order as the QDBI block. The differences
                        ' are the SSN prefix width, the extra PdhSsn0, the date and audit-time
                        ' converters, the operator id width, and COMP-3 for amounts and
                        ' percentages.
                        With Me.sHPInt

                            'Load the structure.
                            'Load the common data
                            If Me.PdhDiSsn IsNot Nothing Then
                                ' Here the SSN prefix is two characters through VBStrToHPStr, not
                                ' three through InflateString as in the QDBI branch.
                                .PdhDiSsn = VBStrToHPStr(Me.PdhDiSsn.PadRight(2), 2)
                            Else
                                .PdhDiSsn = VBStrToHPStr(Space(2), 2)
                            End If
                            ' PdhSsn0 appears only in this layout. It is written before PdhSsn
                            ' with width argument 1.
                            .PdhSsn0 = VarToHPUnsignedNum(Me.PdhSsn0, 1, 0)
                            .PdhSsn = VarToHPUnsignedNum(Me.PdhSsn, 9, 0)
                            .PdhWrNo = VarToHPUnsignedNum(Me.PdhWrNo, 8, 0)
                            ' The four dates use VBDateToCOMP here, the counterpart of
                            ' VBDateToHPUnsignedNum in the QDBI branch.
                            .PdhDatePaid = VBDateToCOMP(Me.PdhDatePaid)
                            .PdhDatePerStart = VBDateToCOMP(Me.PdhDatePerStart)
                            .PdhDatePerEnd = VBDateToCOMP(Me.PdhDatePerEnd)
                            .PdhDateChanged = VBDateToCOMP(Me.PdhDateChanged)
                            ' Audit time uses VarToCOMP with 8, 0.
                            .PdhAuditTime = VarToCOMP(Me.PdhAuditTime, 8, 0)
                            If Me.PdhOperId IsNot Nothing Then
                                ' The operator id is four characters here, against eight in QDBI:
                                ' "JD" becomes "JD" plus two spaces. PadRight never shortens a
                                ' string, so a longer id reaches VBStrToHPStr at its full length
                                ' and the width argument alone governs what is stored.
                                .PdhOperId = VBStrToHPStr(Me.PdhOperId.PadRight(4), 4)
                            Else
                                .PdhOperId = VBStrToHPStr(Space(4), 4)
                            End If

                            If Me.PdhSeq IsNot Nothing Then
                                .PdhSeq = VBStrToHPStr(Me.PdhSeq.PadRight(2), 2)
                            Else
                                .PdhSeq = VBStrToHPStr(Space(2), 2)
                            End If
                            ' Schedule codes are handled exactly as in the QDBI branch.
                            If Me.PdhDedSched(0) IsNot Nothing Then
                                .PdhDedSched_1 = VBStrToHPStr(Me.PdhDedSched(0).PadRight(2), 2)
                            Else
                                .PdhDedSched_1 = VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PdhDedSched(1) IsNot Nothing Then
                                .PdhDedSched_2 = VBStrToHPStr(Me.PdhDedSched(1).PadRight(2), 2)
                            Else
                                .PdhDedSched_2 = VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PdhDedSched(2) IsNot Nothing Then
                                .PdhDedSched_3 = VBStrToHPStr(Me.PdhDedSched(2).PadRight(2), 2)
                            Else
                                .PdhDedSched_3 = VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PdhDedSched(3) IsNot Nothing Then
                                .PdhDedSched_4 = VBStrToHPStr(Me.PdhDedSched(3).PadRight(2), 2)
                            Else
                                .PdhDedSched_4 = VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PdhDedSched(4) IsNot Nothing Then
                                .PdhDedSched_5 = VBStrToHPStr(Me.PdhDedSched(4).PadRight(2), 2)
                            Else
                                .PdhDedSched_5 = VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PdhDedSched(5) IsNot Nothing Then
                                .PdhDedSched_6 = VBStrToHPStr(Me.PdhDedSched(5).PadRight(2), 2)
                            Else
                                .PdhDedSched_6 = VBStrToHPStr(Space(2), 2)
                            End If
                            'Deduction code
                            .PdhDedCode_1 = VarToHPUnsignedNum(Me.PdhDedCode(0), 4, 0)
                            .PdhDedCode_2 = VarToHPUnsignedNum(Me.PdhDedCode(1), 4, 0)
                            .PdhDedCode_3 = VarToHPUnsignedNum(Me.PdhDedCode(2), 4, 0)
                            .PdhDedCode_4 = VarToHPUnsignedNum(Me.PdhDedCode(3), 4, 0)
                            .PdhDedCode_5 = VarToHPUnsignedNum(Me.PdhDedCode(4), 4, 0)
                            .PdhDedCode_6 = VarToHPUnsignedNum(Me.PdhDedCode(5), 4, 0)
                            'Employee Amount.  In COMP-3 format
                            .PdhEmpeAmt_1 = VarToCOMP3(Me.PdhEmpeAmt(0), 5, 2)
                            ' Amounts are packed with VarToCOMP3 using 5, 2, the same arguments
                            ' the QDBI branch passes to VarToQDBISignedNum for these slots.
                            .PdhEmpeAmt_2 = VarToCOMP3(Me.PdhEmpeAmt(1), 5, 2)
                            .PdhEmpeAmt_3 = VarToCOMP3(Me.PdhEmpeAmt(2), 5, 2)
                            .PdhEmpeAmt_4 = VarToCOMP3(Me.PdhEmpeAmt(3), 5, 2)
                            .PdhEmpeAmt_5 = VarToCOMP3(Me.PdhEmpeAmt(4), 5, 2)
                            .PdhEmpeAmt_6 = VarToCOMP3(Me.PdhEmpeAmt(5), 5, 2)
                            'employer Amount
                            .PdhEmprAmt_1 = VarToCOMP3(Me.PdhEmprAmt(0), 5, 2)
                            .PdhEmprAmt_2 = VarToCOMP3(Me.PdhEmprAmt(1), 5, 2)
                            .PdhEmprAmt_3 = VarToCOMP3(Me.PdhEmprAmt(2), 5, 2)
                            .PdhEmprAmt_4 = VarToCOMP3(Me.PdhEmprAmt(3), 5, 2)
                            .PdhEmprAmt_5 = VarToCOMP3(Me.PdhEmprAmt(4), 5, 2)
                            .PdhEmprAmt_6 = VarToCOMP3(Me.PdhEmprAmt(5), 5, 2)

                            'PdhRule x 6
                            If Me.PdhRule1 IsNot Nothing Then
                                ' Rule, decimal-balance and flag slots are text and identical in
                                ' both layouts.
                                .PdhRule1 = VBStrToHPStr(Me.PdhRule1.PadRight(2), 2)
                            Else
                                .PdhRule1 = VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PdhDecBal1 IsNot Nothing Then
                                .PdhDecBal1 = VBStrToHPStr(Me.PdhDecBal1.PadRight(1), 1)
                            Else
                                .PdhDecBal1 = VBStrToHPStr(Space(1), 1)
                            End If
                            If Me.PdhFlagRfu1 IsNot Nothing Then
                                .PdhFlagRfu1 = VBStrToHPStr(Me.PdhFlagRfu1.PadRight(1), 1)
                            Else
                                .PdhFlagRfu1 = VBStrToHPStr(Space(1), 1)
                            End If

                            If Me.PdhRule2 IsNot Nothing Then
                                .PdhRule2 = VBStrToHPStr(Me.PdhRule2.PadRight(2), 2)
                            Else
                                .PdhRule2 = VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PdhDecBal2 IsNot Nothing Then
                                .PdhDecBal2 = VBStrToHPStr(Me.PdhDecBal2.PadRight(1), 1)
                            Else
                                .PdhDecBal2 = VBStrToHPStr(Space(1), 1)
                            End If
                            If Me.PdhFlagRfu2 IsNot Nothing Then
                                .PdhFlagRfu2 = VBStrToHPStr(Me.PdhFlagRfu2.PadRight(1), 1)
                            Else
                                .PdhFlagRfu2 = VBStrToHPStr(Space(1), 1)
                            End If

                            If Me.PdhRule3 IsNot Nothing Then
                                .PdhRule3 = VBStrToHPStr(Me.PdhRule3.PadRight(2), 2)
                            Else
                                .PdhRule3 = VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PdhDecBal3 IsNot Nothing Then
                                .PdhDecBal3 = VBStrToHPStr(Me.PdhDecBal3.PadRight(1), 1)
                            Else
                                .PdhDecBal3 = VBStrToHPStr(Space(1), 1)
                            End If
                            If Me.PdhFlagRfu3 IsNot Nothing Then
                                .PdhFlagRfu3 = VBStrToHPStr(Me.PdhFlagRfu3.PadRight(1), 1)
                            Else
                                .PdhFlagRfu3 = VBStrToHPStr(Space(1), 1)
                            End If

                            If Me.PdhRule4 IsNot Nothing Then
                                .PdhRule4 = VBStrToHPStr(Me.PdhRule4.PadRight(2), 2)
                            Else
                                .PdhRule4 = VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PdhDecBal4 IsNot Nothing Then
                                .PdhDecBal4 = VBStrToHPStr(Me.PdhDecBal4.PadRight(1), 1)
                            Else
                                .PdhDecBal4 = VBStrToHPStr(Space(1), 1)
                            End If
                            If Me.PdhFlagRfu4 IsNot Nothing Then
                                .PdhFlagRfu4 = VBStrToHPStr(Me.PdhFlagRfu4.PadRight(1), 1)
                            Else
                                .PdhFlagRfu4 = VBStrToHPStr(Space(1), 1)
                            End If

                            If Me.PdhRule5 IsNot Nothing Then
                                .PdhRule5 = VBStrToHPStr(Me.PdhRule5.PadRight(2), 2)
                            Else
                                .PdhRule5 = VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PdhDecBal5 IsNot Nothing Then
                                .PdhDecBal5 = VBStrToHPStr(Me.PdhDecBal5.PadRight(1), 1)
                            Else
                                .PdhDecBal5 = VBStrToHPStr(Space(1), 1)
                            End If
                            If Me.PdhFlagRfu5 IsNot Nothing Then
                                .PdhFlagRfu5 = VBStrToHPStr(Me.PdhFlagRfu5.PadRight(1), 1)
                            Else
                                .PdhFlagRfu5 = VBStrToHPStr(Space(1), 1)
                            End If

                            If Me.PdhRule6 IsNot Nothing Then
                                .PdhRule6 = VBStrToHPStr(Me.PdhRule6.PadRight(2), 2)
                            Else
                                .PdhRule6 = VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PdhDecBal6 IsNot Nothing Then
                                .PdhDecBal6 = VBStrToHPStr(Me.PdhDecBal6.PadRight(1), 1)
                            Else
                                .PdhDecBal6 = VBStrToHPStr(Space(1), 1)
                            End If
                            If Me.PdhFlagRfu6 IsNot Nothing Then
                                .PdhFlagRfu6 = VBStrToHPStr(Me.PdhFlagRfu6.PadRight(1), 1)
                            Else
                                .PdhFlagRfu6 = VBStrToHPStr(Space(1), 1)
                            End If

                            ' Subject values match the QDBI branch, unsigned with 2, 0.
                            .PdhSubj_1 = VarToHPUnsignedNum(Me.PdhSubj(0), 2, 0)
                            .PdhSubj_2 = VarToHPUnsignedNum(Me.PdhSubj(1), 2, 0)
                            .PdhSubj_3 = VarToHPUnsignedNum(Me.PdhSubj(2), 2, 0)
                            .PdhSubj_4 = VarToHPUnsignedNum(Me.PdhSubj(3), 2, 0)
                            .PdhSubj_5 = VarToHPUnsignedNum(Me.PdhSubj(4), 2, 0)
                            .PdhSubj_6 = VarToHPUnsignedNum(Me.PdhSubj(5), 2, 0)
                            ' Type codes match the QDBI branch, two characters with spaces for
                            ' Nothing.
                            If Me.PdhType(0) IsNot Nothing Then
                                .PdhType_1 = VBStrToHPStr(Me.PdhType(0).PadRight(2), 2)
                            Else
                                .PdhType_1 = VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PdhType(1) IsNot Nothing Then
                                .PdhType_2 = VBStrToHPStr(Me.PdhType(1).PadRight(2), 2)
                            Else
                                .PdhType_2 = VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PdhType(2) IsNot Nothing Then
                                .PdhType_3 = VBStrToHPStr(Me.PdhType(2).PadRight(2), 2)
                            Else
                                .PdhType_3 = VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PdhType(3) IsNot Nothing Then
                                .PdhType_4 = VBStrToHPStr(Me.PdhType(3).PadRight(2), 2)
                            Else
                                .PdhType_4 = VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PdhType(4) IsNot Nothing Then
                                .PdhType_5 = VBStrToHPStr(Me.PdhType(4).PadRight(2), 2)
                            Else
                                .PdhType_5 = VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.PdhType(5) IsNot Nothing Then
                                .PdhType_6 = VBStrToHPStr(Me.PdhType(5).PadRight(2), 2)
                            Else
                                .PdhType_6 = VBStrToHPStr(Space(2), 2)
                            End If
                            'In comp-3 format
                            .PdhBalAmt_1 = VarToCOMP3(Me.PdhBalAmt(0), 5, 2)
                            ' Balance amounts are packed with 5, 2 like the other money fields in
                            ' this layout.
                            .PdhBalAmt_2 = VarToCOMP3(Me.PdhBalAmt(1), 5, 2)
                            .PdhBalAmt_3 = VarToCOMP3(Me.PdhBalAmt(2), 5, 2)
                            .PdhBalAmt_4 = VarToCOMP3(Me.PdhBalAmt(3), 5, 2)
                            .PdhBalAmt_5 = VarToCOMP3(Me.PdhBalAmt(4), 5, 2)
                            .PdhBalAmt_6 = VarToCOMP3(Me.PdhBalAmt(5), 5, 2)
                            'In comp-3
                            .PdhEmpePct_1 = VarToCOMP3(Me.PdhEmpePct(0), 3, 4)
                            ' Employee percentages are packed with 3, 4, matching the QDBI
                            ' branch's arguments.
                            .PdhEmpePct_2 = VarToCOMP3(Me.PdhEmpePct(1), 3, 4)
                            .PdhEmpePct_3 = VarToCOMP3(Me.PdhEmpePct(2), 3, 4)
                            .PdhEmpePct_4 = VarToCOMP3(Me.PdhEmpePct(3), 3, 4)
                            .PdhEmpePct_5 = VarToCOMP3(Me.PdhEmpePct(4), 3, 4)
                            .PdhEmpePct_6 = VarToCOMP3(Me.PdhEmpePct(5), 3, 4)
                            'In comp-3 format
                            .PdhEmprPct_1 = VarToCOMP3(Me.PdhEmprPct(0), 3, 4)
                            ' Employer percentages use the same 3, 4 packing as the employee
                            ' percentages.
                            .PdhEmprPct_2 = VarToCOMP3(Me.PdhEmprPct(1), 3, 4)
                            .PdhEmprPct_3 = VarToCOMP3(Me.PdhEmprPct(2), 3, 4)
                            .PdhEmprPct_4 = VarToCOMP3(Me.PdhEmprPct(3), 3, 4)
                            .PdhEmprPct_5 = VarToCOMP3(Me.PdhEmprPct(4), 3, 4)
                            .PdhEmprPct_6 = VarToCOMP3(Me.PdhEmprPct(5), 3, 4)


                            ' Returns the sHPInt text. As in the QDBI branch, this line is reached
                            ' only after every field above has converted without an exception.
                            Return .AsString

                        End With
                End Select
            Catch ex As Exception
                ' Shows a modal message box naming the class and structure and carrying the
                ' original message and stack trace. The rethrow below does not happen until the
                ' box is closed.
                MsgBox("Error in public AsString.  Class>PERPAY and " & _
                    "structure>D_DED_HISTORY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                ' The same text is rethrown as an ApplicationException, so callers see that type
                ' rather than the original exception type. The original message and stack trace
                ' survive only as part of the new message.
                Throw New System.ApplicationException("Error in public AsString.  Class>PERPAY and " & _
                    "structure>D_DED_HISTORY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function

    End Structure

End Class
