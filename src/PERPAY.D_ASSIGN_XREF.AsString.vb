Option Strict Off
Option Explicit On

Imports System
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetBase.QSSHPNET

Partial Public Class PERPAY

	Partial Public Structure D_ASSIGN_XREF
        Implements TELTANORNetBase.IMasterfileRetriever

		'System items

        ''' <summary>
        ''' Builds one fixed-width record from this value. Text columns come to 121 characters in
        ''' the QDBI layout (3 + 8 + 2 + 10 × (8 + 2) + 8) and 116 in the HP layout (2 + 8 + 2 + 10
        ''' × (8 + 2) + 4). The audit date and time are added after these.
        ''' </summary>
        Public Function AsString(DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
			' Left unset here; one of the two Try blocks fills it from the chosen buffer's
			' AsString, and the function returns it after End Select.
			Dim sStr As String
            ' Only "QDBI" after trimming and upper-casing picks the QDBI layout, so " qdbi "
            ' matches too. Any other value, including an empty one, falls to the HP layout below.
            Select Case Trim(UCase(DataFormatString))
                ' A Nothing argument never equals "QDBI" in this comparison, so it also takes Case
                ' Else. The match is exact after trimming and upper-casing, so values such as
                ' "QDB" or "QDBI2" take the HP layout as well.
                Case "QDBI"
                    ' The Try covers every field conversion and the final buffer read. A failure
                    ' in InflateString, VBStrToHPStr or either date and time converter reaches the
                    ' single Catch for this layout.
                    Try
                        ' Only sQDBIInt is written in this branch. sHPInt keeps whatever it held
                        ' before, and the HP branch likewise leaves sQDBIInt alone.
                        With sQDBIInt
                            ' Each text column follows one pattern. A set value is padded right to
                            ' the column width, and a Nothing value is replaced by that many
                            ' spaces, so the helper gets at least the column width. For example,
                            ' "7" becomes "7" plus two spaces.
                            If Not PatAxDist Is Nothing Then
                                ' In the QDBI layout the distribution code is 3 wide and goes
                                ' through InflateString rather than VBStrToHPStr. The HP branch
                                ' writes it 2 wide, so this block cannot be copied between
                                ' branches.
                                .PatAxDist = InflateString(PatAxDist.PadRight(3), 3, "0", False)
                            Else
                                ' A Nothing distribution code hands InflateString the same three
                                ' spaces that "" would give after PadRight(3), so Nothing and an
                                ' empty string produce the same column.
                                .PatAxDist = InflateString(Space(3), 3, "0", False)
                            End If
                            ' Example: "AB12" becomes "AB12" followed by four spaces, eight
                            ' characters in all, before conversion.
                            If Not PatAxCode Is Nothing Then
                                ' PadRight only lengthens. A code longer than 8 characters reaches
                                ' VBStrToHPStr at full length, and the pad width must stay equal
                                ' to the width argument.
                                .PatAxCode = VBStrToHPStr(PatAxCode.PadRight(8), 8)
                            Else
                                ' "".PadRight(8) equals Space(8), so Nothing and an empty code
                                ' reach VBStrToHPStr identically.
                                .PatAxCode = VBStrToHPStr(Space(8), 8)
                            End If
                            ' The type column is 2 wide in both layouts, so this block and its HP
                            ' twin use the same widths.
                            If Not PatAxType Is Nothing Then
                                ' "A" becomes "A" plus one space. A three-character type is not
                                ' shortened here and reaches VBStrToHPStr whole.
                                .PatAxType = VBStrToHPStr(PatAxType.PadRight(2), 2)
                            Else
                                .PatAxType = VBStrToHPStr(Space(2), 2)
                            End If
                            ' The ten requirement pairs use the same widths in both layouts: 8 for
                            ' the requirement and 2 for its type.
                            If Not PatAxReq1 Is Nothing Then
                                ' Each requirement and its type are tested separately. A set
                                ' requirement with a Nothing type still gets a blank 2-wide type
                                ' column, and the reverse also holds.
                                .PatAxReq1 = VBStrToHPStr(PatAxReq1.PadRight(8), 8)
                            Else
                                ' Every buffer field is assigned on every call, in either branch
                                ' of its If. No requirement value from an earlier call can survive
                                ' in sQDBIInt.
                                .PatAxReq1 = VBStrToHPStr(Space(8), 8)
                            End If
                            ' The type of pair 1 is checked against PatAxReqType1 only. Whether
                            ' PatAxReq1 was set has no effect on it.
                            If Not PatAxReqType1 Is Nothing Then
                                .PatAxReqType1 = VBStrToHPStr(PatAxReqType1.PadRight(2), 2)
                            Else
                                .PatAxReqType1 = VBStrToHPStr(Space(2), 2)
                            End If
                            ' Pairs 2 to 10 repeat the pair 1 logic with only the field number
                            ' changed. Adding a pair means two new blocks here and two in the HP
                            ' branch.
                            If Not PatAxReq2 Is Nothing Then
                                .PatAxReq2 = VBStrToHPStr(PatAxReq2.PadRight(8), 8)
                            Else
                                .PatAxReq2 = VBStrToHPStr(Space(8), 8)
                            End If
                            ' Example for pair 2: PatAxReqType2 = "Z" gives "Z" plus one space.
                            ' Nothing gives two spaces.
                            If Not PatAxReqType2 Is Nothing Then
                                .PatAxReqType2 = VBStrToHPStr(PatAxReqType2.PadRight(2), 2)
                            Else
                                .PatAxReqType2 = VBStrToHPStr(Space(2), 2)
                            End If
                            ' Pair 3 follows the same pad-or-space rule at 8 and 2 characters.
                            If Not PatAxReq3 Is Nothing Then
                                .PatAxReq3 = VBStrToHPStr(PatAxReq3.PadRight(8), 8)
                            Else
                                .PatAxReq3 = VBStrToHPStr(Space(8), 8)
                            End If
                            If Not PatAxReqType3 Is Nothing Then
                                .PatAxReqType3 = VBStrToHPStr(PatAxReqType3.PadRight(2), 2)
                            Else
                                .PatAxReqType3 = VBStrToHPStr(Space(2), 2)
                            End If
                            ' Pair 4 follows the same pattern. Each pair adds exactly 10
                            ' characters of text input, 8 then 2.
                            If Not PatAxReq4 Is Nothing Then
                                .PatAxReq4 = VBStrToHPStr(PatAxReq4.PadRight(8), 8)
                            Else
                                .PatAxReq4 = VBStrToHPStr(Space(8), 8)
                            End If
                            If Not PatAxReqType4 Is Nothing Then
                                .PatAxReqType4 = VBStrToHPStr(PatAxReqType4.PadRight(2), 2)
                            Else
                                .PatAxReqType4 = VBStrToHPStr(Space(2), 2)
                            End If
                            ' Example for pair 5: PatAxReq5 = "X9" and PatAxReqType5 = Nothing
                            ' give "X9" plus six spaces, then two spaces.
                            If Not PatAxReq5 Is Nothing Then
                                .PatAxReq5 = VBStrToHPStr(PatAxReq5.PadRight(8), 8)
                            Else
                                .PatAxReq5 = VBStrToHPStr(Space(8), 8)
                            End If
                            If Not PatAxReqType5 Is Nothing Then
                                .PatAxReqType5 = VBStrToHPStr(PatAxReqType5.PadRight(2), 2)
                            Else
                                .PatAxReqType5 = VBStrToHPStr(Space(2), 2)
                            End If
                            ' Pairs 6 to 9 use the same widths. Only the field names change from
                            ' block to block.
                            If Not PatAxReq6 Is Nothing Then
                                .PatAxReq6 = VBStrToHPStr(PatAxReq6.PadRight(8), 8)
                            Else
                                .PatAxReq6 = VBStrToHPStr(Space(8), 8)
                            End If
                            If Not PatAxReqType6 Is Nothing Then
                                .PatAxReqType6 = VBStrToHPStr(PatAxReqType6.PadRight(2), 2)
                            Else
                                .PatAxReqType6 = VBStrToHPStr(Space(2), 2)
                            End If
                            ' Pair 7: an empty requirement string is not Nothing, yet it still
                            ' ends up as eight spaces through PadRight.
                            If Not PatAxReq7 Is Nothing Then
                                .PatAxReq7 = VBStrToHPStr(PatAxReq7.PadRight(8), 8)
                            Else
                                .PatAxReq7 = VBStrToHPStr(Space(8), 8)
                            End If
                            If Not PatAxReqType7 Is Nothing Then
                                .PatAxReqType7 = VBStrToHPStr(PatAxReqType7.PadRight(2), 2)
                            Else
                                .PatAxReqType7 = VBStrToHPStr(Space(2), 2)
                            End If
                            ' Pair 8 follows the same pattern as the pairs above.
                            If Not PatAxReq8 Is Nothing Then
                                .PatAxReq8 = VBStrToHPStr(PatAxReq8.PadRight(8), 8)
                            Else
                                .PatAxReq8 = VBStrToHPStr(Space(8), 8)
                            End If
                            If Not PatAxReqType8 Is Nothing Then
                                .PatAxReqType8 = VBStrToHPStr(PatAxReqType8.PadRight(2), 2)
                            Else
                                .PatAxReqType8 = VBStrToHPStr(Space(2), 2)
                            End If
                            ' Pair 9 follows the same pattern as the pairs above.
                            If Not PatAxReq9 Is Nothing Then
                                .PatAxReq9 = VBStrToHPStr(PatAxReq9.PadRight(8), 8)
                            Else
                                .PatAxReq9 = VBStrToHPStr(Space(8), 8)
                            End If
                            If Not PatAxReqType9 Is Nothing Then
                                .PatAxReqType9 = VBStrToHPStr(PatAxReqType9.PadRight(2), 2)
                            Else
                                .PatAxReqType9 = VBStrToHPStr(Space(2), 2)
                            End If
                            ' The tenth pair is the last. The ten pairs supply 10 × (8 + 2) = 100
                            ' of the 121 QDBI text characters.
                            If Not PatAxReq10 Is Nothing Then
                                .PatAxReq10 = VBStrToHPStr(PatAxReq10.PadRight(8), 8)
                            Else
                                .PatAxReq10 = VBStrToHPStr(Space(8), 8)
                            End If
                            If Not PatAxReqType10 Is Nothing Then
                                .PatAxReqType10 = VBStrToHPStr(PatAxReqType10.PadRight(2), 2)
                            Else
                                ' With no tenth type set, the final 2 characters of the pair block
                                ' are spaces.
                                .PatAxReqType10 = VBStrToHPStr(Space(2), 2)
                            End If
                            If Not PatAxAuditId Is Nothing Then
                                ' The audit id is 8 wide here but 4 wide in the HP layout.
                                .PatAxAuditId = VBStrToHPStr(PatAxAuditId.PadRight(8), 8)
                            Else
                                ' A missing audit id still fills all eight characters with spaces.
                                .PatAxAuditId = VBStrToHPStr(Space(8), 8)
                            End If
                            ' The QDBI layout stores date and time as unsigned numbers, while the
                            ' HP layout uses COMP conversions for the same two fields.
                            .PatAxAuditDate = VBDateToHPUnsignedNum(PatAxAuditDate)
                            ' Date and time skip the Nothing checks used for the text columns and
                            ' go straight to the converters. Any problem with their values
                            ' surfaces as an exception in the Catch below.
                            .PatAxAuditTime = VarToHPUnsignedNum(PatAxAuditTime, 8, 0)

                            ' The buffer is read right after it is filled. The column order in the
                            ' result comes from the buffer's own AsString, not from the order of
                            ' these assignments.
                            sStr = sQDBIInt.AsString 'Convert the structure to a string
                        End With
                    Catch ex As Exception
                        ' MsgBox shows a modal box, so the call does not return or rethrow until
                        ' the user closes it.
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>D_ASSIGN_XREF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        ' The new exception keeps only the original message and stack trace as
                        ' text. Callers see an ApplicationException, not the original exception
                        ' type.
                        Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>D_ASSIGN_XREF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
                ' The HP layout, used for every format name other than QDBI.
                Case Else
                    ' This branch has the same structure as the QDBI branch. Only the target
                    ' buffer, two column widths and the date and time converters differ.
                    Try
                        ' Only sHPInt is written here, so a QDBI buffer filled by an earlier call
                        ' is left as it was.
                        With sHPInt
                            ' The distribution code goes through VBStrToHPStr here, not
                            ' InflateString, so "7" becomes "7" plus one space with no fill
                            ' character supplied.
                            If Not PatAxDist Is Nothing Then
                                ' The distribution code is 2 wide in this layout, against 3 in
                                ' QDBI.
                                .PatAxDist = VBStrToHPStr(PatAxDist.PadRight(2), 2)
                            Else
                                ' Two spaces, matching the 2-wide distribution column of this
                                ' layout.
                                .PatAxDist = VBStrToHPStr(Space(2), 2)
                            End If
                            ' From the code column through the tenth pair, widths and helpers
                            ' match the QDBI branch. That gives 8 + 2 + 100 = 110 of the 116 HP
                            ' text characters.
                            If Not PatAxCode Is Nothing Then
                                .PatAxCode = VBStrToHPStr(PatAxCode.PadRight(8), 8)
                            Else
                                .PatAxCode = VBStrToHPStr(Space(8), 8)
                            End If
                            If Not PatAxType Is Nothing Then
                                ' Same 2-wide type column as in QDBI, so a type value produces the
                                ' same padded text in both layouts.
                                .PatAxType = VBStrToHPStr(PatAxType.PadRight(2), 2)
                            Else
                                .PatAxType = VBStrToHPStr(Space(2), 2)
                            End If
                            If Not PatAxReq1 Is Nothing Then
                                .PatAxReq1 = VBStrToHPStr(PatAxReq1.PadRight(8), 8)
                            Else
                                ' Every field is assigned on every call, so no value from an
                                ' earlier HP call carries over in sHPInt.
                                .PatAxReq1 = VBStrToHPStr(Space(8), 8)
                            End If
                            If Not PatAxReqType1 Is Nothing Then
                                .PatAxReqType1 = VBStrToHPStr(PatAxReqType1.PadRight(2), 2)
                            Else
                                .PatAxReqType1 = VBStrToHPStr(Space(2), 2)
                            End If
                            ' Pairs 2 to 10 repeat pair 1 with only the number changed. Edits to
                            ' one pair's width must be made to all ten, and in both branches, to
                            ' keep the layouts aligned.
                            If Not PatAxReq2 Is Nothing Then
                                .PatAxReq2 = VBStrToHPStr(PatAxReq2.PadRight(8), 8)
                            Else
                                .PatAxReq2 = VBStrToHPStr(Space(8), 8)
                            End If
                            If Not PatAxReqType2 Is Nothing Then
                                .PatAxReqType2 = VBStrToHPStr(PatAxReqType2.PadRight(2), 2)
                            Else
                                .PatAxReqType2 = VBStrToHPStr(Space(2), 2)
                            End If
                            If Not PatAxReq3 Is Nothing Then
                                .PatAxReq3 = VBStrToHPStr(PatAxReq3.PadRight(8), 8)
                            Else
                                .PatAxReq3 = VBStrToHPStr(Space(8), 8)
                            End If
                            If Not PatAxReqType3 Is Nothing Then
                                .PatAxReqType3 = VBStrToHPStr(PatAxReqType3.PadRight(2), 2)
                            Else
                                .PatAxReqType3 = VBStrToHPStr(Space(2), 2)
                            End If
                            ' Example for pair 4: PatAxReq4 = "R4" gives "R4" plus six spaces.
                            If Not PatAxReq4 Is Nothing Then
                                .PatAxReq4 = VBStrToHPStr(PatAxReq4.PadRight(8), 8)
                            Else
                                .PatAxReq4 = VBStrToHPStr(Space(8), 8)
                            End If
                            If Not PatAxReqType4 Is Nothing Then
                                .PatAxReqType4 = VBStrToHPStr(PatAxReqType4.PadRight(2), 2)
                            Else
                                .PatAxReqType4 = VBStrToHPStr(Space(2), 2)
                            End If
                            If Not PatAxReq5 Is Nothing Then
                                .PatAxReq5 = VBStrToHPStr(PatAxReq5.PadRight(8), 8)
                            Else
                                .PatAxReq5 = VBStrToHPStr(Space(8), 8)
                            End If
                            If Not PatAxReqType5 Is Nothing Then
                                .PatAxReqType5 = VBStrToHPStr(PatAxReqType5.PadRight(2), 2)
                            Else
                                .PatAxReqType5 = VBStrToHPStr(Space(2), 2)
                            End If
                            ' Pairs 6 to 9 follow the same pad-or-space rule at 8 and 2
                            ' characters.
                            If Not PatAxReq6 Is Nothing Then
                                .PatAxReq6 = VBStrToHPStr(PatAxReq6.PadRight(8), 8)
                            Else
                                .PatAxReq6 = VBStrToHPStr(Space(8), 8)
                            End If
                            If Not PatAxReqType6 Is Nothing Then
                                .PatAxReqType6 = VBStrToHPStr(PatAxReqType6.PadRight(2), 2)
                            Else
                                .PatAxReqType6 = VBStrToHPStr(Space(2), 2)
                            End If
                            If Not PatAxReq7 Is Nothing Then
                                .PatAxReq7 = VBStrToHPStr(PatAxReq7.PadRight(8), 8)
                            Else
                                .PatAxReq7 = VBStrToHPStr(Space(8), 8)
                            End If
                            If Not PatAxReqType7 Is Nothing Then
                                .PatAxReqType7 = VBStrToHPStr(PatAxReqType7.PadRight(2), 2)
                            Else
                                .PatAxReqType7 = VBStrToHPStr(Space(2), 2)
                            End If
                            If Not PatAxReq8 Is Nothing Then
                                .PatAxReq8 = VBStrToHPStr(PatAxReq8.PadRight(8), 8)
                            Else
                                .PatAxReq8 = VBStrToHPStr(Space(8), 8)
                            End If
                            If Not PatAxReqType8 Is Nothing Then
                                .PatAxReqType8 = VBStrToHPStr(PatAxReqType8.PadRight(2), 2)
                            Else
                                .PatAxReqType8 = VBStrToHPStr(Space(2), 2)
                            End If
                            If Not PatAxReq9 Is Nothing Then
                                .PatAxReq9 = VBStrToHPStr(PatAxReq9.PadRight(8), 8)
                            Else
                                .PatAxReq9 = VBStrToHPStr(Space(8), 8)
                            End If
                            If Not PatAxReqType9 Is Nothing Then
                                .PatAxReqType9 = VBStrToHPStr(PatAxReqType9.PadRight(2), 2)
                            Else
                                .PatAxReqType9 = VBStrToHPStr(Space(2), 2)
                            End If
                            ' The tenth and final pair, closing the 100-character pair block.
                            If Not PatAxReq10 Is Nothing Then
                                .PatAxReq10 = VBStrToHPStr(PatAxReq10.PadRight(8), 8)
                            Else
                                .PatAxReq10 = VBStrToHPStr(Space(8), 8)
                            End If
                            If Not PatAxReqType10 Is Nothing Then
                                .PatAxReqType10 = VBStrToHPStr(PatAxReqType10.PadRight(2), 2)
                            Else
                                ' With no tenth type set, the last two pair characters are spaces.
                                .PatAxReqType10 = VBStrToHPStr(Space(2), 2)
                            End If
                            If Not PatAxAuditId Is Nothing Then
                                ' The audit id is cut to a 4-wide column in this layout, where
                                ' QDBI uses 8.
                                .PatAxAuditId = VBStrToHPStr(PatAxAuditId.PadRight(4), 4)
                            Else
                                ' A Nothing audit id becomes four spaces. An id longer than four
                                ' characters is not shortened by PadRight and reaches VBStrToHPStr
                                ' at full length.
                                .PatAxAuditId = VBStrToHPStr(Space(4), 4)
                            End If
                            ' COMP conversions differ from the unsigned numeric ones in the QDBI
                            ' branch, so the two layouts do not share date and time bytes.
                            .PatAxAuditDate = VBDateToCOMP(PatAxAuditDate)
                            ' The time is passed with the same 8 and 0 arguments that the QDBI
                            ' branch gives VarToHPUnsignedNum, but through a different converter.
                            .PatAxAuditTime = VarToCOMP(PatAxAuditTime, 8, 0)

                            ' sHPInt.AsString decides the column order for this layout, as
                            ' sQDBIInt.AsString does for QDBI.
                            sStr = sHPInt.AsString 'Convert the structure to a string
                        End With
                    Catch ex As Exception
                        ' Handling matches the QDBI Catch: the modal box appears first, and the
                        ' rethrow happens only after the user closes it.
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>D_ASSIGN_XREF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        ' The new exception is created here with no InnerException set. Its own
                        ' stack trace begins in this method, so the original failure's trace
                        ' survives only inside the message text.
                        Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>D_ASSIGN_XREF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
            End Select
            ' sStr is assigned only inside the Try blocks. Every failure path rethrows, so this
            ' line runs only after one branch has filled it.
            Return sStr
        End Function 'AsString
    End Structure 'D_ASSIGN_XREF
End Class
