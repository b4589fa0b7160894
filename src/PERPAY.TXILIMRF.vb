' Builds one fixed-layout record string from the TXILIMRF values, in one of two layouts picked by
' a format name passed to AsString. The name "QDBI" fills the sQDBIInt buffer, and every other
' name fills sHPInt. In both branches, each date, string and numeric field goes through a QSSHPNET
' conversion in the same field order, and the buffer's own AsString gives the result. The
' six-element arrays (pay codes, Ts values, employee and employer rates and factors) become fields
' numbered _1 to _6. Any failure shows a message box and is then raised again as an
' ApplicationException.
Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase
Partial Public Class PERPAY

    Partial Public Structure TXILIMRF
        Implements IMasterfileRetriever

        ''' <summary>
        ''' Picks the layout by comparing the upper-cased, trimmed name with "QDBI", so " qdbi "
        ''' also takes the first branch. An empty string or any other text falls to Case Else. There
        ''' is no error for an unknown format, so a misspelled name silently produces the other
        ''' layout. Each branch writes all fields before returning, so the returned text always
        ''' reflects the structure's current values.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            Select Case Trim(UCase(DataFormatString))
                Case "QDBI"
                    Try
                        ' Fields are assigned one by one into sQDBIInt, and the With block returns
                        ' that buffer's string once the last field is set. Adding a field to the
                        ' record means adding it to this branch and to the Case Else branch, with
                        ' matching widths or conversion arguments where the layouts agree.
                        With sQDBIInt
                            ' Both dates use the unsigned-number conversion here, while the other
                            ' branch passes the same two dates to VBDateToCOMP. The date values
                            ' are the same in both layouts and only their encoding differs.
                            .TxilimrfEffDate = QSSHPNET.VBDateToHPUnsignedNum(TxilimrfEffDate)
                            .TxilimrfAuditDate = QSSHPNET.VBDateToHPUnsignedNum(TxilimrfAuditDate)
                            ' The audit id is 8 wide in this layout but 4 wide in the other one.
                            ' PadRight only lengthens, so "AB" becomes "AB" plus six spaces. An id
                            ' longer than 8 characters reaches VBStrToHPStr unchanged, with the
                            ' width 8 passed alongside.
                            If Not TxilimrfAuditId Is Nothing Then
                                .TxilimrfAuditId = QSSHPNET.VBStrToHPStr(TxilimrfAuditId.PadRight(8), 8)
                            Else
                                ' A Nothing id becomes eight spaces, so calling PadRight on a null
                                ' string never throws a NullReferenceException. An empty string
                                ' gives the same eight spaces through PadRight.
                                .TxilimrfAuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                            End If
                            If Not TxilimrfComment Is Nothing Then
                                ' Comment fields are 30 wide in both layouts. Nothing becomes 30
                                ' spaces, and shorter text is padded on the right to 30.
                                .TxilimrfComment = QSSHPNET.VBStrToHPStr(TxilimrfComment.PadRight(30), 30)
                            Else
                                .TxilimrfComment = QSSHPNET.VBStrToHPStr(Space(30), 30)
                            End If
                            ' Rates (EeRate, SurvBenRate, ErRate) use the unsigned conversion with
                            ' arguments 0 and 6. Deduction, minimum and minimum-factor values use
                            ' the signed conversion with their own pairs. The same pair goes with
                            ' each field in the other branch as well, so a change to one pair must
                            ' be made in both places.
                            .TxilimrfEeRate = QSSHPNET.VarToHPUnsignedNum(TxilimrfEeRate, 0, 6)
                            .TxilimrfEeDeduct = QSSHPNET.VarToQDBISignedNum(TxilimrfEeDeduct, 5, 2)
                            ' EeMin uses the pair 1 and 5, unlike its neighbours EeDeduct and
                            ' EeMinFactor, which both use 5 and 2.
                            .TxilimrfEeMin = QSSHPNET.VarToQDBISignedNum(TxilimrfEeMin, 1, 5)
                            .TxilimrfEeMinFactor = QSSHPNET.VarToQDBISignedNum(TxilimrfEeMinFactor, 5, 2)
                            .TxilimrfSurvBenRate = QSSHPNET.VarToHPUnsignedNum(TxilimrfSurvBenRate, 0, 6)
                            .TxilimrfErRate = QSSHPNET.VarToHPUnsignedNum(TxilimrfErRate, 0, 6)
                            If Not TxilimrfComment02 Is Nothing Then
                                .TxilimrfComment02 = QSSHPNET.VBStrToHPStr(TxilimrfComment02.PadRight(30), 30)
                            Else
                                .TxilimrfComment02 = QSSHPNET.VBStrToHPStr(Space(30), 30)
                            End If
                            ' Array index 0 feeds field _1, index 5 feeds _6, and so on.
                            ' TxilimrfPayCode must therefore hold at least six elements. A Nothing
                            ' array or a shorter one raises an exception, which the Catch below
                            ' turns into a message box and an ApplicationException. Each Nothing
                            ' element becomes two spaces.
                            If Not TxilimrfPayCode(0) Is Nothing Then
                                .TxilimrfPayCode_1 = QSSHPNET.VBStrToHPStr(TxilimrfPayCode(0).PadRight(2), 2)
                            Else
                                .TxilimrfPayCode_1 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Not TxilimrfPayCode(1) Is Nothing Then
                                .TxilimrfPayCode_2 = QSSHPNET.VBStrToHPStr(TxilimrfPayCode(1).PadRight(2), 2)
                            Else
                                .TxilimrfPayCode_2 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Not TxilimrfPayCode(2) Is Nothing Then
                                .TxilimrfPayCode_3 = QSSHPNET.VBStrToHPStr(TxilimrfPayCode(2).PadRight(2), 2)
                            Else
                                .TxilimrfPayCode_3 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Not TxilimrfPayCode(3) Is Nothing Then
                                .TxilimrfPayCode_4 = QSSHPNET.VBStrToHPStr(TxilimrfPayCode(3).PadRight(2), 2)
                            Else
                                .TxilimrfPayCode_4 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Not TxilimrfPayCode(4) Is Nothing Then
                                .TxilimrfPayCode_5 = QSSHPNET.VBStrToHPStr(TxilimrfPayCode(4).PadRight(2), 2)
                            Else
                                .TxilimrfPayCode_5 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Not TxilimrfPayCode(5) Is Nothing Then
                                .TxilimrfPayCode_6 = QSSHPNET.VBStrToHPStr(TxilimrfPayCode(5).PadRight(2), 2)
                            Else
                                .TxilimrfPayCode_6 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' Ts entries are one character wide. An empty string pads to a single
                            ' space, and a Nothing element is replaced by Space(1), so both give
                            ' the same blank field.
                            If Not TxilimrfTs(0) Is Nothing Then
                                .TxilimrfTs_1 = QSSHPNET.VBStrToHPStr(TxilimrfTs(0).PadRight(1), 1)
                            Else
                                .TxilimrfTs_1 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If Not TxilimrfTs(1) Is Nothing Then
                                .TxilimrfTs_2 = QSSHPNET.VBStrToHPStr(TxilimrfTs(1).PadRight(1), 1)
                            Else
                                .TxilimrfTs_2 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If Not TxilimrfTs(2) Is Nothing Then
                                .TxilimrfTs_3 = QSSHPNET.VBStrToHPStr(TxilimrfTs(2).PadRight(1), 1)
                            Else
                                .TxilimrfTs_3 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If Not TxilimrfTs(3) Is Nothing Then
                                .TxilimrfTs_4 = QSSHPNET.VBStrToHPStr(TxilimrfTs(3).PadRight(1), 1)
                            Else
                                .TxilimrfTs_4 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If Not TxilimrfTs(4) Is Nothing Then
                                .TxilimrfTs_5 = QSSHPNET.VBStrToHPStr(TxilimrfTs(4).PadRight(1), 1)
                            Else
                                .TxilimrfTs_5 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If Not TxilimrfTs(5) Is Nothing Then
                                .TxilimrfTs_6 = QSSHPNET.VBStrToHPStr(TxilimrfTs(5).PadRight(1), 1)
                            Else
                                .TxilimrfTs_6 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Numeric array elements go straight to the conversion with no Nothing
                            ' check, unlike the strings above. Indexes 0 to 5 must still exist, or
                            ' the block fails into the Catch.
                            .TxilimrfEmpeRate_1 = QSSHPNET.VarToHPUnsignedNum(TxilimrfEmpeRate(0), 0, 6)
                            .TxilimrfEmpeRate_2 = QSSHPNET.VarToHPUnsignedNum(TxilimrfEmpeRate(1), 0, 6)
                            .TxilimrfEmpeRate_3 = QSSHPNET.VarToHPUnsignedNum(TxilimrfEmpeRate(2), 0, 6)
                            .TxilimrfEmpeRate_4 = QSSHPNET.VarToHPUnsignedNum(TxilimrfEmpeRate(3), 0, 6)
                            .TxilimrfEmpeRate_5 = QSSHPNET.VarToHPUnsignedNum(TxilimrfEmpeRate(4), 0, 6)
                            .TxilimrfEmpeRate_6 = QSSHPNET.VarToHPUnsignedNum(TxilimrfEmpeRate(5), 0, 6)
                            ' Employee factors use the signed conversion with 1 and 6, while the
                            ' employee rates above use the unsigned conversion with 0 and 6. The
                            ' employer arrays below repeat the same pattern.
                            .TxilimrfEmpeFactor_1 = QSSHPNET.VarToQDBISignedNum(TxilimrfEmpeFactor(0), 1, 6)
                            .TxilimrfEmpeFactor_2 = QSSHPNET.VarToQDBISignedNum(TxilimrfEmpeFactor(1), 1, 6)
                            .TxilimrfEmpeFactor_3 = QSSHPNET.VarToQDBISignedNum(TxilimrfEmpeFactor(2), 1, 6)
                            .TxilimrfEmpeFactor_4 = QSSHPNET.VarToQDBISignedNum(TxilimrfEmpeFactor(3), 1, 6)
                            .TxilimrfEmpeFactor_5 = QSSHPNET.VarToQDBISignedNum(TxilimrfEmpeFactor(4), 1, 6)
                            .TxilimrfEmpeFactor_6 = QSSHPNET.VarToQDBISignedNum(TxilimrfEmpeFactor(5), 1, 6)
                            .TxilimrfEmprRate_1 = QSSHPNET.VarToHPUnsignedNum(TxilimrfEmprRate(0), 0, 6)
                            .TxilimrfEmprRate_2 = QSSHPNET.VarToHPUnsignedNum(TxilimrfEmprRate(1), 0, 6)
                            .TxilimrfEmprRate_3 = QSSHPNET.VarToHPUnsignedNum(TxilimrfEmprRate(2), 0, 6)
                            .TxilimrfEmprRate_4 = QSSHPNET.VarToHPUnsignedNum(TxilimrfEmprRate(3), 0, 6)
                            .TxilimrfEmprRate_5 = QSSHPNET.VarToHPUnsignedNum(TxilimrfEmprRate(4), 0, 6)
                            .TxilimrfEmprRate_6 = QSSHPNET.VarToHPUnsignedNum(TxilimrfEmprRate(5), 0, 6)
                            ' Employer factors mirror the employee factors exactly, with the same
                            ' signed conversion and the same pair 1 and 6 for each of the six
                            ' slots.
                            .TxilimrfEmprFactor_1 = QSSHPNET.VarToQDBISignedNum(TxilimrfEmprFactor(0), 1, 6)
                            .TxilimrfEmprFactor_2 = QSSHPNET.VarToQDBISignedNum(TxilimrfEmprFactor(1), 1, 6)
                            .TxilimrfEmprFactor_3 = QSSHPNET.VarToQDBISignedNum(TxilimrfEmprFactor(2), 1, 6)
                            .TxilimrfEmprFactor_4 = QSSHPNET.VarToQDBISignedNum(TxilimrfEmprFactor(3), 1, 6)
                            .TxilimrfEmprFactor_5 = QSSHPNET.VarToQDBISignedNum(TxilimrfEmprFactor(4), 1, 6)
                            .TxilimrfEmprFactor_6 = QSSHPNET.VarToQDBISignedNum(TxilimrfEmprFactor(5), 1, 6)
                            ' The Return sits inside the With and the Try, so a failure in any
                            ' earlier field assignment skips it and goes to the Catch. No partly
                            ' built string is ever returned.
                            Return sQDBIInt.AsString
                        End With
                    Catch Except As Exception
                        ' MsgBox shows a modal dialog, so the calling thread waits until it is
                        ' dismissed before the exception is raised. The new ApplicationException
                        ' carries the original message and stack trace only as text, not as
                        ' InnerException, so callers can't catch by the original exception type.
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>TXILIMRF.  message>" & Except.Message.ToString & "<stacktrace>" & Except.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>TXILIMRF.  message>" & Except.Message.ToString & "<stacktrace>" & Except.StackTrace.ToString)
                    End Try
                ' Every format name other than "QDBI" lands here, including an empty string. Field
                ' order matches the first branch, but dates and numbers use the COMP-family
                ' conversions and the audit id width differs.
                Case Else
                    Try
                        With sHPInt
                            ' Dates go through VBDateToCOMP instead of the unsigned-number
                            ' conversion used in the QDBI branch.
                            .TxilimrfEffDate = QSSHPNET.VBDateToCOMP(TxilimrfEffDate)
                            .TxilimrfAuditDate = QSSHPNET.VBDateToCOMP(TxilimrfAuditDate)
                            If Not TxilimrfAuditId Is Nothing Then
                                ' The audit id is 4 wide here. A 6-character id passes PadRight(4)
                                ' unchanged, with the width 4 given to VBStrToHPStr beside it. A
                                ' Nothing id becomes four spaces.
                                .TxilimrfAuditId = QSSHPNET.VBStrToHPStr(TxilimrfAuditId.PadRight(4), 4)
                            Else
                                .TxilimrfAuditId = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If
                            If Not TxilimrfComment Is Nothing Then
                                .TxilimrfComment = QSSHPNET.VBStrToHPStr(TxilimrfComment.PadRight(30), 30)
                            Else
                                .TxilimrfComment = QSSHPNET.VBStrToHPStr(Space(30), 30)
                            End If
                            ' Single rates use VarToCOMP with 0 and 6. EeDeduct, EeMin and
                            ' EeMinFactor use VarToCOMP3 with the same pairs as in the QDBI
                            ' branch, (5,2), (1,5) and (5,2).
                            .TxilimrfEeRate = QSSHPNET.VarToCOMP(TxilimrfEeRate, 0, 6)
                            .TxilimrfEeDeduct = QSSHPNET.VarToCOMP3(TxilimrfEeDeduct, 5, 2)
                            .TxilimrfEeMin = QSSHPNET.VarToCOMP3(TxilimrfEeMin, 1, 5)
                            .TxilimrfEeMinFactor = QSSHPNET.VarToCOMP3(TxilimrfEeMinFactor, 5, 2)
                            .TxilimrfSurvBenRate = QSSHPNET.VarToCOMP(TxilimrfSurvBenRate, 0, 6)
                            .TxilimrfErRate = QSSHPNET.VarToCOMP(TxilimrfErRate, 0, 6)
                            ' Comment02 gets the same 30-wide padding and Nothing handling as the
                            ' first comment.
                            If Not TxilimrfComment02 Is Nothing Then
                                .TxilimrfComment02 = QSSHPNET.VBStrToHPStr(TxilimrfComment02.PadRight(30), 30)
                            Else
                                .TxilimrfComment02 = QSSHPNET.VBStrToHPStr(Space(30), 30)
                            End If
                            ' Pay codes use the same 2-wide padding and the same index-to-suffix
                            ' mapping as the QDBI branch. The six-element requirement on
                            ' TxilimrfPayCode applies here too.
                            If Not TxilimrfPayCode(0) Is Nothing Then
                                .TxilimrfPayCode_1 = QSSHPNET.VBStrToHPStr(TxilimrfPayCode(0).PadRight(2), 2)
                            Else
                                .TxilimrfPayCode_1 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Not TxilimrfPayCode(1) Is Nothing Then
                                .TxilimrfPayCode_2 = QSSHPNET.VBStrToHPStr(TxilimrfPayCode(1).PadRight(2), 2)
                            Else
                                .TxilimrfPayCode_2 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Not TxilimrfPayCode(2) Is Nothing Then
                                .TxilimrfPayCode_3 = QSSHPNET.VBStrToHPStr(TxilimrfPayCode(2).PadRight(2), 2)
                            Else
                                .TxilimrfPayCode_3 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Not TxilimrfPayCode(3) Is Nothing Then
                                .TxilimrfPayCode_4 = QSSHPNET.VBStrToHPStr(TxilimrfPayCode(3).PadRight(2), 2)
                            Else
                                .TxilimrfPayCode_4 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Not TxilimrfPayCode(4) Is Nothing Then
                                .TxilimrfPayCode_5 = QSSHPNET.VBStrToHPStr(TxilimrfPayCode(4).PadRight(2), 2)
                            Else
                                .TxilimrfPayCode_5 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Not TxilimrfPayCode(5) Is Nothing Then
                                .TxilimrfPayCode_6 = QSSHPNET.VBStrToHPStr(TxilimrfPayCode(5).PadRight(2), 2)
                            Else
                                .TxilimrfPayCode_6 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' Ts handling matches the QDBI branch: 1 wide, with Nothing replaced
                            ' by a single space.
                            If Not TxilimrfTs(0) Is Nothing Then
                                .TxilimrfTs_1 = QSSHPNET.VBStrToHPStr(TxilimrfTs(0).PadRight(1), 1)
                            Else
                                .TxilimrfTs_1 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If Not TxilimrfTs(1) Is Nothing Then
                                .TxilimrfTs_2 = QSSHPNET.VBStrToHPStr(TxilimrfTs(1).PadRight(1), 1)
                            Else
                                .TxilimrfTs_2 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If Not TxilimrfTs(2) Is Nothing Then
                                .TxilimrfTs_3 = QSSHPNET.VBStrToHPStr(TxilimrfTs(2).PadRight(1), 1)
                            Else
                                .TxilimrfTs_3 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If Not TxilimrfTs(3) Is Nothing Then
                                .TxilimrfTs_4 = QSSHPNET.VBStrToHPStr(TxilimrfTs(3).PadRight(1), 1)
                            Else
                                .TxilimrfTs_4 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If Not TxilimrfTs(4) Is Nothing Then
                                .TxilimrfTs_5 = QSSHPNET.VBStrToHPStr(TxilimrfTs(4).PadRight(1), 1)
                            Else
                                .TxilimrfTs_5 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If Not TxilimrfTs(5) Is Nothing Then
                                .TxilimrfTs_6 = QSSHPNET.VBStrToHPStr(TxilimrfTs(5).PadRight(1), 1)
                            Else
                                .TxilimrfTs_6 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' In this layout all four numeric arrays use VarToCOMP, including the
                            ' factors, whereas the QDBI branch used a signed conversion for the
                            ' factors. The argument pairs are unchanged: 0 and 6 for rates, 1 and
                            ' 6 for factors.
                            .TxilimrfEmpeRate_1 = QSSHPNET.VarToCOMP(TxilimrfEmpeRate(0), 0, 6)
                            .TxilimrfEmpeRate_2 = QSSHPNET.VarToCOMP(TxilimrfEmpeRate(1), 0, 6)
                            .TxilimrfEmpeRate_3 = QSSHPNET.VarToCOMP(TxilimrfEmpeRate(2), 0, 6)
                            .TxilimrfEmpeRate_4 = QSSHPNET.VarToCOMP(TxilimrfEmpeRate(3), 0, 6)
                            .TxilimrfEmpeRate_5 = QSSHPNET.VarToCOMP(TxilimrfEmpeRate(4), 0, 6)
                            .TxilimrfEmpeRate_6 = QSSHPNET.VarToCOMP(TxilimrfEmpeRate(5), 0, 6)
                            .TxilimrfEmpeFactor_1 = QSSHPNET.VarToCOMP(TxilimrfEmpeFactor(0), 1, 6)
                            .TxilimrfEmpeFactor_2 = QSSHPNET.VarToCOMP(TxilimrfEmpeFactor(1), 1, 6)
                            .TxilimrfEmpeFactor_3 = QSSHPNET.VarToCOMP(TxilimrfEmpeFactor(2), 1, 6)
                            .TxilimrfEmpeFactor_4 = QSSHPNET.VarToCOMP(TxilimrfEmpeFactor(3), 1, 6)
                            .TxilimrfEmpeFactor_5 = QSSHPNET.VarToCOMP(TxilimrfEmpeFactor(4), 1, 6)
                            .TxilimrfEmpeFactor_6 = QSSHPNET.VarToCOMP(TxilimrfEmpeFactor(5), 1, 6)
                            .TxilimrfEmprRate_1 = QSSHPNET.VarToCOMP(TxilimrfEmprRate(0), 0, 6)
                            .TxilimrfEmprRate_2 = QSSHPNET.VarToCOMP(TxilimrfEmprRate(1), 0, 6)
                            .TxilimrfEmprRate_3 = QSSHPNET.VarToCOMP(TxilimrfEmprRate(2), 0, 6)
                            .TxilimrfEmprRate_4 = QSSHPNET.VarToCOMP(TxilimrfEmprRate(3), 0, 6)
                            .TxilimrfEmprRate_5 = QSSHPNET.VarToCOMP(TxilimrfEmprRate(4), 0, 6)
                            .TxilimrfEmprRate_6 = QSSHPNET.VarToCOMP(TxilimrfEmprRate(5), 0, 6)
                            ' Employer factors follow the employee factors above, using VarToCOMP
                            ' with 1 and 6 for each of slots 1 to 6.
                            .TxilimrfEmprFactor_1 = QSSHPNET.VarToCOMP(TxilimrfEmprFactor(0), 1, 6)
                            .TxilimrfEmprFactor_2 = QSSHPNET.VarToCOMP(TxilimrfEmprFactor(1), 1, 6)
                            .TxilimrfEmprFactor_3 = QSSHPNET.VarToCOMP(TxilimrfEmprFactor(2), 1, 6)
                            .TxilimrfEmprFactor_4 = QSSHPNET.VarToCOMP(TxilimrfEmprFactor(3), 1, 6)
                            .TxilimrfEmprFactor_5 = QSSHPNET.VarToCOMP(TxilimrfEmprFactor(4), 1, 6)
                            .TxilimrfEmprFactor_6 = QSSHPNET.VarToCOMP(TxilimrfEmprFactor(5), 1, 6)
                            ' Returns the sHPInt buffer's string only after every field has been
                            ' assigned, just as the QDBI branch does with sQDBIInt.
                            Return sHPInt.AsString
                        End With
                    Catch Except As Exception
                        ' Error handling is the same as in the QDBI branch, including the same
                        ' message text. A message box alone therefore doesn't tell which layout
                        ' was being built.
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>TXILIMRF.  message>" & Except.Message.ToString & "<stacktrace>" & Except.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>TXILIMRF.  message>" & Except.Message.ToString & "<stacktrace>" & Except.StackTrace.ToString)
                    End Try
            End Select
        End Function

    End Structure

End Class
