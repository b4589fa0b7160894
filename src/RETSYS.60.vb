' Turns the values held in an M_RCA_PSEUDOCODE structure into one fixed-width record string, in
' one of two layouts chosen by a format name. AsString copies each field into a staging structure
' and then returns that structure's own AsString: sQDBIInt is used for the "QDBI" layout and
' sHPInt for every other name. Text is converted with VBStrToHPStr, and the audit date and time go
' through numeric helpers. Text fields left as Nothing are written as spaces of the field's width,
' so every slot is still filled. The two layouts differ in the width of the audit id, the encoding
' of the audit date and time, and whether MrpRfu is written.
Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase

Partial Public Class RETSYS

    Partial Public Structure M_RCA_PSEUDOCODE
        Implements TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Implements the masterfile retriever contract by filling a staging structure field by
        ''' field, then serializing it. Both staging structures are overwritten on every call, so
        ''' the result reflects only the current field values. On any exception the caller sees a
        ''' message box first, then an ApplicationException. The method never returns a partial
        ''' string.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.AsString
            ' Holds the normalized format name that selects the layout. For example, " qdbi "
            ' becomes "QDBI".
            Dim aDataFormatString As String
            Dim mRetValue As String
            ' Upper-casing and trimming make the layout choice insensitive to case and surrounding
            ' blanks. A Nothing or empty argument never equals "QDBI", so it selects the second
            ' layout.
            aDataFormatString = Trim(UCase(DataFormatString))

            ' Only this exact normalized name selects the QDBI layout. Any other value, including
            ' unknown or misspelled names, falls through to the sHPInt layout without an error.
            If aDataFormatString = "QDBI" Then

                ' Wraps the whole fill-and-serialize step so that a failure in any single field
                ' conversion is reported with the same message as the rest.
                Try

                    ' Every assignment in this block writes into sQDBIInt. The order of the
                    ' assignments does not affect the result, because each one targets its own
                    ' field and none reads another.
                    With sQDBIInt
                        ' Each text field follows the same rule. A value is right-padded to the
                        ' field width before conversion, and Nothing becomes that many spaces.
                        ' PadRight never shortens a string, so a longer value reaches VBStrToHPStr
                        ' at its full length. For example, MrpSeqNo "7" becomes "7 " for its
                        ' 2-character slot.
                        If MrpPseudoCode IsNot Nothing Then
                            .MrpPseudoCode = VBStrToHPStr(MrpPseudoCode.PadRight(6), 6)
                        Else
                            .MrpPseudoCode = VBStrToHPStr(Space(6), 6)
                        End If
                        If MrpSeqNo IsNot Nothing Then
                            .MrpSeqNo = VBStrToHPStr(MrpSeqNo.PadRight(2), 2)
                        Else
                            .MrpSeqNo = VBStrToHPStr(Space(2), 2)
                        End If
                        ' MrpRs is read by index 0 through 4 into the numbered slots 1 through 5.
                        ' The array itself must exist and hold at least five elements. Otherwise
                        ' the indexing throws, and the Catch below reports it.
                        If MrpRs(0) IsNot Nothing Then
                            .MrpRs_1 = VBStrToHPStr(MrpRs(0).PadRight(2), 2)
                        Else
                            .MrpRs_1 = VBStrToHPStr(Space(2), 2)
                        End If
                        If MrpRs(1) IsNot Nothing Then
                            .MrpRs_2 = VBStrToHPStr(MrpRs(1).PadRight(2), 2)
                        Else
                            .MrpRs_2 = VBStrToHPStr(Space(2), 2)
                        End If
                        If MrpRs(2) IsNot Nothing Then
                            .MrpRs_3 = VBStrToHPStr(MrpRs(2).PadRight(2), 2)
                        Else
                            .MrpRs_3 = VBStrToHPStr(Space(2), 2)
                        End If
                        If MrpRs(3) IsNot Nothing Then
                            .MrpRs_4 = VBStrToHPStr(MrpRs(3).PadRight(2), 2)
                        Else
                            .MrpRs_4 = VBStrToHPStr(Space(2), 2)
                        End If
                        If MrpRs(4) IsNot Nothing Then
                            .MrpRs_5 = VBStrToHPStr(MrpRs(4).PadRight(2), 2)
                        Else
                            .MrpRs_5 = VBStrToHPStr(Space(2), 2)
                        End If
                        If MrpAc IsNot Nothing Then
                            .MrpAc = VBStrToHPStr(MrpAc.PadRight(2), 2)
                        Else
                            .MrpAc = VBStrToHPStr(Space(2), 2)
                        End If
                        If MrpPc IsNot Nothing Then
                            .MrpPc = VBStrToHPStr(MrpPc.PadRight(2), 2)
                        Else
                            .MrpPc = VBStrToHPStr(Space(2), 2)
                        End If
                        If MrpCc IsNot Nothing Then
                            .MrpCc = VBStrToHPStr(MrpCc.PadRight(2), 2)
                        Else
                            .MrpCc = VBStrToHPStr(Space(2), 2)
                        End If
                        If MrpListType IsNot Nothing Then
                            .MrpListType = VBStrToHPStr(MrpListType.PadRight(2), 2)
                        Else
                            .MrpListType = VBStrToHPStr(Space(2), 2)
                        End If
                        ' MrpPayType fills twenty 4-character slots from indexes 0 through 19,
                        ' with slot n taking index n-1. The array therefore needs at least twenty
                        ' elements. A Nothing element yields four spaces, while a missing element
                        ' raises an exception.
                        If MrpPayType(0) IsNot Nothing Then
                            .MrpPayType_1 = VBStrToHPStr(MrpPayType(0).PadRight(4), 4)
                        Else
                            .MrpPayType_1 = VBStrToHPStr(Space(4), 4)
                        End If
                        If MrpPayType(1) IsNot Nothing Then
                            .MrpPayType_2 = VBStrToHPStr(MrpPayType(1).PadRight(4), 4)
                        Else
                            .MrpPayType_2 = VBStrToHPStr(Space(4), 4)
                        End If
                        If MrpPayType(2) IsNot Nothing Then
                            .MrpPayType_3 = VBStrToHPStr(MrpPayType(2).PadRight(4), 4)
                        Else
                            .MrpPayType_3 = VBStrToHPStr(Space(4), 4)
                        End If
                        If MrpPayType(3) IsNot Nothing Then
                            .MrpPayType_4 = VBStrToHPStr(MrpPayType(3).PadRight(4), 4)
                        Else
                            .MrpPayType_4 = VBStrToHPStr(Space(4), 4)
                        End If
                        If MrpPayType(4) IsNot Nothing Then
                            .MrpPayType_5 = VBStrToHPStr(MrpPayType(4).PadRight(4), 4)
                        Else
                            .MrpPayType_5 = VBStrToHPStr(Space(4), 4)
                        End If
                        If MrpPayType(5) IsNot Nothing Then
                            .MrpPayType_6 = VBStrToHPStr(MrpPayType(5).PadRight(4), 4)
                        Else
                            .MrpPayType_6 = VBStrToHPStr(Space(4), 4)
                        End If
                        If MrpPayType(6) IsNot Nothing Then
                            .MrpPayType_7 = VBStrToHPStr(MrpPayType(6).PadRight(4), 4)
                        Else
                            .MrpPayType_7 = VBStrToHPStr(Space(4), 4)
                        End If
                        If MrpPayType(7) IsNot Nothing Then
                            .MrpPayType_8 = VBStrToHPStr(MrpPayType(7).PadRight(4), 4)
                        Else
                            .MrpPayType_8 = VBStrToHPStr(Space(4), 4)
                        End If
                        If MrpPayType(8) IsNot Nothing Then
                            .MrpPayType_9 = VBStrToHPStr(MrpPayType(8).PadRight(4), 4)
                        Else
                            .MrpPayType_9 = VBStrToHPStr(Space(4), 4)
                        End If
                        If MrpPayType(9) IsNot Nothing Then
                            .MrpPayType_10 = VBStrToHPStr(MrpPayType(9).PadRight(4), 4)
                        Else
                            .MrpPayType_10 = VBStrToHPStr(Space(4), 4)
                        End If
                        If MrpPayType(10) IsNot Nothing Then
                            .MrpPayType_11 = VBStrToHPStr(MrpPayType(10).PadRight(4), 4)
                        Else
                            .MrpPayType_11 = VBStrToHPStr(Space(4), 4)
                        End If
                        If MrpPayType(11) IsNot Nothing Then
                            .MrpPayType_12 = VBStrToHPStr(MrpPayType(11).PadRight(4), 4)
                        Else
                            .MrpPayType_12 = VBStrToHPStr(Space(4), 4)
                        End If
                        If MrpPayType(12) IsNot Nothing Then
                            .MrpPayType_13 = VBStrToHPStr(MrpPayType(12).PadRight(4), 4)
                        Else
                            .MrpPayType_13 = VBStrToHPStr(Space(4), 4)
                        End If
                        If MrpPayType(13) IsNot Nothing Then
                            .MrpPayType_14 = VBStrToHPStr(MrpPayType(13).PadRight(4), 4)
                        Else
                            .MrpPayType_14 = VBStrToHPStr(Space(4), 4)
                        End If
                        If MrpPayType(14) IsNot Nothing Then
                            .MrpPayType_15 = VBStrToHPStr(MrpPayType(14).PadRight(4), 4)
                        Else
                            .MrpPayType_15 = VBStrToHPStr(Space(4), 4)
                        End If
                        If MrpPayType(15) IsNot Nothing Then
                            .MrpPayType_16 = VBStrToHPStr(MrpPayType(15).PadRight(4), 4)
                        Else
                            .MrpPayType_16 = VBStrToHPStr(Space(4), 4)
                        End If
                        If MrpPayType(16) IsNot Nothing Then
                            .MrpPayType_17 = VBStrToHPStr(MrpPayType(16).PadRight(4), 4)
                        Else
                            .MrpPayType_17 = VBStrToHPStr(Space(4), 4)
                        End If
                        If MrpPayType(17) IsNot Nothing Then
                            .MrpPayType_18 = VBStrToHPStr(MrpPayType(17).PadRight(4), 4)
                        Else
                            .MrpPayType_18 = VBStrToHPStr(Space(4), 4)
                        End If
                        If MrpPayType(18) IsNot Nothing Then
                            .MrpPayType_19 = VBStrToHPStr(MrpPayType(18).PadRight(4), 4)
                        Else
                            .MrpPayType_19 = VBStrToHPStr(Space(4), 4)
                        End If
                        If MrpPayType(19) IsNot Nothing Then
                            .MrpPayType_20 = VBStrToHPStr(MrpPayType(19).PadRight(4), 4)
                        Else
                            .MrpPayType_20 = VBStrToHPStr(Space(4), 4)
                        End If
                        ' In this layout the audit id is 8 characters wide. For example, "AB12" is
                        ' padded to "AB12" followed by four spaces. The sHPInt layout gives the
                        ' same field only 4 characters.
                        If MrpAuditId IsNot Nothing Then
                            .MrpAuditId = VBStrToHPStr(MrpAuditId.PadRight(8), 8)
                        Else
                            .MrpAuditId = VBStrToHPStr(Space(8), 8)
                        End If
                        ' The audit date is written as an unsigned numeric value in this layout,
                        ' not as text. The second layout uses VBDateToCOMP instead, so the same
                        ' date is encoded differently in each record.
                        .MrpAuditDate = VBDateToHPUnsignedNum(MrpAuditDate)
                        ' The audit time is converted with arguments 8 and 0, the same values the
                        ' other layout passes to VarToCOMP. Because Option Strict is off,
                        ' MrpAuditTime reaches the helper without an explicit conversion here.
                        .MrpAuditTime = VarToHPUnsignedNum(MrpAuditTime, 8, 0)
                    End With
                    ' The record text is produced by sQDBIInt from the values just assigned. No
                    ' MrpRfu value is set in this layout.
                    mRetValue = sQDBIInt.AsString

                Catch ex As Exception
                    ' The message box blocks until it is dismissed, so the exception below is
                    ' raised only after the user closes it.
                    MsgBox("Error in public AsString.  Class>RETSYS and structure>M_RCA_PSEUDOCODE.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    ' The new exception carries only the text of the original message and stack
                    ' trace. The original exception object is not attached, so callers cannot
                    ' inspect its type.
                    Throw New ApplicationException("Error in public AsString.  Class>RETSYS and structure>M_RCA_PSEUDOCODE.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else

                ' This branch handles every format name except "QDBI", as described above.
                Try

                    ' The fields from MrpPseudoCode through MrpPayType follow the same widths and
                    ' Nothing-to-spaces rule as the QDBI block. They are written here into sHPInt.
                    With sHPInt
                        If MrpPseudoCode IsNot Nothing Then
                            .MrpPseudoCode = VBStrToHPStr(MrpPseudoCode.PadRight(6), 6)
                        Else
                            .MrpPseudoCode = VBStrToHPStr(Space(6), 6)
                        End If
                        If MrpSeqNo IsNot Nothing Then
                            .MrpSeqNo = VBStrToHPStr(MrpSeqNo.PadRight(2), 2)
                        Else
                            .MrpSeqNo = VBStrToHPStr(Space(2), 2)
                        End If
                        If MrpRs(0) IsNot Nothing Then
                            .MrpRs_1 = VBStrToHPStr(MrpRs(0).PadRight(2), 2)
                        Else
                            .MrpRs_1 = VBStrToHPStr(Space(2), 2)
                        End If
                        If MrpRs(1) IsNot Nothing Then
                            .MrpRs_2 = VBStrToHPStr(MrpRs(1).PadRight(2), 2)
                        Else
                            .MrpRs_2 = VBStrToHPStr(Space(2), 2)
                        End If
                        If MrpRs(2) IsNot Nothing Then
                            .MrpRs_3 = VBStrToHPStr(MrpRs(2).PadRight(2), 2)
                        Else
                            .MrpRs_3 = VBStrToHPStr(Space(2), 2)
                        End If
                        If MrpRs(3) IsNot Nothing Then
                            .MrpRs_4 = VBStrToHPStr(MrpRs(3).PadRight(2), 2)
                        Else
                            .MrpRs_4 = VBStrToHPStr(Space(2), 2)
                        End If
                        If MrpRs(4) IsNot Nothing Then
                            .MrpRs_5 = VBStrToHPStr(MrpRs(4).PadRight(2), 2)
                        Else
                            .MrpRs_5 = VBStrToHPStr(Space(2), 2)
                        End If
                        If MrpAc IsNot Nothing Then
                            .MrpAc = VBStrToHPStr(MrpAc.PadRight(2), 2)
                        Else
                            .MrpAc = VBStrToHPStr(Space(2), 2)
                        End If
                        If MrpPc IsNot Nothing Then
                            .MrpPc = VBStrToHPStr(MrpPc.PadRight(2), 2)
                        Else
                            .MrpPc = VBStrToHPStr(Space(2), 2)
                        End If
                        If MrpCc IsNot Nothing Then
                            .MrpCc = VBStrToHPStr(MrpCc.PadRight(2), 2)
                        Else
                            .MrpCc = VBStrToHPStr(Space(2), 2)
                        End If
                        If MrpListType IsNot Nothing Then
                            .MrpListType = VBStrToHPStr(MrpListType.PadRight(2), 2)
                        Else
                            .MrpListType = VBStrToHPStr(Space(2), 2)
                        End If
                        If MrpPayType(0) IsNot Nothing Then
                            .MrpPayType_1 = VBStrToHPStr(MrpPayType(0).PadRight(4), 4)
                        Else
                            .MrpPayType_1 = VBStrToHPStr(Space(4), 4)
                        End If
                        If MrpPayType(1) IsNot Nothing Then
                            .MrpPayType_2 = VBStrToHPStr(MrpPayType(1).PadRight(4), 4)
                        Else
                            .MrpPayType_2 = VBStrToHPStr(Space(4), 4)
                        End If
                        If MrpPayType(2) IsNot Nothing Then
                            .MrpPayType_3 = VBStrToHPStr(MrpPayType(2).PadRight(4), 4)
                        Else
                            .MrpPayType_3 = VBStrToHPStr(Space(4), 4)
                        End If
                        If MrpPayType(3) IsNot Nothing Then
                            .MrpPayType_4 = VBStrToHPStr(MrpPayType(3).PadRight(4), 4)
                        Else
                            .MrpPayType_4 = VBStrToHPStr(Space(4), 4)
                        End If
                        If MrpPayType(4) IsNot Nothing Then
                            .MrpPayType_5 = VBStrToHPStr(MrpPayType(4).PadRight(4), 4)
                        Else
                            .MrpPayType_5 = VBStrToHPStr(Space(4), 4)
                        End If
                        If MrpPayType(5) IsNot Nothing Then
                            .MrpPayType_6 = VBStrToHPStr(MrpPayType(5).PadRight(4), 4)
                        Else
                            .MrpPayType_6 = VBStrToHPStr(Space(4), 4)
                        End If
                        If MrpPayType(6) IsNot Nothing Then
                            .MrpPayType_7 = VBStrToHPStr(MrpPayType(6).PadRight(4), 4)
                        Else
                            .MrpPayType_7 = VBStrToHPStr(Space(4), 4)
                        End If
                        If MrpPayType(7) IsNot Nothing Then
                            .MrpPayType_8 = VBStrToHPStr(MrpPayType(7).PadRight(4), 4)
                        Else
                            .MrpPayType_8 = VBStrToHPStr(Space(4), 4)
                        End If
                        If MrpPayType(8) IsNot Nothing Then
                            .MrpPayType_9 = VBStrToHPStr(MrpPayType(8).PadRight(4), 4)
                        Else
                            .MrpPayType_9 = VBStrToHPStr(Space(4), 4)
                        End If
                        If MrpPayType(9) IsNot Nothing Then
                            .MrpPayType_10 = VBStrToHPStr(MrpPayType(9).PadRight(4), 4)
                        Else
                            .MrpPayType_10 = VBStrToHPStr(Space(4), 4)
                        End If
                        If MrpPayType(10) IsNot Nothing Then
                            .MrpPayType_11 = VBStrToHPStr(MrpPayType(10).PadRight(4), 4)
                        Else
                            .MrpPayType_11 = VBStrToHPStr(Space(4), 4)
                        End If
                        If MrpPayType(11) IsNot Nothing Then
                            .MrpPayType_12 = VBStrToHPStr(MrpPayType(11).PadRight(4), 4)
                        Else
                            .MrpPayType_12 = VBStrToHPStr(Space(4), 4)
                        End If
                        If MrpPayType(12) IsNot Nothing Then
                            .MrpPayType_13 = VBStrToHPStr(MrpPayType(12).PadRight(4), 4)
                        Else
                            .MrpPayType_13 = VBStrToHPStr(Space(4), 4)
                        End If
                        If MrpPayType(13) IsNot Nothing Then
                            .MrpPayType_14 = VBStrToHPStr(MrpPayType(13).PadRight(4), 4)
                        Else
                            .MrpPayType_14 = VBStrToHPStr(Space(4), 4)
                        End If
                        If MrpPayType(14) IsNot Nothing Then
                            .MrpPayType_15 = VBStrToHPStr(MrpPayType(14).PadRight(4), 4)
                        Else
                            .MrpPayType_15 = VBStrToHPStr(Space(4), 4)
                        End If
                        If MrpPayType(15) IsNot Nothing Then
                            .MrpPayType_16 = VBStrToHPStr(MrpPayType(15).PadRight(4), 4)
                        Else
                            .MrpPayType_16 = VBStrToHPStr(Space(4), 4)
                        End If
                        If MrpPayType(16) IsNot Nothing Then
                            .MrpPayType_17 = VBStrToHPStr(MrpPayType(16).PadRight(4), 4)
                        Else
                            .MrpPayType_17 = VBStrToHPStr(Space(4), 4)
                        End If
                        If MrpPayType(17) IsNot Nothing Then
                            .MrpPayType_18 = VBStrToHPStr(MrpPayType(17).PadRight(4), 4)
                        Else
                            .MrpPayType_18 = VBStrToHPStr(Space(4), 4)
                        End If
                        If MrpPayType(18) IsNot Nothing Then
                            .MrpPayType_19 = VBStrToHPStr(MrpPayType(18).PadRight(4), 4)
                        Else
                            .MrpPayType_19 = VBStrToHPStr(Space(4), 4)
                        End If
                        If MrpPayType(19) IsNot Nothing Then
                            .MrpPayType_20 = VBStrToHPStr(MrpPayType(19).PadRight(4), 4)
                        Else
                            .MrpPayType_20 = VBStrToHPStr(Space(4), 4)
                        End If
                        ' Here the audit id is only 4 characters wide, half its width in the QDBI
                        ' layout. A value such as "AB12" fits exactly, and "AB" becomes "AB"
                        ' followed by two spaces.
                        If MrpAuditId IsNot Nothing Then
                            .MrpAuditId = VBStrToHPStr(MrpAuditId.PadRight(4), 4)
                        Else
                            .MrpAuditId = VBStrToHPStr(Space(4), 4)
                        End If
                        ' The audit date is converted with VBDateToCOMP, which differs from the
                        ' unsigned-number conversion used for the QDBI record.
                        .MrpAuditDate = VBDateToCOMP(MrpAuditDate)
                        ' The audit time is converted with the same 8 and 0 arguments as in the
                        ' QDBI branch, but through VarToCOMP.
                        .MrpAuditTime = VarToCOMP(MrpAuditTime, 8, 0)
                        ' MrpRfu exists only in this layout. It is a 36-character field, so
                        ' Nothing writes 36 spaces and a short value is space-padded to 36.
                        If MrpRfu IsNot Nothing Then
                            .MrpRfu = VBStrToHPStr(MrpRfu.PadRight(36), 36)
                        Else
                            .MrpRfu = VBStrToHPStr(Space(36), 36)
                        End If
                    End With
                    ' The record text here comes from sHPInt. It differs from the QDBI output in
                    ' the audit id width, the date and time encoding, and the trailing MrpRfu
                    ' field.
                    mRetValue = sHPInt.AsString

                Catch ex As Exception
                    ' The message box appears before the exception, as in the QDBI branch, so a
                    ' non-interactive caller will block here until someone dismisses it.
                    MsgBox("Error in public AsString.  Class>RETSYS and structure>M_RCA_PSEUDOCODE.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    ' The rethrown exception uses the same text format as the QDBI branch, so
                    ' callers cannot tell from the message which layout failed.
                    Throw New ApplicationException("Error in public AsString.  Class>RETSYS and structure>M_RCA_PSEUDOCODE.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
            ' This line is reached only when the selected branch completed without an exception.
            ' mRetValue therefore always holds the serialized record at this point.
            AsString = mRetValue
        End Function

    End Structure

End Class
