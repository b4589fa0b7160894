' Turns one payroll definition record into fixed-width text in one of two layouts, chosen by the
' caller's format string. For "QDBI" every property is converted into the sQDBIInt buffer; for any
' other value the properties go into the sHPInt buffer in COMP form, and that buffer's own
' AsString supplies the result. Both paths pad text fields to fixed widths, use blanks for
' Nothing, and run dates and counts through shared conversion helpers. They differ in field
' widths, in the extra DiNo2/YrNo2 pair the COMP layout carries, and in the date and number
' encoders. Any failure is shown in a message box and then rethrown as an ApplicationException.
Option Strict Off
Option Explicit On

Imports System
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetShared
Imports LorroZo.TELTANORNetBase.QSSHPNET

Partial Public Class PERPAY

    Partial Public Structure XPI_D_PAYROLL_DEF
        Implements TELTANORNetBase.IMasterfileRetriever

#Region "Public"

        ''' <summary>
        ''' Builds the record text from the current property values. The only state it changes is
        ''' the sQDBIInt or sHPInt member it fills, which is overwritten on each call. A
        ''' DataFormatString of Nothing or empty compares unequal to "QDBI" and so yields the COMP
        ''' layout without raising an error.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.AsString
                                                      ' POWERHOUSE vs. COMP
            Dim result As String
            ' Normalizing case and outer spaces means " qdbi " selects the QDBI layout just as
            ' "QDBI" does, while an inner space such as "Q DBI" does not.
            Dim ls_DataFormatString As String = Trim(UCase(DataFormatString))

            ' The match is exact after normalization and no other layout name is recognized, so a
            ' name such as "QDB" produces the COMP layout without any error.
            If ls_DataFormatString = "QDBI" Then      ' Return DataAbstraction formatted Powerhouse record

                Try
                    With sQDBIInt
                        If PipdDiNo IsNot Nothing Then
                            ' QDBI stores the DiNo in three positions. The value is padded to
                            ' three characters and then passed to InflateString with a "0" fill
                            ' argument, so "07" enters the helper as "07 ". The COMP branch keeps
                            ' only two positions for the same property.
                            .PipdDiNo = InflateString(PipdDiNo.PadRight(3), 3, "0", False)
                        Else
                            ' A Nothing DiNo is replaced by three spaces because calling PadRight
                            ' on Nothing would raise an exception. The helper still receives a
                            ' full-width value and the record keeps its fixed layout.
                            .PipdDiNo = InflateString(Space(3), 3, "0", False)
                        End If
                        If PipdYrNo IsNot Nothing Then
                            ' The year is widened to four characters and converted by
                            ' VBStrToQDBIYear with the "XXXX" pattern argument. COMP instead
                            ' stores the same property as plain text in two positions.
                            .PipdYrNo = VBStrToQDBIYear(PipdYrNo.PadRight(4), "XXXX")
                        Else
                            .PipdYrNo = VBStrToQDBIYear(Space(4), "XXXX")
                        End If
                        If PipdId IsNot Nothing Then
                            ' PadRight only lengthens, so "AB" becomes "AB  " before conversion. A
                            ' value longer than four characters reaches VBStrToHPStr unshortened,
                            ' with 4 passed as the target width.
                            .PipdId = VBStrToHPStr(PipdId.PadRight(4), 4)
                        Else
                            .PipdId = VBStrToHPStr(Space(4), 4)
                        End If
                        ' Month is two characters in both layouts, so a single-digit month given
                        ' as "3" enters the helper as "3 ", not "03".
                        If PipdMonth IsNot Nothing Then
                            .PipdMonth = VBStrToHPStr(PipdMonth.PadRight(2), 2)
                        Else
                            .PipdMonth = VBStrToHPStr(Space(2), 2)
                        End If
                        ' The twenty one-character flags come from PipdMiscFlag(0) through
                        ' PipdMiscFlag(19) and land in PipdMiscFlag_1 through PipdMiscFlag_20, so
                        ' each field suffix is one more than the array index. The array must
                        ' itself be set and hold at least twenty elements; otherwise indexing
                        ' raises an exception that the Catch below reports and rethrows. Each
                        ' Nothing element becomes a single space.
                        If PipdMiscFlag(0) IsNot Nothing Then
                            .PipdMiscFlag_1 = VBStrToHPStr(PipdMiscFlag(0).PadRight(1), 1)
                        Else
                            .PipdMiscFlag_1 = VBStrToHPStr(Space(1), 1)
                        End If
                        If PipdMiscFlag(1) IsNot Nothing Then
                            .PipdMiscFlag_2 = VBStrToHPStr(PipdMiscFlag(1).PadRight(1), 1)
                        Else
                            .PipdMiscFlag_2 = VBStrToHPStr(Space(1), 1)
                        End If
                        If PipdMiscFlag(2) IsNot Nothing Then
                            .PipdMiscFlag_3 = VBStrToHPStr(PipdMiscFlag(2).PadRight(1), 1)
                        Else
                            .PipdMiscFlag_3 = VBStrToHPStr(Space(1), 1)
                        End If
                        If PipdMiscFlag(3) IsNot Nothing Then
                            .PipdMiscFlag_4 = VBStrToHPStr(PipdMiscFlag(3).PadRight(1), 1)
                        Else
                            .PipdMiscFlag_4 = VBStrToHPStr(Space(1), 1)
                        End If
                        If PipdMiscFlag(4) IsNot Nothing Then
                            .PipdMiscFlag_5 = VBStrToHPStr(PipdMiscFlag(4).PadRight(1), 1)
                        Else
                            .PipdMiscFlag_5 = VBStrToHPStr(Space(1), 1)
                        End If
                        If PipdMiscFlag(5) IsNot Nothing Then
                            .PipdMiscFlag_6 = VBStrToHPStr(PipdMiscFlag(5).PadRight(1), 1)
                        Else
                            .PipdMiscFlag_6 = VBStrToHPStr(Space(1), 1)
                        End If
                        If PipdMiscFlag(6) IsNot Nothing Then
                            .PipdMiscFlag_7 = VBStrToHPStr(PipdMiscFlag(6).PadRight(1), 1)
                        Else
                            .PipdMiscFlag_7 = VBStrToHPStr(Space(1), 1)
                        End If
                        If PipdMiscFlag(7) IsNot Nothing Then
                            .PipdMiscFlag_8 = VBStrToHPStr(PipdMiscFlag(7).PadRight(1), 1)
                        Else
                            .PipdMiscFlag_8 = VBStrToHPStr(Space(1), 1)
                        End If
                        If PipdMiscFlag(8) IsNot Nothing Then
                            .PipdMiscFlag_9 = VBStrToHPStr(PipdMiscFlag(8).PadRight(1), 1)
                        Else
                            .PipdMiscFlag_9 = VBStrToHPStr(Space(1), 1)
                        End If
                        If PipdMiscFlag(9) IsNot Nothing Then
                            .PipdMiscFlag_10 = VBStrToHPStr(PipdMiscFlag(9).PadRight(1), 1)
                        Else
                            .PipdMiscFlag_10 = VBStrToHPStr(Space(1), 1)
                        End If
                        If PipdMiscFlag(10) IsNot Nothing Then
                            .PipdMiscFlag_11 = VBStrToHPStr(PipdMiscFlag(10).PadRight(1), 1)
                        Else
                            .PipdMiscFlag_11 = VBStrToHPStr(Space(1), 1)
                        End If
                        If PipdMiscFlag(11) IsNot Nothing Then
                            .PipdMiscFlag_12 = VBStrToHPStr(PipdMiscFlag(11).PadRight(1), 1)
                        Else
                            .PipdMiscFlag_12 = VBStrToHPStr(Space(1), 1)
                        End If
                        If PipdMiscFlag(12) IsNot Nothing Then
                            .PipdMiscFlag_13 = VBStrToHPStr(PipdMiscFlag(12).PadRight(1), 1)
                        Else
                            .PipdMiscFlag_13 = VBStrToHPStr(Space(1), 1)
                        End If
                        If PipdMiscFlag(13) IsNot Nothing Then
                            .PipdMiscFlag_14 = VBStrToHPStr(PipdMiscFlag(13).PadRight(1), 1)
                        Else
                            .PipdMiscFlag_14 = VBStrToHPStr(Space(1), 1)
                        End If
                        If PipdMiscFlag(14) IsNot Nothing Then
                            .PipdMiscFlag_15 = VBStrToHPStr(PipdMiscFlag(14).PadRight(1), 1)
                        Else
                            .PipdMiscFlag_15 = VBStrToHPStr(Space(1), 1)
                        End If
                        If PipdMiscFlag(15) IsNot Nothing Then
                            .PipdMiscFlag_16 = VBStrToHPStr(PipdMiscFlag(15).PadRight(1), 1)
                        Else
                            .PipdMiscFlag_16 = VBStrToHPStr(Space(1), 1)
                        End If
                        If PipdMiscFlag(16) IsNot Nothing Then
                            .PipdMiscFlag_17 = VBStrToHPStr(PipdMiscFlag(16).PadRight(1), 1)
                        Else
                            .PipdMiscFlag_17 = VBStrToHPStr(Space(1), 1)
                        End If
                        If PipdMiscFlag(17) IsNot Nothing Then
                            .PipdMiscFlag_18 = VBStrToHPStr(PipdMiscFlag(17).PadRight(1), 1)
                        Else
                            .PipdMiscFlag_18 = VBStrToHPStr(Space(1), 1)
                        End If
                        If PipdMiscFlag(18) IsNot Nothing Then
                            .PipdMiscFlag_19 = VBStrToHPStr(PipdMiscFlag(18).PadRight(1), 1)
                        Else
                            .PipdMiscFlag_19 = VBStrToHPStr(Space(1), 1)
                        End If
                        If PipdMiscFlag(19) IsNot Nothing Then
                            .PipdMiscFlag_20 = VBStrToHPStr(PipdMiscFlag(19).PadRight(1), 1)
                        Else
                            .PipdMiscFlag_20 = VBStrToHPStr(Space(1), 1)
                        End If
                        ' Dates have no Nothing check here; the raw property values go straight to
                        ' VBDateToHPUnsignedNum, which decides how an unset date is encoded. The
                        ' COMP branch uses VBDateToCOMP for the same four dates.
                        .PipdDatePaid = VBDateToHPUnsignedNum(PipdDatePaid)
                        .PipdDateLoaded = VBDateToHPUnsignedNum(PipdDateLoaded)
                        .PipdDateLastProof = VBDateToHPUnsignedNum(PipdDateLastProof)
                        ' The proof count is encoded with arguments 4 and 0 and the audit time
                        ' below with 8 and 0. The COMP branch passes the same pairs to VarToCOMP,
                        ' so the two layouts treat these numbers alike apart from the encoder.
                        .PipdProofCount = VarToHPUnsignedNum(PipdProofCount, 4, 0)
                        .PipdAuditDate = VBDateToHPUnsignedNum(PipdAuditDate)
                        .PipdAuditTime = VarToHPUnsignedNum(PipdAuditTime, 8, 0)
                        If PipdAuditId IsNot Nothing Then
                            ' The audit id takes eight positions in QDBI but only four in COMP.
                            ' For example, "ABCDEFGH" is padded for eight here but reaches the
                            ' COMP helper with 4 as its width.
                            .PipdAuditId = VBStrToHPStr(PipdAuditId.PadRight(8), 8)
                        Else
                            .PipdAuditId = VBStrToHPStr(Space(8), 8)
                        End If

                        ' The text is read from the buffer's own AsString only after every field
                        ' has been written. Because the buffer is a member of this structure, each
                        ' call replaces whatever the previous call left there.
                        result = sQDBIInt.AsString
                    End With

                Catch ex As Exception
                    ' MsgBox shows the failure text in a dialog and waits for it to be dismissed
                    ' before the exception is raised, so an interactive caller is held until then.
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>XPI_D_PAYROLL_DEF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    ' Wrapping gives callers one exception type to catch, whether the cause was a
                    ' missing flag array, a short array or a failing conversion helper. The
                    ' original message and stack trace survive only as text inside the new
                    ' Message.
                    Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>XPI_D_PAYROLL_DEF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            Else                                    ' Return COMP-encoded iDOMS formatted Powerhouse record

                Try
                    ' The COMP path fills sHPInt from the same properties as the QDBI path, plus
                    ' the DiNo2 and YrNo2 pair, which the QDBI layout does not carry.
                    With sHPInt
                        If PipdDiNo IsNot Nothing Then
                            ' DiNo is stored here as plain two-character text with no
                            ' InflateString step, so "7" enters the helper as "7 ".
                            .PipdDiNo = VBStrToHPStr(PipdDiNo.PadRight(2), 2)
                        Else
                            .PipdDiNo = VBStrToHPStr(Space(2), 2)
                        End If
                        If PipdYrNo IsNot Nothing Then
                            ' YrNo is likewise two plain characters, without the VBStrToQDBIYear
                            ' conversion the QDBI branch applies.
                            .PipdYrNo = VBStrToHPStr(PipdYrNo.PadRight(2), 2)
                        Else
                            .PipdYrNo = VBStrToHPStr(Space(2), 2)
                        End If
                        ' DiNo2 and YrNo2 follow the same blank-on-Nothing rule as the other text
                        ' fields and are each two positions wide.
                        If PipdDiNo2 IsNot Nothing Then
                            .PipdDiNo2 = VBStrToHPStr(PipdDiNo2.PadRight(2), 2)
                        Else
                            .PipdDiNo2 = VBStrToHPStr(Space(2), 2)
                        End If
                        If PipdYrNo2 IsNot Nothing Then
                            .PipdYrNo2 = VBStrToHPStr(PipdYrNo2.PadRight(2), 2)
                        Else
                            .PipdYrNo2 = VBStrToHPStr(Space(2), 2)
                        End If
                        If PipdId IsNot Nothing Then
                            .PipdId = VBStrToHPStr(PipdId.PadRight(4), 4)
                        Else
                            .PipdId = VBStrToHPStr(Space(4), 4)
                        End If
                        If PipdMonth IsNot Nothing Then
                            .PipdMonth = VBStrToHPStr(PipdMonth.PadRight(2), 2)
                        Else
                            .PipdMonth = VBStrToHPStr(Space(2), 2)
                        End If
                        ' Flag handling matches the QDBI branch: one position each, the same
                        ' index-to-suffix offset, and the same need for a set array of at least
                        ' twenty elements.
                        If PipdMiscFlag(0) IsNot Nothing Then
                            .PipdMiscFlag_1 = VBStrToHPStr(PipdMiscFlag(0).PadRight(1), 1)
                        Else
                            .PipdMiscFlag_1 = VBStrToHPStr(Space(1), 1)
                        End If
                        If PipdMiscFlag(1) IsNot Nothing Then
                            .PipdMiscFlag_2 = VBStrToHPStr(PipdMiscFlag(1).PadRight(1), 1)
                        Else
                            .PipdMiscFlag_2 = VBStrToHPStr(Space(1), 1)
                        End If
                        If PipdMiscFlag(2) IsNot Nothing Then
                            .PipdMiscFlag_3 = VBStrToHPStr(PipdMiscFlag(2).PadRight(1), 1)
                        Else
                            .PipdMiscFlag_3 = VBStrToHPStr(Space(1), 1)
                        End If
                        If PipdMiscFlag(3) IsNot Nothing Then
                            .PipdMiscFlag_4 = VBStrToHPStr(PipdMiscFlag(3).PadRight(1), 1)
                        Else
                            .PipdMiscFlag_4 = VBStrToHPStr(Space(1), 1)
                        End If
                        If PipdMiscFlag(4) IsNot Nothing Then
                            .PipdMiscFlag_5 = VBStrToHPStr(PipdMiscFlag(4).PadRight(1), 1)
                        Else
                            .PipdMiscFlag_5 = VBStrToHPStr(Space(1), 1)
                        End If
                        If PipdMiscFlag(5) IsNot Nothing Then
                            .PipdMiscFlag_6 = VBStrToHPStr(PipdMiscFlag(5).PadRight(1), 1)
                        Else
                            .PipdMiscFlag_6 = VBStrToHPStr(Space(1), 1)
                        End If
                        If PipdMiscFlag(6) IsNot Nothing Then
                            .PipdMiscFlag_7 = VBStrToHPStr(PipdMiscFlag(6).PadRight(1), 1)
                        Else
                            .PipdMiscFlag_7 = VBStrToHPStr(Space(1), 1)
                        End If
                        If PipdMiscFlag(7) IsNot Nothing Then
                            .PipdMiscFlag_8 = VBStrToHPStr(PipdMiscFlag(7).PadRight(1), 1)
                        Else
                            .PipdMiscFlag_8 = VBStrToHPStr(Space(1), 1)
                        End If
                        If PipdMiscFlag(8) IsNot Nothing Then
                            .PipdMiscFlag_9 = VBStrToHPStr(PipdMiscFlag(8).PadRight(1), 1)
                        Else
                            .PipdMiscFlag_9 = VBStrToHPStr(Space(1), 1)
                        End If
                        If PipdMiscFlag(9) IsNot Nothing Then
                            .PipdMiscFlag_10 = VBStrToHPStr(PipdMiscFlag(9).PadRight(1), 1)
                        Else
                            .PipdMiscFlag_10 = VBStrToHPStr(Space(1), 1)
                        End If
                        If PipdMiscFlag(10) IsNot Nothing Then
                            .PipdMiscFlag_11 = VBStrToHPStr(PipdMiscFlag(10).PadRight(1), 1)
                        Else
                            .PipdMiscFlag_11 = VBStrToHPStr(Space(1), 1)
                        End If
                        If PipdMiscFlag(11) IsNot Nothing Then
                            .PipdMiscFlag_12 = VBStrToHPStr(PipdMiscFlag(11).PadRight(1), 1)
                        Else
                            .PipdMiscFlag_12 = VBStrToHPStr(Space(1), 1)
                        End If
                        If PipdMiscFlag(12) IsNot Nothing Then
                            .PipdMiscFlag_13 = VBStrToHPStr(PipdMiscFlag(12).PadRight(1), 1)
                        Else
                            .PipdMiscFlag_13 = VBStrToHPStr(Space(1), 1)
                        End If
                        If PipdMiscFlag(13) IsNot Nothing Then
                            .PipdMiscFlag_14 = VBStrToHPStr(PipdMiscFlag(13).PadRight(1), 1)
                        Else
                            .PipdMiscFlag_14 = VBStrToHPStr(Space(1), 1)
                        End If
                        If PipdMiscFlag(14) IsNot Nothing Then
                            .PipdMiscFlag_15 = VBStrToHPStr(PipdMiscFlag(14).PadRight(1), 1)
                        Else
                            .PipdMiscFlag_15 = VBStrToHPStr(Space(1), 1)
                        End If
                        If PipdMiscFlag(15) IsNot Nothing Then
                            .PipdMiscFlag_16 = VBStrToHPStr(PipdMiscFlag(15).PadRight(1), 1)
                        Else
                            .PipdMiscFlag_16 = VBStrToHPStr(Space(1), 1)
                        End If
                        If PipdMiscFlag(16) IsNot Nothing Then
                            .PipdMiscFlag_17 = VBStrToHPStr(PipdMiscFlag(16).PadRight(1), 1)
                        Else
                            .PipdMiscFlag_17 = VBStrToHPStr(Space(1), 1)
                        End If
                        If PipdMiscFlag(17) IsNot Nothing Then
                            .PipdMiscFlag_18 = VBStrToHPStr(PipdMiscFlag(17).PadRight(1), 1)
                        Else
                            .PipdMiscFlag_18 = VBStrToHPStr(Space(1), 1)
                        End If
                        If PipdMiscFlag(18) IsNot Nothing Then
                            .PipdMiscFlag_19 = VBStrToHPStr(PipdMiscFlag(18).PadRight(1), 1)
                        Else
                            .PipdMiscFlag_19 = VBStrToHPStr(Space(1), 1)
                        End If
                        If PipdMiscFlag(19) IsNot Nothing Then
                            .PipdMiscFlag_20 = VBStrToHPStr(PipdMiscFlag(19).PadRight(1), 1)
                        Else
                            .PipdMiscFlag_20 = VBStrToHPStr(Space(1), 1)
                        End If
                        ' Here the four dates go through VBDateToCOMP and the two counts through
                        ' VarToCOMP instead of the unsigned-number helpers. For these six fields
                        ' this encoder is the only difference between the branches.
                        .PipdDatePaid = VBDateToCOMP(PipdDatePaid)
                        .PipdDateLoaded = VBDateToCOMP(PipdDateLoaded)
                        .PipdDateLastProof = VBDateToCOMP(PipdDateLastProof)
                        .PipdProofCount = VarToCOMP(PipdProofCount, 4, 0)
                        .PipdAuditDate = VBDateToCOMP(PipdAuditDate)
                        .PipdAuditTime = VarToCOMP(PipdAuditTime, 8, 0)
                        If PipdAuditId IsNot Nothing Then
                            ' Only four positions are kept for the audit id in this layout,
                            ' against eight in QDBI.
                            .PipdAuditId = VBStrToHPStr(PipdAuditId.PadRight(4), 4)
                        Else
                            .PipdAuditId = VBStrToHPStr(Space(4), 4)
                        End If

                        ' result comes from sHPInt, and sQDBIInt is not touched on this path.
                        result = sHPInt.AsString
                    End With

                Catch ex As Exception
                    ' The reporting matches the QDBI branch word for word, so the embedded stack
                    ' trace is what shows a failure came from this path.
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>XPI_D_PAYROLL_DEF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>XPI_D_PAYROLL_DEF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try


            End If

            ' result is always assigned when execution reaches here, because both catch
            ' blocks raise an exception and never fall through to this line.
            Return result

        End Function

#End Region

#Region "Friend"

#End Region

    End Structure

End Class
