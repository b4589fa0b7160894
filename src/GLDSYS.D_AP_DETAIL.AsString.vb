' Builds one fixed-width text record from this structure's Apdt field values, in a layout chosen
' by the caller's format string. Each field is brought to its layout width, converted by a
' QSSHPNET helper, cast to a Char array and stored in a matching member of sQDBIInt for the "QDBI"
' layout or of sHPInt for any other format. That member's own AsString then produces the returned
' text. The two layouts share most fields but differ in several widths and numeric conversions,
' and only the other layout carries ApdtDist, ApdtYear, ApdtType, ApdtDiNo, ApdtYrNo, ApdtViDi and
' ApdtRfu.
Imports LorroZo.TELTANORNetBase

Partial Public Class GLDSYS

    Partial Public Structure D_AP_DETAIL
        Implements IMasterfileRetriever

        ''' <summary>
        ''' Fulfils IMasterfileRetriever.AsString. It reads the structure's Apdt fields and
        ''' overwrites the members of sQDBIInt or sHPInt as a side effect, so the chosen member
        ''' holds the last serialized values after the call.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            Dim functionReturnValue As String
            Dim TmString As String = Nothing
            ' Upper-casing and trimming make the match ignore case and surrounding spaces, so "
            ' qdbi " selects QDBI. Every other value, including an empty or Nothing format, takes
            ' the COMP branch below.
            TmString = Trim(UCase(DataFormatString))
            If TmString = "QDBI" Then
                ' QDBI
                Try
                    ' QDBI layout: every member of sQDBIInt that has a counterpart in this
                    ' structure is set before sQDBIInt.AsString is called, so the order of these
                    ' assignments does not matter.
                    With sQDBIInt
                        If Not (ApdtRefDist Is Nothing) Then
                            ' ApdtRefDist is three characters wide here but two in the COMP
                            ' layout, and it goes through InflateString rather than the plain
                            ' string conversion. A Nothing value becomes three spaces and is
                            ' passed through the same call as a real value.
                            .ApdtRefDist = CType(QSSHPNET.InflateString(ApdtRefDist.PadRight(3), 3, "0", False), Char())
                        Else
                            .ApdtRefDist = CType(QSSHPNET.InflateString(Space(3), 3, "0", False), Char())
                        End If
                        If Not (ApdtRefYear Is Nothing) Then
                            ' In this layout the year is four characters and goes through the QDBI
                            ' year conversion. The COMP layout instead passes two characters
                            ' through the plain string conversion.
                            .ApdtRefYear = CType(QSSHPNET.VBStrToQDBIYear(ApdtRefYear.PadRight(4), "XXXX"), Char())
                        Else
                            .ApdtRefYear = CType(QSSHPNET.VBStrToQDBIYear(Space(4), "XXXX"), Char())
                        End If
                        If Not (ApdtRefType Is Nothing) Then
                            ' Text fields all follow this pattern. PadRight brings short values up
                            ' to the width, and Nothing becomes Space of the same width, so the
                            ' helper never receives Nothing or fewer characters than the width.
                            ' For example, ApdtNo "123" reaches the helper as "123   ", six
                            ' characters. PadRight never shortens, so a value longer than the
                            ' width reaches the helper at full length.
                            .ApdtRefType = CType(QSSHPNET.VBStrToHPStr(ApdtRefType.PadRight(2), 2), Char())
                        Else
                            .ApdtRefType = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        If Not (ApdtNo Is Nothing) Then
                            .ApdtNo = CType(QSSHPNET.VBStrToHPStr(ApdtNo.PadRight(6), 6), Char())
                        Else
                            .ApdtNo = CType(QSSHPNET.VBStrToHPStr(Space(6), 6), Char())
                        End If
                        If Not (ApdtViVe Is Nothing) Then
                            .ApdtViVe = CType(QSSHPNET.VBStrToHPStr(ApdtViVe.PadRight(6), 6), Char())
                        Else
                            .ApdtViVe = CType(QSSHPNET.VBStrToHPStr(Space(6), 6), Char())
                        End If
                        If Not (ApdtViInv Is Nothing) Then
                            .ApdtViInv = CType(QSSHPNET.VBStrToHPStr(ApdtViInv.PadRight(30), 30), Char())
                        Else
                            .ApdtViInv = CType(QSSHPNET.VBStrToHPStr(Space(30), 30), Char())
                        End If
                        ' Numeric and date fields are passed as they are, with no Nothing check
                        ' here, so handling of empty values is left to the helper. ApdtSeqNo uses
                        ' the same size arguments, 4 and 0, as the COMP branch.
                        .ApdtSeqNo = CType(QSSHPNET.VarToHPUnsignedNum(ApdtSeqNo, 4, 0), Char())
                        ' Even in the QDBI layout, dates go through the HP unsigned-number
                        ' conversion.
                        .ApdtDatePaid = CType(QSSHPNET.VBDateToHPUnsignedNum(ApdtDatePaid), Char())
                        If Not (ApdtWrNo Is Nothing) Then
                            .ApdtWrNo = CType(QSSHPNET.VBStrToHPStr(ApdtWrNo.PadRight(8), 8), Char())
                        Else
                            .ApdtWrNo = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        If Not (ApdtAcctclass Is Nothing) Then
                            ' ApdtAcctclass is 50 characters in this layout and 40 in the COMP
                            ' layout. Changing one width does not change the other.
                            .ApdtAcctclass = CType(QSSHPNET.VBStrToHPStr(ApdtAcctclass.PadRight(50), 50), Char())
                        Else
                            .ApdtAcctclass = CType(QSSHPNET.VBStrToHPStr(Space(50), 50), Char())
                        End If
                        ' Signed QDBI conversion with arguments 13 and 2. The COMP branch passes
                        ' the same arguments to VarToCOMP3 instead.
                        .ApdtAmount = CType(QSSHPNET.VarToQDBISignedNum(ApdtAmount, 13, 2), Char())
                        If Not (ApdtAddtlDesc Is Nothing) Then
                            .ApdtAddtlDesc = CType(QSSHPNET.VBStrToHPStr(ApdtAddtlDesc.PadRight(30), 30), Char())
                        Else
                            .ApdtAddtlDesc = CType(QSSHPNET.VBStrToHPStr(Space(30), 30), Char())
                        End If
                        If Not (ApdtCustomerAcct Is Nothing) Then
                            .ApdtCustomerAcct = CType(QSSHPNET.VBStrToHPStr(ApdtCustomerAcct.PadRight(30), 30), Char())
                        Else
                            .ApdtCustomerAcct = CType(QSSHPNET.VBStrToHPStr(Space(30), 30), Char())
                        End If
                        If Not (Apdt1099 Is Nothing) Then
                            .Apdt1099 = CType(QSSHPNET.VBStrToHPStr(Apdt1099.PadRight(1), 1), Char())
                        Else
                            .Apdt1099 = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If Not (ApdtUFlag Is Nothing) Then
                            .ApdtUFlag = CType(QSSHPNET.VBStrToHPStr(ApdtUFlag.PadRight(1), 1), Char())
                        Else
                            .ApdtUFlag = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If Not (ApdtDiscountFlag Is Nothing) Then
                            .ApdtDiscountFlag = CType(QSSHPNET.VBStrToHPStr(ApdtDiscountFlag.PadRight(1), 1), Char())
                        Else
                            .ApdtDiscountFlag = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If Not (ApdtOverrideTrans Is Nothing) Then
                            .ApdtOverrideTrans = CType(QSSHPNET.VBStrToHPStr(ApdtOverrideTrans.PadRight(1), 1), Char())
                        Else
                            .ApdtOverrideTrans = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If Not (ApdtRfuFlags Is Nothing) Then
                            .ApdtRfuFlags = CType(QSSHPNET.VBStrToHPStr(ApdtRfuFlags.PadRight(6), 6), Char())
                        Else
                            .ApdtRfuFlags = CType(QSSHPNET.VBStrToHPStr(Space(6), 6), Char())
                        End If
                        ' ApdtUTrate gets arguments 2 and 4 here but 3 and 3 in the COMP branch,
                        ' so the two layouts do not encode this field the same way.
                        .ApdtUTrate = CType(QSSHPNET.VarToQDBISignedNum(ApdtUTrate, 2, 4), Char())
                        ' Same arguments as ApdtAmount, and in the COMP branch both fields
                        ' likewise share VarToCOMP3 with 13 and 2.
                        .ApdtUAmount = CType(QSSHPNET.VarToQDBISignedNum(ApdtUAmount, 13, 2), Char())
                        If Not (ApdtUOb4 Is Nothing) Then
                            .ApdtUOb4 = CType(QSSHPNET.VBStrToHPStr(ApdtUOb4.PadRight(8), 8), Char())
                        Else
                            .ApdtUOb4 = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        If Not (ApdtUOb2 Is Nothing) Then
                            .ApdtUOb2 = CType(QSSHPNET.VBStrToHPStr(ApdtUOb2.PadRight(8), 8), Char())
                        Else
                            .ApdtUOb2 = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        ' ApdtDiscountPct uses 2 and 2 here, against 0 and 2 in the COMP branch.
                        .ApdtDiscountPct = CType(QSSHPNET.VarToQDBISignedNum(ApdtDiscountPct, 2, 2), Char())
                        .ApdtAuditDate = CType(QSSHPNET.VBDateToHPUnsignedNum(ApdtAuditDate), Char())
                        If Not (ApdtAuditId Is Nothing) Then
                            ' ApdtAuditId is eight characters here but four in the COMP layout.
                            .ApdtAuditId = CType(QSSHPNET.VBStrToHPStr(ApdtAuditId.PadRight(8), 8), Char())
                        Else
                            .ApdtAuditId = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        ' ApdtAuditTime uses the same 8 and 0 arguments as the COMP branch,
                        ' through the HP unsigned-number helper.
                        .ApdtAuditTime = CType(QSSHPNET.VarToHPUnsignedNum(ApdtAuditTime, 8, 0), Char())
                    End With
                    ' The record text comes entirely from sQDBIInt.AsString, called only after all
                    ' the assignments above have succeeded.
                    functionReturnValue = sQDBIInt.AsString()
                Catch ex As Exception
                    ' The message box blocks until it is dismissed, and only then is the exception
                    ' thrown. The caller therefore sees a dialog and also receives an
                    ' ApplicationException whose text embeds the original message and stack trace.
                    MsgBox("Error in public AsString.  Class>" & "GLDSYS" & " and structure>" & "D_AP_DETAIL" & ".  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString(), MsgBoxStyle.OkOnly, Nothing)
                    Throw New System.ApplicationException("Error in public AsString.  Class>" & "GLDSYS" & " and structure>" & "D_AP_DETAIL" & ".  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            Else
                ' COMP
                Try
                    ' COMP layout: sHPInt takes the shared fields, some at different widths, plus
                    ' the district, year, type and Rfu fields that the QDBI layout does not have.
                    With sHPInt
                        If Not (ApdtRefDist Is Nothing) Then
                            ' Two characters wide with the plain string conversion, where the QDBI
                            ' layout uses three characters and InflateString.
                            .ApdtRefDist = CType(QSSHPNET.VBStrToHPStr(ApdtRefDist.PadRight(2), 2), Char())
                        Else
                            .ApdtRefDist = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        If Not (ApdtRefYear Is Nothing) Then
                            ' Here the year is an ordinary two-character string, with no
                            ' year-specific conversion.
                            .ApdtRefYear = CType(QSSHPNET.VBStrToHPStr(ApdtRefYear.PadRight(2), 2), Char())
                        Else
                            .ApdtRefYear = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        If Not (ApdtRefType Is Nothing) Then
                            .ApdtRefType = CType(QSSHPNET.VBStrToHPStr(ApdtRefType.PadRight(2), 2), Char())
                        Else
                            .ApdtRefType = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        If Not (ApdtNo Is Nothing) Then
                            .ApdtNo = CType(QSSHPNET.VBStrToHPStr(ApdtNo.PadRight(6), 6), Char())
                        Else
                            .ApdtNo = CType(QSSHPNET.VBStrToHPStr(Space(6), 6), Char())
                        End If
                        ' ApdtDist, ApdtYear, ApdtType, ApdtDiNo, ApdtYrNo and ApdtViDi appear
                        ' only in this layout. All are two characters and follow the same
                        ' pad-or-blank pattern.
                        If Not (ApdtDist Is Nothing) Then
                            .ApdtDist = CType(QSSHPNET.VBStrToHPStr(ApdtDist.PadRight(2), 2), Char())
                        Else
                            .ApdtDist = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        If Not (ApdtYear Is Nothing) Then
                            .ApdtYear = CType(QSSHPNET.VBStrToHPStr(ApdtYear.PadRight(2), 2), Char())
                        Else
                            .ApdtYear = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        If Not (ApdtType Is Nothing) Then
                            .ApdtType = CType(QSSHPNET.VBStrToHPStr(ApdtType.PadRight(2), 2), Char())
                        Else
                            .ApdtType = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        If Not (ApdtDiNo Is Nothing) Then
                            .ApdtDiNo = CType(QSSHPNET.VBStrToHPStr(ApdtDiNo.PadRight(2), 2), Char())
                        Else
                            .ApdtDiNo = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        If Not (ApdtYrNo Is Nothing) Then
                            .ApdtYrNo = CType(QSSHPNET.VBStrToHPStr(ApdtYrNo.PadRight(2), 2), Char())
                        Else
                            .ApdtYrNo = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        If Not (ApdtViDi Is Nothing) Then
                            .ApdtViDi = CType(QSSHPNET.VBStrToHPStr(ApdtViDi.PadRight(2), 2), Char())
                        Else
                            .ApdtViDi = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        If Not (ApdtViVe Is Nothing) Then
                            .ApdtViVe = CType(QSSHPNET.VBStrToHPStr(ApdtViVe.PadRight(6), 6), Char())
                        Else
                            .ApdtViVe = CType(QSSHPNET.VBStrToHPStr(Space(6), 6), Char())
                        End If
                        If Not (ApdtViInv Is Nothing) Then
                            .ApdtViInv = CType(QSSHPNET.VBStrToHPStr(ApdtViInv.PadRight(30), 30), Char())
                        Else
                            .ApdtViInv = CType(QSSHPNET.VBStrToHPStr(Space(30), 30), Char())
                        End If
                        ' Numbers use VarToCOMP, and dates on the next line use VBDateToCOMP, in
                        ' place of the HP helpers used by the QDBI branch.
                        .ApdtSeqNo = CType(QSSHPNET.VarToCOMP(ApdtSeqNo, 4, 0), Char())
                        .ApdtDatePaid = CType(QSSHPNET.VBDateToCOMP(ApdtDatePaid), Char())
                        If Not (ApdtWrNo Is Nothing) Then
                            .ApdtWrNo = CType(QSSHPNET.VBStrToHPStr(ApdtWrNo.PadRight(8), 8), Char())
                        Else
                            .ApdtWrNo = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        If Not (ApdtAcctclass Is Nothing) Then
                            ' Forty characters here, against 50 in the QDBI layout.
                            .ApdtAcctclass = CType(QSSHPNET.VBStrToHPStr(ApdtAcctclass.PadRight(40), 40), Char())
                        Else
                            .ApdtAcctclass = CType(QSSHPNET.VBStrToHPStr(Space(40), 40), Char())
                        End If
                        ' Both money fields, ApdtAmount and ApdtUAmount, use VarToCOMP3 in this
                        ' layout, while other numbers use VarToCOMP.
                        .ApdtAmount = CType(QSSHPNET.VarToCOMP3(ApdtAmount, 13, 2), Char())
                        If Not (ApdtAddtlDesc Is Nothing) Then
                            .ApdtAddtlDesc = CType(QSSHPNET.VBStrToHPStr(ApdtAddtlDesc.PadRight(30), 30), Char())
                        Else
                            .ApdtAddtlDesc = CType(QSSHPNET.VBStrToHPStr(Space(30), 30), Char())
                        End If
                        If Not (ApdtCustomerAcct Is Nothing) Then
                            .ApdtCustomerAcct = CType(QSSHPNET.VBStrToHPStr(ApdtCustomerAcct.PadRight(30), 30), Char())
                        Else
                            .ApdtCustomerAcct = CType(QSSHPNET.VBStrToHPStr(Space(30), 30), Char())
                        End If
                        If Not (Apdt1099 Is Nothing) Then
                            .Apdt1099 = CType(QSSHPNET.VBStrToHPStr(Apdt1099.PadRight(1), 1), Char())
                        Else
                            .Apdt1099 = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If Not (ApdtUFlag Is Nothing) Then
                            .ApdtUFlag = CType(QSSHPNET.VBStrToHPStr(ApdtUFlag.PadRight(1), 1), Char())
                        Else
                            .ApdtUFlag = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If Not (ApdtDiscountFlag Is Nothing) Then
                            .ApdtDiscountFlag = CType(QSSHPNET.VBStrToHPStr(ApdtDiscountFlag.PadRight(1), 1), Char())
                        Else
                            .ApdtDiscountFlag = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If Not (ApdtOverrideTrans Is Nothing) Then
                            .ApdtOverrideTrans = CType(QSSHPNET.VBStrToHPStr(ApdtOverrideTrans.PadRight(1), 1), Char())
                        Else
                            .ApdtOverrideTrans = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If
                        If Not (ApdtRfuFlags Is Nothing) Then
                            .ApdtRfuFlags = CType(QSSHPNET.VBStrToHPStr(ApdtRfuFlags.PadRight(6), 6), Char())
                        Else
                            .ApdtRfuFlags = CType(QSSHPNET.VBStrToHPStr(Space(6), 6), Char())
                        End If
                        ' Arguments 3 and 3 here, against 2 and 4 in the QDBI branch.
                        .ApdtUTrate = CType(QSSHPNET.VarToCOMP(ApdtUTrate, 3, 3), Char())
                        .ApdtUAmount = CType(QSSHPNET.VarToCOMP3(ApdtUAmount, 13, 2), Char())
                        If Not (ApdtUOb4 Is Nothing) Then
                            .ApdtUOb4 = CType(QSSHPNET.VBStrToHPStr(ApdtUOb4.PadRight(8), 8), Char())
                        Else
                            .ApdtUOb4 = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        If Not (ApdtUOb2 Is Nothing) Then
                            .ApdtUOb2 = CType(QSSHPNET.VBStrToHPStr(ApdtUOb2.PadRight(8), 8), Char())
                        Else
                            .ApdtUOb2 = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        ' Arguments 0 and 2 here, against 2 and 2 in the QDBI branch.
                        .ApdtDiscountPct = CType(QSSHPNET.VarToCOMP(ApdtDiscountPct, 0, 2), Char())
                        .ApdtAuditDate = CType(QSSHPNET.VBDateToCOMP(ApdtAuditDate), Char())
                        If Not (ApdtAuditId Is Nothing) Then
                            ' ApdtAuditId is cut to a four-character width here, half the QDBI
                            ' width.
                            .ApdtAuditId = CType(QSSHPNET.VBStrToHPStr(ApdtAuditId.PadRight(4), 4), Char())
                        Else
                            .ApdtAuditId = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                        End If
                        .ApdtAuditTime = CType(QSSHPNET.VarToCOMP(ApdtAuditTime, 8, 0), Char())
                        ' ApdtRfu is written only in this layout, as 50 characters, or 50 spaces
                        ' when Nothing.
                        If Not (ApdtRfu Is Nothing) Then
                            .ApdtRfu = CType(QSSHPNET.VBStrToHPStr(ApdtRfu.PadRight(50), 50), Char())
                        Else
                            .ApdtRfu = CType(QSSHPNET.VBStrToHPStr(Space(50), 50), Char())
                        End If
                    End With
                    ' The result is taken from sHPInt only after every member above has been
                    ' assigned.
                    functionReturnValue = sHPInt.AsString()
                Catch ex As Exception
                    ' Same handling as the QDBI branch: a blocking message box first, then an
                    ' ApplicationException carrying the original message and stack trace as text.
                    MsgBox("Error in public AsString.  Class>" & "GLDSYS" & " and structure>" & "D_AP_DETAIL" & ".  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString(), MsgBoxStyle.OkOnly, Nothing)
                    Throw New System.ApplicationException("Error in public AsString.  Class>" & "GLDSYS" & " and structure>" & "D_AP_DETAIL" & ".  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End If

            ' This line is reached only when the chosen branch's Try completes, because both Catch
            ' blocks throw. functionReturnValue is therefore always assigned here.
            Return functionReturnValue
        End Function
    End Structure
End Class
