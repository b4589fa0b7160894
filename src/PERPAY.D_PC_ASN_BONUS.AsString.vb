' Serializes one D_PC_ASN_BONUS record into one of two fixed-width text layouts, picked by the
' format name the caller passes. Each layout is a separate member record, sQDBIInt or sHPInt.
' Every field of the chosen record is filled in place from this structure's own fields through
' QSSHPNET conversion helpers, and that record's AsString result becomes the return value. The two
' layouts share most fields but differ in some widths, in which helper encodes numbers, dates and
' years, and in the extra fields that only the second layout carries.
Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY

    Partial Public Structure D_PC_ASN_BONUS
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Implements IMasterfileRetriever.AsString. "QDBI" selects sQDBIInt, and every other value
        ''' selects sHPInt. Text fields that are Nothing are replaced by spaces of the field width,
        ''' so a missing value still yields a full-width field rather than a null reaching the
        ''' helper.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            ' Trimming and upper-casing make the match ignore case and surrounding blanks, so "
            ' qdbi " chooses the first layout just as "QDBI" does.
            Dim c1 As String = Trim(UCase(DataFormatString))
            If c1 = "QDBI" Then
                Try
                    ' The With block writes straight into the sQDBIInt member, so after the call
                    ' it still holds this record's converted fields.
                    With sQDBIInt
                        If EobDiSsn IsNot Nothing Then
                            ' Unlike the second layout's two-character VBStrToHPStr field, this
                            ' one goes to three characters through InflateString with "0" as an
                            ' extra argument. The value is first padded to three, so "A" reaches
                            ' the helper as "A  ".
                            .EobDiSsn = CType(QSSHPNET.InflateString(EobDiSsn.PadRight(3), 3,
                                "0", False), Char())
                        Else
                            ' A Nothing value gets three spaces, the same input an all-blank value
                            ' would give.
                            .EobDiSsn = CType(QSSHPNET.InflateString(Space(3), 3, "0", False), Char())
                        End If
                        ' Numeric fields get no Nothing check. EobSsn goes to the helper as it is,
                        ' with 9 and 0 as the width arguments.
                        .EobSsn = CType(QSSHPNET.VarToHPUnsignedNum(EobSsn, 9, 0), Char())
                        If EobYear IsNot Nothing Then
                            ' The year is padded to four characters and converted with the "XXXX"
                            ' argument, while the second layout keeps only a two-character year
                            ' string.
                            .EobYear = CType(QSSHPNET.VBStrToQDBIYear(EobYear.PadRight(4), "XXXX"), Char())
                        Else
                            .EobYear = CType(QSSHPNET.VBStrToQDBIYear(Space(4), "XXXX"), Char())
                        End If
                        If EobSeqNo IsNot Nothing Then
                            ' PadRight only lengthens. "5" becomes "5 ", but a value longer than
                            ' two characters reaches the helper unshortened, so any cut to width
                            ' is left to VBStrToHPStr.
                            .EobSeqNo = CType(QSSHPNET.VBStrToHPStr(EobSeqNo.PadRight(2), 2), Char())
                        Else
                            .EobSeqNo = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        If EobDetSeqNo IsNot Nothing Then
                            .EobDetSeqNo = CType(QSSHPNET.VBStrToHPStr(EobDetSeqNo.PadRight(2), 2), Char())
                        Else
                            .EobDetSeqNo = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        ' The date goes through VBDateToHPUnsignedNum here, while the second
                        ' layout uses VBDateToCOMP for the same field.
                        .EobAuditDate = CType(QSSHPNET.VBDateToHPUnsignedNum(EobAuditDate), Char())
                        .EobAuditTime = CType(QSSHPNET.VarToHPUnsignedNum(EobAuditTime, 8, 0), Char())
                        If EobAuditId IsNot Nothing Then
                            ' The audit ID is eight characters wide in this layout and four in the
                            ' other, so the same value can fit one layout and not the other.
                            .EobAuditId = CType(QSSHPNET.VBStrToHPStr(EobAuditId.PadRight(8), 8), Char())
                        Else
                            .EobAuditId = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        If EobBonusCode IsNot Nothing Then
                            ' A code such as "AB" reaches the helper as "AB" followed by four
                            ' spaces, so the six-character field is fully filled.
                            .EobBonusCode = CType(QSSHPNET.VBStrToHPStr(EobBonusCode.PadRight(6), 6), Char())
                        Else
                            .EobBonusCode = CType(QSSHPNET.VBStrToHPStr(Space(6), 6), Char())
                        End If
                        If EobBonusType IsNot Nothing Then
                            .EobBonusType = CType(QSSHPNET.VBStrToHPStr(EobBonusType.PadRight(4), 4), Char())
                        Else
                            .EobBonusType = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                        End If
                        If EobRule IsNot Nothing Then
                            .EobRule = CType(QSSHPNET.VBStrToHPStr(EobRule.PadRight(4), 4), Char())
                        Else
                            .EobRule = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                        End If
                        If EobProrateFlag IsNot Nothing Then
                            ' The flag fields are one character each and follow the same pattern.
                            ' Nothing or an empty string both give a single space.
                            .EobProrateFlag = CType(QSSHPNET.VBStrToHPStr(EobProrateFlag.PadRight(1), 1), Char())
                        Else
                            .EobProrateFlag = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If EobUseFteFlag IsNot Nothing Then
                            .EobUseFteFlag = CType(QSSHPNET.VBStrToHPStr(EobUseFteFlag.PadRight(1), 1), Char())
                        Else
                            .EobUseFteFlag = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If EobPayrollLoadFlag IsNot Nothing Then
                            .EobPayrollLoadFlag = CType(QSSHPNET.VBStrToHPStr(EobPayrollLoadFlag.PadRight(1), 1), Char())
                        Else
                            .EobPayrollLoadFlag = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If EobDPFlag IsNot Nothing Then
                            .EobDPFlag = CType(QSSHPNET.VBStrToHPStr(EobDPFlag.PadRight(1), 1), Char())
                        Else
                            .EobDPFlag = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If EobFlagsRfu IsNot Nothing Then
                            .EobFlagsRfu = CType(QSSHPNET.VBStrToHPStr(EobFlagsRfu.PadRight(6), 6), Char())
                        Else
                            .EobFlagsRfu = CType(QSSHPNET.VBStrToHPStr(Space(6), 6), Char())
                        End If
                        If EobPayBonusCode IsNot Nothing Then
                            .EobPayBonusCode = CType(QSSHPNET.VBStrToHPStr(EobPayBonusCode.PadRight(6), 6), Char())
                        Else
                            .EobPayBonusCode = CType(QSSHPNET.VBStrToHPStr(Space(6), 6), Char())
                        End If
                        ' The numeric fields use the same width pairs as the second layout (4/0,
                        ' 3/4, 9/2), but they are encoded with VarToHPUnsignedNum and
                        ' VarToQDBISignedNum instead of VarToCOMP and VarToCOMP3.
                        .EobLevel = CType(QSSHPNET.VarToHPUnsignedNum(EobLevel, 4, 0), Char())
                        .EobPercent = CType(QSSHPNET.VarToQDBISignedNum(EobPercent, 3, 4), Char())
                        .EobAmount = CType(QSSHPNET.VarToQDBISignedNum(EobAmount, 9, 2), Char())
                        .EobProjection = CType(QSSHPNET.VarToQDBISignedNum(EobProjection, 9, 2), Char())
                        .EobPayrollAmount = CType(QSSHPNET.VarToQDBISignedNum(EobPayrollAmount, 9, 2), Char())
                        ' Returning inside the With and Try leaves the function at once. The text
                        ' comes from the record just filled, not from this structure.
                        Return sQDBIInt.AsString
                    End With
                Catch ex As Exception
                    ' MsgBox shows a modal dialog and waits for OK before the exception is raised,
                    ' so a caller with no user interface stays blocked at this point.
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>D_PC_ASN_BONUS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString,
                        MsgBoxStyle.OkOnly, Nothing)
                    ' Whatever exception was caught, the caller receives an ApplicationException.
                    ' The original message and stack trace survive only as text inside its
                    ' message.
                    Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>D_PC_ASN_BONUS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                ' Any format name other than "QDBI", including an empty one, fills the sHPInt
                ' record.
                Try
                    With sHPInt
                        If EobDiSsn IsNot Nothing Then
                            ' EobDiSsn is two characters here, converted by VBStrToHPStr with no
                            ' fill argument.
                            .EobDiSsn = CType(QSSHPNET.VBStrToHPStr(EobDiSsn.PadRight(2), 2), Char())
                        Else
                            .EobDiSsn = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        ' This layout carries EobSsn0 as a one-digit field before the nine-digit
                        ' EobSsn. The first layout has no such field.
                        .EobSsn0 = CType(QSSHPNET.VarToHPUnsignedNum(EobSsn0, 1, 0), Char())
                        .EobSsn = CType(QSSHPNET.VarToHPUnsignedNum(EobSsn, 9, 0), Char())
                        If EobYear IsNot Nothing Then
                            ' Only two characters of the year are kept. "2024" passes through
                            ' PadRight unchanged, and its length is left to the helper.
                            .EobYear = CType(QSSHPNET.VBStrToHPStr(EobYear.PadRight(2), 2), Char())
                        Else
                            .EobYear = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        If EobSeqNo IsNot Nothing Then
                            .EobSeqNo = CType(QSSHPNET.VBStrToHPStr(EobSeqNo.PadRight(2), 2), Char())
                        Else
                            .EobSeqNo = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        ' EobDistNo, EobSsn20, EobSsn2, EobYearNo and EobSeqNo2 exist only in this
                        ' layout, so their values are dropped when "QDBI" is chosen.
                        If EobDistNo IsNot Nothing Then
                            .EobDistNo = CType(QSSHPNET.VBStrToHPStr(EobDistNo.PadRight(2), 2), Char())
                        Else
                            .EobDistNo = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        ' The second key group repeats the first group's shape: a one-digit field
                        ' followed by a nine-digit one.
                        .EobSsn20 = CType(QSSHPNET.VarToHPUnsignedNum(EobSsn20, 1, 0), Char())
                        .EobSsn2 = CType(QSSHPNET.VarToHPUnsignedNum(EobSsn2, 9, 0), Char())
                        If EobYearNo IsNot Nothing Then
                            .EobYearNo = CType(QSSHPNET.VBStrToHPStr(EobYearNo.PadRight(2), 2), Char())
                        Else
                            .EobYearNo = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        If EobSeqNo2 IsNot Nothing Then
                            .EobSeqNo2 = CType(QSSHPNET.VBStrToHPStr(EobSeqNo2.PadRight(2), 2), Char())
                        Else
                            .EobSeqNo2 = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        If EobDetSeqNo IsNot Nothing Then
                            .EobDetSeqNo = CType(QSSHPNET.VBStrToHPStr(EobDetSeqNo.PadRight(2), 2), Char())
                        Else
                            .EobDetSeqNo = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        ' Date and time are encoded with VBDateToCOMP and VarToCOMP here, so the
                        ' same EobAuditDate yields different text in the two layouts.
                        .EobAuditDate = CType(QSSHPNET.VBDateToCOMP(EobAuditDate), Char())
                        .EobAuditTime = CType(QSSHPNET.VarToCOMP(EobAuditTime, 8, 0), Char())
                        If EobAuditId IsNot Nothing Then
                            ' Four characters, half the QDBI width. A six-character ID such as
                            ' "ABCDEF" passes PadRight unchanged, and its length is left to the
                            ' helper.
                            .EobAuditId = CType(QSSHPNET.VBStrToHPStr(EobAuditId.PadRight(4), 4), Char())
                        Else
                            .EobAuditId = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                        End If
                        If EobBonusCode IsNot Nothing Then
                            .EobBonusCode = CType(QSSHPNET.VBStrToHPStr(EobBonusCode.PadRight(6), 6), Char())
                        Else
                            .EobBonusCode = CType(QSSHPNET.VBStrToHPStr(Space(6), 6), Char())
                        End If
                        If EobBonusType IsNot Nothing Then
                            .EobBonusType = CType(QSSHPNET.VBStrToHPStr(EobBonusType.PadRight(4), 4), Char())
                        Else
                            .EobBonusType = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                        End If
                        If EobRule IsNot Nothing Then
                            .EobRule = CType(QSSHPNET.VBStrToHPStr(EobRule.PadRight(4), 4), Char())
                        Else
                            .EobRule = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                        End If
                        If EobProrateFlag IsNot Nothing Then
                            .EobProrateFlag = CType(QSSHPNET.VBStrToHPStr(EobProrateFlag.PadRight(1), 1), Char())
                        Else
                            .EobProrateFlag = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If EobUseFteFlag IsNot Nothing Then
                            .EobUseFteFlag = CType(QSSHPNET.VBStrToHPStr(EobUseFteFlag.PadRight(1), 1), Char())
                        Else
                            .EobUseFteFlag = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If EobPayrollLoadFlag IsNot Nothing Then
                            .EobPayrollLoadFlag = CType(QSSHPNET.VBStrToHPStr(EobPayrollLoadFlag.PadRight(1), 1), Char())
                        Else
                            .EobPayrollLoadFlag = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If EobDPFlag IsNot Nothing Then
                            .EobDPFlag = CType(QSSHPNET.VBStrToHPStr(EobDPFlag.PadRight(1), 1), Char())
                        Else
                            .EobDPFlag = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If EobFlagsRfu IsNot Nothing Then
                            .EobFlagsRfu = CType(QSSHPNET.VBStrToHPStr(EobFlagsRfu.PadRight(6), 6), Char())
                        Else
                            .EobFlagsRfu = CType(QSSHPNET.VBStrToHPStr(Space(6), 6), Char())
                        End If
                        If EobPayBonusCode IsNot Nothing Then
                            .EobPayBonusCode = CType(QSSHPNET.VBStrToHPStr(EobPayBonusCode.PadRight(6), 6), Char())
                        Else
                            .EobPayBonusCode = CType(QSSHPNET.VBStrToHPStr(Space(6), 6), Char())
                        End If
                        ' EobLevel uses VarToCOMP, and the three money-style fields plus
                        ' EobPercent use VarToCOMP3, each with the same width pair as in the QDBI
                        ' branch.
                        .EobLevel = CType(QSSHPNET.VarToCOMP(EobLevel, 4, 0), Char())
                        .EobPercent = CType(QSSHPNET.VarToCOMP3(EobPercent, 3, 4), Char())
                        .EobAmount = CType(QSSHPNET.VarToCOMP3(EobAmount, 9, 2), Char())
                        .EobProjection = CType(QSSHPNET.VarToCOMP3(EobProjection, 9, 2), Char())
                        .EobPayrollAmount = CType(QSSHPNET.VarToCOMP3(EobPayrollAmount, 9, 2), Char())
                        ' EobRfu is a fifty-character field that only this layout writes. A
                        ' Nothing value becomes fifty spaces.
                        If EobRfu IsNot Nothing Then
                            .EobRfu = CType(QSSHPNET.VBStrToHPStr(EobRfu.PadRight(50), 50), Char())
                        Else
                            .EobRfu = CType(QSSHPNET.VBStrToHPStr(Space(50), 50), Char())
                        End If
                        ' The result is the AsString of sHPInt, so its total length follows from
                        ' the widths filled above.
                        Return sHPInt.AsString
                    End With
                Catch ex As Exception
                    ' The error handling matches the first branch, so either layout shows the same
                    ' dialog text and then raises an ApplicationException.
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>D_PC_ASN_BONUS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString,
                        MsgBoxStyle.OkOnly, Nothing)
                    Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>D_PC_ASN_BONUS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function

    End Structure

End Class
