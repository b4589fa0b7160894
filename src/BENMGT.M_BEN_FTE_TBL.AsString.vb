Imports LorroZo.TELTANORNetBase
Partial Public Class BENMGT
    Partial Public Structure M_BEN_FTE_TBL
        Implements TELTANORNetBase.IMasterfileRetriever
        ''' <summary>
        ''' Serialises this record into one of two fixed-width layouts. The format name is
        ''' uppercased and trimmed, so "qdbi" and " QDBI " both select the QDBI layout. Every other
        ''' value, including an empty string or Nothing, selects the sHPInt layout. Both branches
        ''' report any failure to the user and then throw an ApplicationException.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.AsString
            ' Trim runs after UCase, so both letter case and surrounding spaces are ignored before
            ' the comparison. Strings.Trim removes space characters only, so a name padded with a
            ' tab or a line break does not equal "QDBI" and is written in the sHPInt layout. An
            ' unknown name raises nothing at this point.
            Select Case Trim(UCase(DataFormatString))
                Case "QDBI"
                    ' The Try covers every conversion and the final AsString call. An error from
                    ' any QSSHPNET helper, a missing band array or a band array that is too short
                    ' therefore ends in the same Catch, with the same message text.
                    Try
                        ' Members are assigned one at a time in source order. If one assignment
                        ' throws partway through, the members before it already hold this call's
                        ' values and the later ones do not, so sQDBIInt can end up holding a mix
                        ' of two records when the Catch runs.
                        With sQDBIInt
                            ' In this layout the district is three characters and goes through
                            ' InflateString with "0". The other layout writes it as two characters
                            ' through VBStrToHPStr, so a change here does not carry over to that
                            ' branch.
                            If BftDist IsNot Nothing Then .BftDist = TELTANORNetBase.QSSHPNET.InflateString(BftDist.PadRight(3), 3, "0", False).ToCharArray Else .BftDist = TELTANORNetBase.QSSHPNET.InflateString(Space(3), 3, "0", False).ToCharArray
                            ' A Nothing string is replaced by spaces of the field width, so a
                            ' missing value and a blank value produce the same output. PadRight
                            ' only lengthens, so a value longer than the width reaches the
                            ' converter at full length, along with the width argument.
                            If BftBuNo IsNot Nothing Then .BftBuNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(BftBuNo.PadRight(2), 2).ToCharArray Else .BftBuNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                            ' The allocation option is padded before conversion, like the other
                            ' two-character fields. For example, "A" becomes "A " and is converted
                            ' with width 2.
                            If BftAllocOpt IsNot Nothing Then .BftAllocOpt = TELTANORNetBase.QSSHPNET.VBStrToHPStr(BftAllocOpt.PadRight(2), 2).ToCharArray Else .BftAllocOpt = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                            ' Each string field gets its own Nothing check, so a Nothing here
                            ' turns only this field into spaces and leaves its neighbours
                            ' unchanged.
                            If BftAllocExt IsNot Nothing Then .BftAllocExt = TELTANORNetBase.QSSHPNET.VBStrToHPStr(BftAllocExt.PadRight(2), 2).ToCharArray Else .BftAllocExt = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                            ' Same two-character rule for the type. "X" becomes "X " before
                            ' VBStrToHPStr with width 2.
                            If BftType IsNot Nothing Then .BftType = TELTANORNetBase.QSSHPNET.VBStrToHPStr(BftType.PadRight(2), 2).ToCharArray Else .BftType = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                            ' The plan widens to four characters. "P1" becomes "P1  " before
                            ' VBStrToHPStr with width 4, and Nothing becomes four spaces.
                            If BftPlan IsNot Nothing Then .BftPlan = TELTANORNetBase.QSSHPNET.VBStrToHPStr(BftPlan.PadRight(4), 4).ToCharArray Else .BftPlan = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                            ' The level uses the same four-character width as the plan, so a
                            ' two-character level is padded with two trailing spaces.
                            If BftLevel IsNot Nothing Then .BftLevel = TELTANORNetBase.QSSHPNET.VBStrToHPStr(BftLevel.PadRight(4), 4).ToCharArray Else .BftLevel = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                            ' Dates are written with VBDateToHPUnsignedNum in this layout and with
                            ' VBDateToCOMP in the other one.
                            .BftDateStart = TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(BftDateStart).ToCharArray
                            ' The amount flag has the same two-character width in both branches,
                            ' so only its converter output, not its padding, can differ between
                            ' layouts.
                            If BftEmpxAmtFlag IsNot Nothing Then .BftEmpxAmtFlag = TELTANORNetBase.QSSHPNET.VBStrToHPStr(BftEmpxAmtFlag.PadRight(2), 2).ToCharArray Else .BftEmpxAmtFlag = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                            ' Array index n is written to the field with suffix n+1, so each of
                            ' the four band arrays needs at least twenty elements. A shorter
                            ' array, or one that is Nothing, throws here and is reported through
                            ' the Catch below. The FTE limits use the argument pair 3, 4 and the
                            ' amounts use 5, 2 in both layouts, so keep the pairs matched when
                            ' changing either branch.
                            .BftBenFteLo_1 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(BftBenFteLo(0), 3, 4).ToCharArray
                            .BftBenFteLo_2 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(BftBenFteLo(1), 3, 4).ToCharArray
                            .BftBenFteLo_3 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(BftBenFteLo(2), 3, 4).ToCharArray
                            .BftBenFteLo_4 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(BftBenFteLo(3), 3, 4).ToCharArray
                            .BftBenFteLo_5 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(BftBenFteLo(4), 3, 4).ToCharArray
                            .BftBenFteLo_6 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(BftBenFteLo(5), 3, 4).ToCharArray
                            .BftBenFteLo_7 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(BftBenFteLo(6), 3, 4).ToCharArray
                            .BftBenFteLo_8 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(BftBenFteLo(7), 3, 4).ToCharArray
                            .BftBenFteLo_9 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(BftBenFteLo(8), 3, 4).ToCharArray
                            .BftBenFteLo_10 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(BftBenFteLo(9), 3, 4).ToCharArray
                            .BftBenFteLo_11 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(BftBenFteLo(10), 3, 4).ToCharArray
                            .BftBenFteLo_12 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(BftBenFteLo(11), 3, 4).ToCharArray
                            .BftBenFteLo_13 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(BftBenFteLo(12), 3, 4).ToCharArray
                            .BftBenFteLo_14 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(BftBenFteLo(13), 3, 4).ToCharArray
                            .BftBenFteLo_15 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(BftBenFteLo(14), 3, 4).ToCharArray
                            .BftBenFteLo_16 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(BftBenFteLo(15), 3, 4).ToCharArray
                            .BftBenFteLo_17 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(BftBenFteLo(16), 3, 4).ToCharArray
                            .BftBenFteLo_18 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(BftBenFteLo(17), 3, 4).ToCharArray
                            .BftBenFteLo_19 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(BftBenFteLo(18), 3, 4).ToCharArray
                            ' Index 19 is the last element read. Any elements after the twentieth
                            ' are never written to either layout.
                            .BftBenFteLo_20 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(BftBenFteLo(19), 3, 4).ToCharArray
                            ' Upper limits of the twenty bands, paired by index with the lower
                            ' limits above and encoded with the same arguments.
                            .BftBenFteHi_1 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(BftBenFteHi(0), 3, 4).ToCharArray
                            ' The Hi array is read only after all twenty Lo elements are written.
                            ' If BftBenFteHi is short or Nothing, the Lo members of sQDBIInt
                            ' already hold this call's values when the Catch runs.
                            .BftBenFteHi_2 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(BftBenFteHi(1), 3, 4).ToCharArray
                            .BftBenFteHi_3 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(BftBenFteHi(2), 3, 4).ToCharArray
                            .BftBenFteHi_4 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(BftBenFteHi(3), 3, 4).ToCharArray
                            .BftBenFteHi_5 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(BftBenFteHi(4), 3, 4).ToCharArray
                            .BftBenFteHi_6 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(BftBenFteHi(5), 3, 4).ToCharArray
                            .BftBenFteHi_7 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(BftBenFteHi(6), 3, 4).ToCharArray
                            .BftBenFteHi_8 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(BftBenFteHi(7), 3, 4).ToCharArray
                            .BftBenFteHi_9 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(BftBenFteHi(8), 3, 4).ToCharArray
                            .BftBenFteHi_10 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(BftBenFteHi(9), 3, 4).ToCharArray
                            .BftBenFteHi_11 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(BftBenFteHi(10), 3, 4).ToCharArray
                            .BftBenFteHi_12 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(BftBenFteHi(11), 3, 4).ToCharArray
                            .BftBenFteHi_13 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(BftBenFteHi(12), 3, 4).ToCharArray
                            .BftBenFteHi_14 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(BftBenFteHi(13), 3, 4).ToCharArray
                            .BftBenFteHi_15 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(BftBenFteHi(14), 3, 4).ToCharArray
                            .BftBenFteHi_16 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(BftBenFteHi(15), 3, 4).ToCharArray
                            .BftBenFteHi_17 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(BftBenFteHi(16), 3, 4).ToCharArray
                            .BftBenFteHi_18 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(BftBenFteHi(17), 3, 4).ToCharArray
                            .BftBenFteHi_19 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(BftBenFteHi(18), 3, 4).ToCharArray
                            ' Each limit is encoded on its own. Lower and upper values are not
                            ' compared here, so they are written in whatever order the arrays hold
                            ' them.
                            .BftBenFteHi_20 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(BftBenFteHi(19), 3, 4).ToCharArray
                            ' Employee amounts per band, encoded with 5, 2. The employer amounts
                            ' below use the same pair.
                            .BftBenEmpeAmt_1 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(BftBenEmpeAmt(0), 5, 2).ToCharArray
                            ' The amounts use the 5, 2 pair rather than the 3, 4 pair used for the
                            ' limits. Moving a value between an amount slot and a limit slot
                            ' therefore means changing the arguments as well as the target name.
                            .BftBenEmpeAmt_2 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(BftBenEmpeAmt(1), 5, 2).ToCharArray
                            .BftBenEmpeAmt_3 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(BftBenEmpeAmt(2), 5, 2).ToCharArray
                            .BftBenEmpeAmt_4 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(BftBenEmpeAmt(3), 5, 2).ToCharArray
                            .BftBenEmpeAmt_5 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(BftBenEmpeAmt(4), 5, 2).ToCharArray
                            .BftBenEmpeAmt_6 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(BftBenEmpeAmt(5), 5, 2).ToCharArray
                            .BftBenEmpeAmt_7 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(BftBenEmpeAmt(6), 5, 2).ToCharArray
                            .BftBenEmpeAmt_8 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(BftBenEmpeAmt(7), 5, 2).ToCharArray
                            .BftBenEmpeAmt_9 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(BftBenEmpeAmt(8), 5, 2).ToCharArray
                            .BftBenEmpeAmt_10 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(BftBenEmpeAmt(9), 5, 2).ToCharArray
                            .BftBenEmpeAmt_11 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(BftBenEmpeAmt(10), 5, 2).ToCharArray
                            .BftBenEmpeAmt_12 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(BftBenEmpeAmt(11), 5, 2).ToCharArray
                            .BftBenEmpeAmt_13 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(BftBenEmpeAmt(12), 5, 2).ToCharArray
                            .BftBenEmpeAmt_14 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(BftBenEmpeAmt(13), 5, 2).ToCharArray
                            .BftBenEmpeAmt_15 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(BftBenEmpeAmt(14), 5, 2).ToCharArray
                            .BftBenEmpeAmt_16 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(BftBenEmpeAmt(15), 5, 2).ToCharArray
                            .BftBenEmpeAmt_17 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(BftBenEmpeAmt(16), 5, 2).ToCharArray
                            .BftBenEmpeAmt_18 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(BftBenEmpeAmt(17), 5, 2).ToCharArray
                            .BftBenEmpeAmt_19 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(BftBenEmpeAmt(18), 5, 2).ToCharArray
                            ' This is the last employee amount. As with the limits, elements after
                            ' index 19 are ignored.
                            .BftBenEmpeAmt_20 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(BftBenEmpeAmt(19), 5, 2).ToCharArray
                            ' The employer amounts start again at index 0 of their own array. The
                            ' employee and employer arrays are read separately, and each one needs
                            ' its own twenty elements.
                            .BftBenEmprAmt_1 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(BftBenEmprAmt(0), 5, 2).ToCharArray
                            .BftBenEmprAmt_2 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(BftBenEmprAmt(1), 5, 2).ToCharArray
                            .BftBenEmprAmt_3 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(BftBenEmprAmt(2), 5, 2).ToCharArray
                            .BftBenEmprAmt_4 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(BftBenEmprAmt(3), 5, 2).ToCharArray
                            .BftBenEmprAmt_5 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(BftBenEmprAmt(4), 5, 2).ToCharArray
                            .BftBenEmprAmt_6 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(BftBenEmprAmt(5), 5, 2).ToCharArray
                            .BftBenEmprAmt_7 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(BftBenEmprAmt(6), 5, 2).ToCharArray
                            .BftBenEmprAmt_8 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(BftBenEmprAmt(7), 5, 2).ToCharArray
                            .BftBenEmprAmt_9 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(BftBenEmprAmt(8), 5, 2).ToCharArray
                            .BftBenEmprAmt_10 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(BftBenEmprAmt(9), 5, 2).ToCharArray
                            .BftBenEmprAmt_11 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(BftBenEmprAmt(10), 5, 2).ToCharArray
                            .BftBenEmprAmt_12 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(BftBenEmprAmt(11), 5, 2).ToCharArray
                            .BftBenEmprAmt_13 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(BftBenEmprAmt(12), 5, 2).ToCharArray
                            .BftBenEmprAmt_14 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(BftBenEmprAmt(13), 5, 2).ToCharArray
                            .BftBenEmprAmt_15 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(BftBenEmprAmt(14), 5, 2).ToCharArray
                            .BftBenEmprAmt_16 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(BftBenEmprAmt(15), 5, 2).ToCharArray
                            .BftBenEmprAmt_17 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(BftBenEmprAmt(16), 5, 2).ToCharArray
                            .BftBenEmprAmt_18 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(BftBenEmprAmt(17), 5, 2).ToCharArray
                            .BftBenEmprAmt_19 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(BftBenEmprAmt(18), 5, 2).ToCharArray
                            .BftBenEmprAmt_20 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(BftBenEmprAmt(19), 5, 2).ToCharArray
                            ' These two flags follow the same Nothing-to-spaces rule as the other
                            ' two-character strings.
                            If BftRfuFlag3 IsNot Nothing Then .BftRfuFlag3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(BftRfuFlag3.PadRight(2), 2).ToCharArray Else .BftRfuFlag3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                            If BftRfuFlag4 IsNot Nothing Then .BftRfuFlag4 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(BftRfuFlag4.PadRight(2), 2).ToCharArray Else .BftRfuFlag4 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                            ' The audit date uses the same converter as the start date in this
                            ' branch, so both dates in a QDBI record share one encoding.
                            .BftAuditDate = TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(BftAuditDate).ToCharArray
                            ' Audit time is an unsigned number with width 8 here, but a COMP value
                            ' with width 6 in the other layout.
                            .BftAuditTime = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(BftAuditTime, 8, 0).ToCharArray
                            ' The audit id is eight characters in this layout and four in the
                            ' other one.
                            If BftAuditId IsNot Nothing Then .BftAuditId = TELTANORNetBase.QSSHPNET.VBStrToHPStr(BftAuditId.PadRight(8), 8).ToCharArray Else .BftAuditId = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            ' The text is built by sQDBIInt.AsString from the members set above.
                            ' This method assigns into sQDBIInt rather than creating it, so any
                            ' member not assigned above keeps whatever value it held before the
                            ' call.
                            Return sQDBIInt.AsString
                        End With
                    Catch ex As Exception
                        ' The message box is shown before the throw, so the caller only gets
                        ' control back after the user closes it. The new exception carries the
                        ' original message and stack trace as text only, with no InnerException,
                        ' so callers cannot catch on the original exception type.
                        MsgBox("Error in public AsString.  Class>BENMGT and structure>M_BEN_FTE_TBL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        ' The message names the class and the structure but not the layout, and
                        ' both Catch blocks use the same text. The format that failed can only be
                        ' told from the embedded stack trace or from the call site.
                        Throw New System.ApplicationException("Error in public AsString.  Class>BENMGT and structure>M_BEN_FTE_TBL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
                ' Reached for every format name other than QDBI, including an empty or Nothing
                ' name. A misspelled name therefore produces this layout rather than an error.
                Case Else
                    ' This Try mirrors the QDBI one. Any failure in the conversions below, or in
                    ' sHPInt.AsString, ends in the Catch at the end of this branch.
                    Try
                        ' This branch writes only into sHPInt, and the QDBI branch writes only
                        ' into sQDBIInt. A call in one layout therefore assigns nothing in the
                        ' other layout's member.
                        With sHPInt
                            ' Same string fields as the QDBI branch, except that the district is
                            ' two characters here and is not passed through InflateString.
                            If BftDist IsNot Nothing Then .BftDist = TELTANORNetBase.QSSHPNET.VBStrToHPStr(BftDist.PadRight(2), 2).ToCharArray Else .BftDist = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                            ' The business unit number is two characters in both layouts. "7"
                            ' becomes "7 " before conversion.
                            If BftBuNo IsNot Nothing Then .BftBuNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(BftBuNo.PadRight(2), 2).ToCharArray Else .BftBuNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                            If BftAllocOpt IsNot Nothing Then .BftAllocOpt = TELTANORNetBase.QSSHPNET.VBStrToHPStr(BftAllocOpt.PadRight(2), 2).ToCharArray Else .BftAllocOpt = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                            If BftAllocExt IsNot Nothing Then .BftAllocExt = TELTANORNetBase.QSSHPNET.VBStrToHPStr(BftAllocExt.PadRight(2), 2).ToCharArray Else .BftAllocExt = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                            If BftType IsNot Nothing Then .BftType = TELTANORNetBase.QSSHPNET.VBStrToHPStr(BftType.PadRight(2), 2).ToCharArray Else .BftType = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                            ' The plan stays four characters wide, the same as in the QDBI branch,
                            ' so "P1" is again passed as "P1  ".
                            If BftPlan IsNot Nothing Then .BftPlan = TELTANORNetBase.QSSHPNET.VBStrToHPStr(BftPlan.PadRight(4), 4).ToCharArray Else .BftPlan = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                            If BftLevel IsNot Nothing Then .BftLevel = TELTANORNetBase.QSSHPNET.VBStrToHPStr(BftLevel.PadRight(4), 4).ToCharArray Else .BftLevel = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                            ' The start date is written with VBDateToCOMP, the same converter used
                            ' for the audit date at the end of this branch.
                            .BftDateStart = TELTANORNetBase.QSSHPNET.VBDateToCOMP(BftDateStart).ToCharArray
                            If BftEmpxAmtFlag IsNot Nothing Then .BftEmpxAmtFlag = TELTANORNetBase.QSSHPNET.VBStrToHPStr(BftEmpxAmtFlag.PadRight(2), 2).ToCharArray Else .BftEmpxAmtFlag = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                            ' Same bands and argument pairs as the QDBI branch, but encoded with
                            ' VarToCOMP3 instead of VarToQDBISignedNum. The twenty-element rule
                            ' for the arrays applies here too.
                            .BftBenFteLo_1 = TELTANORNetBase.QSSHPNET.VarToCOMP3(BftBenFteLo(0), 3, 4).ToCharArray
                            ' The indexes and suffixes line up one for one with the QDBI branch
                            ' even though the converter name differs. A band changed in one branch
                            ' has to be changed at the same position in the other.
                            .BftBenFteLo_2 = TELTANORNetBase.QSSHPNET.VarToCOMP3(BftBenFteLo(1), 3, 4).ToCharArray
                            .BftBenFteLo_3 = TELTANORNetBase.QSSHPNET.VarToCOMP3(BftBenFteLo(2), 3, 4).ToCharArray
                            .BftBenFteLo_4 = TELTANORNetBase.QSSHPNET.VarToCOMP3(BftBenFteLo(3), 3, 4).ToCharArray
                            .BftBenFteLo_5 = TELTANORNetBase.QSSHPNET.VarToCOMP3(BftBenFteLo(4), 3, 4).ToCharArray
                            .BftBenFteLo_6 = TELTANORNetBase.QSSHPNET.VarToCOMP3(BftBenFteLo(5), 3, 4).ToCharArray
                            .BftBenFteLo_7 = TELTANORNetBase.QSSHPNET.VarToCOMP3(BftBenFteLo(6), 3, 4).ToCharArray
                            .BftBenFteLo_8 = TELTANORNetBase.QSSHPNET.VarToCOMP3(BftBenFteLo(7), 3, 4).ToCharArray
                            .BftBenFteLo_9 = TELTANORNetBase.QSSHPNET.VarToCOMP3(BftBenFteLo(8), 3, 4).ToCharArray
                            .BftBenFteLo_10 = TELTANORNetBase.QSSHPNET.VarToCOMP3(BftBenFteLo(9), 3, 4).ToCharArray
                            .BftBenFteLo_11 = TELTANORNetBase.QSSHPNET.VarToCOMP3(BftBenFteLo(10), 3, 4).ToCharArray
                            .BftBenFteLo_12 = TELTANORNetBase.QSSHPNET.VarToCOMP3(BftBenFteLo(11), 3, 4).ToCharArray
                            .BftBenFteLo_13 = TELTANORNetBase.QSSHPNET.VarToCOMP3(BftBenFteLo(12), 3, 4).ToCharArray
                            .BftBenFteLo_14 = TELTANORNetBase.QSSHPNET.VarToCOMP3(BftBenFteLo(13), 3, 4).ToCharArray
                            .BftBenFteLo_15 = TELTANORNetBase.QSSHPNET.VarToCOMP3(BftBenFteLo(14), 3, 4).ToCharArray
                            .BftBenFteLo_16 = TELTANORNetBase.QSSHPNET.VarToCOMP3(BftBenFteLo(15), 3, 4).ToCharArray
                            .BftBenFteLo_17 = TELTANORNetBase.QSSHPNET.VarToCOMP3(BftBenFteLo(16), 3, 4).ToCharArray
                            .BftBenFteLo_18 = TELTANORNetBase.QSSHPNET.VarToCOMP3(BftBenFteLo(17), 3, 4).ToCharArray
                            .BftBenFteLo_19 = TELTANORNetBase.QSSHPNET.VarToCOMP3(BftBenFteLo(18), 3, 4).ToCharArray
                            ' Index 19 is the last lower limit read. Extra elements in BftBenFteLo
                            ' are not used.
                            .BftBenFteLo_20 = TELTANORNetBase.QSSHPNET.VarToCOMP3(BftBenFteLo(19), 3, 4).ToCharArray
                            ' The upper limits start only after all twenty lower limits. A short
                            ' Hi array therefore fails only after every Lo member of sHPInt has
                            ' been rewritten.
                            .BftBenFteHi_1 = TELTANORNetBase.QSSHPNET.VarToCOMP3(BftBenFteHi(0), 3, 4).ToCharArray
                            .BftBenFteHi_2 = TELTANORNetBase.QSSHPNET.VarToCOMP3(BftBenFteHi(1), 3, 4).ToCharArray
                            .BftBenFteHi_3 = TELTANORNetBase.QSSHPNET.VarToCOMP3(BftBenFteHi(2), 3, 4).ToCharArray
                            .BftBenFteHi_4 = TELTANORNetBase.QSSHPNET.VarToCOMP3(BftBenFteHi(3), 3, 4).ToCharArray
                            .BftBenFteHi_5 = TELTANORNetBase.QSSHPNET.VarToCOMP3(BftBenFteHi(4), 3, 4).ToCharArray
                            .BftBenFteHi_6 = TELTANORNetBase.QSSHPNET.VarToCOMP3(BftBenFteHi(5), 3, 4).ToCharArray
                            .BftBenFteHi_7 = TELTANORNetBase.QSSHPNET.VarToCOMP3(BftBenFteHi(6), 3, 4).ToCharArray
                            .BftBenFteHi_8 = TELTANORNetBase.QSSHPNET.VarToCOMP3(BftBenFteHi(7), 3, 4).ToCharArray
                            .BftBenFteHi_9 = TELTANORNetBase.QSSHPNET.VarToCOMP3(BftBenFteHi(8), 3, 4).ToCharArray
                            .BftBenFteHi_10 = TELTANORNetBase.QSSHPNET.VarToCOMP3(BftBenFteHi(9), 3, 4).ToCharArray
                            .BftBenFteHi_11 = TELTANORNetBase.QSSHPNET.VarToCOMP3(BftBenFteHi(10), 3, 4).ToCharArray
                            .BftBenFteHi_12 = TELTANORNetBase.QSSHPNET.VarToCOMP3(BftBenFteHi(11), 3, 4).ToCharArray
                            .BftBenFteHi_13 = TELTANORNetBase.QSSHPNET.VarToCOMP3(BftBenFteHi(12), 3, 4).ToCharArray
                            .BftBenFteHi_14 = TELTANORNetBase.QSSHPNET.VarToCOMP3(BftBenFteHi(13), 3, 4).ToCharArray
                            .BftBenFteHi_15 = TELTANORNetBase.QSSHPNET.VarToCOMP3(BftBenFteHi(14), 3, 4).ToCharArray
                            .BftBenFteHi_16 = TELTANORNetBase.QSSHPNET.VarToCOMP3(BftBenFteHi(15), 3, 4).ToCharArray
                            .BftBenFteHi_17 = TELTANORNetBase.QSSHPNET.VarToCOMP3(BftBenFteHi(16), 3, 4).ToCharArray
                            .BftBenFteHi_18 = TELTANORNetBase.QSSHPNET.VarToCOMP3(BftBenFteHi(17), 3, 4).ToCharArray
                            .BftBenFteHi_19 = TELTANORNetBase.QSSHPNET.VarToCOMP3(BftBenFteHi(18), 3, 4).ToCharArray
                            .BftBenFteHi_20 = TELTANORNetBase.QSSHPNET.VarToCOMP3(BftBenFteHi(19), 3, 4).ToCharArray
                            ' The employee amounts switch from the 3, 4 pair to 5, 2, matching the
                            ' QDBI branch at the same point.
                            .BftBenEmpeAmt_1 = TELTANORNetBase.QSSHPNET.VarToCOMP3(BftBenEmpeAmt(0), 5, 2).ToCharArray
                            .BftBenEmpeAmt_2 = TELTANORNetBase.QSSHPNET.VarToCOMP3(BftBenEmpeAmt(1), 5, 2).ToCharArray
                            .BftBenEmpeAmt_3 = TELTANORNetBase.QSSHPNET.VarToCOMP3(BftBenEmpeAmt(2), 5, 2).ToCharArray
                            .BftBenEmpeAmt_4 = TELTANORNetBase.QSSHPNET.VarToCOMP3(BftBenEmpeAmt(3), 5, 2).ToCharArray
                            .BftBenEmpeAmt_5 = TELTANORNetBase.QSSHPNET.VarToCOMP3(BftBenEmpeAmt(4), 5, 2).ToCharArray
                            .BftBenEmpeAmt_6 = TELTANORNetBase.QSSHPNET.VarToCOMP3(BftBenEmpeAmt(5), 5, 2).ToCharArray
                            .BftBenEmpeAmt_7 = TELTANORNetBase.QSSHPNET.VarToCOMP3(BftBenEmpeAmt(6), 5, 2).ToCharArray
                            .BftBenEmpeAmt_8 = TELTANORNetBase.QSSHPNET.VarToCOMP3(BftBenEmpeAmt(7), 5, 2).ToCharArray
                            .BftBenEmpeAmt_9 = TELTANORNetBase.QSSHPNET.VarToCOMP3(BftBenEmpeAmt(8), 5, 2).ToCharArray
                            .BftBenEmpeAmt_10 = TELTANORNetBase.QSSHPNET.VarToCOMP3(BftBenEmpeAmt(9), 5, 2).ToCharArray
                            .BftBenEmpeAmt_11 = TELTANORNetBase.QSSHPNET.VarToCOMP3(BftBenEmpeAmt(10), 5, 2).ToCharArray
                            .BftBenEmpeAmt_12 = TELTANORNetBase.QSSHPNET.VarToCOMP3(BftBenEmpeAmt(11), 5, 2).ToCharArray
                            .BftBenEmpeAmt_13 = TELTANORNetBase.QSSHPNET.VarToCOMP3(BftBenEmpeAmt(12), 5, 2).ToCharArray
                            .BftBenEmpeAmt_14 = TELTANORNetBase.QSSHPNET.VarToCOMP3(BftBenEmpeAmt(13), 5, 2).ToCharArray
                            .BftBenEmpeAmt_15 = TELTANORNetBase.QSSHPNET.VarToCOMP3(BftBenEmpeAmt(14), 5, 2).ToCharArray
                            .BftBenEmpeAmt_16 = TELTANORNetBase.QSSHPNET.VarToCOMP3(BftBenEmpeAmt(15), 5, 2).ToCharArray
                            .BftBenEmpeAmt_17 = TELTANORNetBase.QSSHPNET.VarToCOMP3(BftBenEmpeAmt(16), 5, 2).ToCharArray
                            .BftBenEmpeAmt_18 = TELTANORNetBase.QSSHPNET.VarToCOMP3(BftBenEmpeAmt(17), 5, 2).ToCharArray
                            .BftBenEmpeAmt_19 = TELTANORNetBase.QSSHPNET.VarToCOMP3(BftBenEmpeAmt(18), 5, 2).ToCharArray
                            .BftBenEmpeAmt_20 = TELTANORNetBase.QSSHPNET.VarToCOMP3(BftBenEmpeAmt(19), 5, 2).ToCharArray
                            ' The employer amounts read their own array from index 0, separately
                            ' from the employee amounts above.
                            .BftBenEmprAmt_1 = TELTANORNetBase.QSSHPNET.VarToCOMP3(BftBenEmprAmt(0), 5, 2).ToCharArray
                            .BftBenEmprAmt_2 = TELTANORNetBase.QSSHPNET.VarToCOMP3(BftBenEmprAmt(1), 5, 2).ToCharArray
                            .BftBenEmprAmt_3 = TELTANORNetBase.QSSHPNET.VarToCOMP3(BftBenEmprAmt(2), 5, 2).ToCharArray
                            .BftBenEmprAmt_4 = TELTANORNetBase.QSSHPNET.VarToCOMP3(BftBenEmprAmt(3), 5, 2).ToCharArray
                            .BftBenEmprAmt_5 = TELTANORNetBase.QSSHPNET.VarToCOMP3(BftBenEmprAmt(4), 5, 2).ToCharArray
                            .BftBenEmprAmt_6 = TELTANORNetBase.QSSHPNET.VarToCOMP3(BftBenEmprAmt(5), 5, 2).ToCharArray
                            .BftBenEmprAmt_7 = TELTANORNetBase.QSSHPNET.VarToCOMP3(BftBenEmprAmt(6), 5, 2).ToCharArray
                            .BftBenEmprAmt_8 = TELTANORNetBase.QSSHPNET.VarToCOMP3(BftBenEmprAmt(7), 5, 2).ToCharArray
                            .BftBenEmprAmt_9 = TELTANORNetBase.QSSHPNET.VarToCOMP3(BftBenEmprAmt(8), 5, 2).ToCharArray
                            .BftBenEmprAmt_10 = TELTANORNetBase.QSSHPNET.VarToCOMP3(BftBenEmprAmt(9), 5, 2).ToCharArray
                            .BftBenEmprAmt_11 = TELTANORNetBase.QSSHPNET.VarToCOMP3(BftBenEmprAmt(10), 5, 2).ToCharArray
                            .BftBenEmprAmt_12 = TELTANORNetBase.QSSHPNET.VarToCOMP3(BftBenEmprAmt(11), 5, 2).ToCharArray
                            .BftBenEmprAmt_13 = TELTANORNetBase.QSSHPNET.VarToCOMP3(BftBenEmprAmt(12), 5, 2).ToCharArray
                            .BftBenEmprAmt_14 = TELTANORNetBase.QSSHPNET.VarToCOMP3(BftBenEmprAmt(13), 5, 2).ToCharArray
                            .BftBenEmprAmt_15 = TELTANORNetBase.QSSHPNET.VarToCOMP3(BftBenEmprAmt(14), 5, 2).ToCharArray
                            .BftBenEmprAmt_16 = TELTANORNetBase.QSSHPNET.VarToCOMP3(BftBenEmprAmt(15), 5, 2).ToCharArray
                            .BftBenEmprAmt_17 = TELTANORNetBase.QSSHPNET.VarToCOMP3(BftBenEmprAmt(16), 5, 2).ToCharArray
                            .BftBenEmprAmt_18 = TELTANORNetBase.QSSHPNET.VarToCOMP3(BftBenEmprAmt(17), 5, 2).ToCharArray
                            .BftBenEmprAmt_19 = TELTANORNetBase.QSSHPNET.VarToCOMP3(BftBenEmprAmt(18), 5, 2).ToCharArray
                            .BftBenEmprAmt_20 = TELTANORNetBase.QSSHPNET.VarToCOMP3(BftBenEmprAmt(19), 5, 2).ToCharArray
                            ' Both flags stay two characters wide, the same as in the QDBI layout,
                            ' and Nothing becomes two spaces.
                            If BftRfuFlag3 IsNot Nothing Then .BftRfuFlag3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(BftRfuFlag3.PadRight(2), 2).ToCharArray Else .BftRfuFlag3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                            If BftRfuFlag4 IsNot Nothing Then .BftRfuFlag4 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(BftRfuFlag4.PadRight(2), 2).ToCharArray Else .BftRfuFlag4 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                            ' The audit date uses VBDateToCOMP like the start date. Within this
                            ' branch, only the audit time below uses a different converter.
                            .BftAuditDate = TELTANORNetBase.QSSHPNET.VBDateToCOMP(BftAuditDate).ToCharArray
                            ' Audit time uses VarToCOMP with width 6, not the VarToCOMP3 used for
                            ' the bands. The QDBI layout uses width 8.
                            .BftAuditTime = TELTANORNetBase.QSSHPNET.VarToCOMP(BftAuditTime, 6, 0).ToCharArray
                            ' Four characters here against eight in the QDBI layout. PadRight does
                            ' not shorten a longer id.
                            If BftAuditId IsNot Nothing Then .BftAuditId = TELTANORNetBase.QSSHPNET.VBStrToHPStr(BftAuditId.PadRight(4), 4).ToCharArray Else .BftAuditId = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                            ' Built by sHPInt.AsString from the members set above. Members not
                            ' assigned in this branch keep their earlier values.
                            Return sHPInt.AsString
                        End With
                    Catch ex As Exception
                        ' Same reporting as the QDBI branch: the message box appears first, then
                        ' an ApplicationException whose text holds the original message and stack
                        ' trace.
                        MsgBox("Error in public AsString.  Class>BENMGT and structure>M_BEN_FTE_TBL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        ' On failure the rethrown exception is all the caller receives. No partial
                        ' string is returned, even though sHPInt may already hold some of this
                        ' call's values.
                        Throw New System.ApplicationException("Error in public AsString.  Class>BENMGT and structure>M_BEN_FTE_TBL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
            End Select
        End Function
    End Structure
End Class
