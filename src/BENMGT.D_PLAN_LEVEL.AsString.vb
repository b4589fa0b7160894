' Turns one D_PLAN_LEVEL record into a fixed-width string in one of two layouts, chosen by a
' format name passed to AsString. The method copies each value of the structure into a layout
' buffer, either sQDBIInt or sHPInt. Text values are padded to a set width, and numbers and dates
' go through QSSHPNET converters with set widths and scales. The method then returns that buffer's
' own AsString. The layouts mostly match, but they differ in BplDist, BplAuditId, the numeric and
' date encoders, and whether BplRfu is written. The buffers are members, so each call rewrites the
' fields it sets before reading the buffer back.
Imports LorroZo.TELTANORNetBase

Partial Public Class BENMGT

    Partial Public Structure D_PLAN_LEVEL
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Implements the interface's AsString, so callers holding an IMasterfileRetriever reach
        ''' this method without knowing the structure type. The result is set by assigning to the
        ''' function name inside each branch.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            ' Trimming and upper-casing first means " qdbi " or "Qdbi" still selects the QDBI
            ' layout; any other text, including an empty string, falls to the second layout.
            Dim sDataFormatString As String = Trim(UCase(DataFormatString))
            ' The QDBI branch fills sQDBIInt; each assignment below replaces one buffer field, so
            ' the order of the lines does not change the resulting string.
            If sDataFormatString = "QDBI" Then
                Try
                    ' The With block targets the sQDBIInt member, so the values written here stay
                    ' in it after the call returns.
                    With sQDBIInt
                        ' Each text field follows one pattern: Nothing becomes spaces of the field
                        ' width, otherwise the value is right-padded to that width. PadRight never
                        ' shortens, so an over-long value reaches the converter at full length and
                        ' only the converter's width argument limits it.
                        If Not (BplDist Is Nothing) Then
                            ' Unlike the HP layout, BplDist here is three wide and goes through
                            ' InflateString with "0" as an argument instead of VBStrToHPStr.
                            .BplDist = CType(QSSHPNET.InflateString(BplDist.PadRight(3), 3, "0", False), Char())
                        Else
                            .BplDist = CType(QSSHPNET.InflateString(Space(3), 3, "0", False), Char())
                        End If

                        If Not (BplPlan Is Nothing) Then
                            ' Example: BplPlan "AB" is padded to "AB  " (four characters) before
                            ' conversion; a Nothing plan becomes four spaces.
                            .BplPlan = CType(QSSHPNET.VBStrToHPStr(BplPlan.PadRight(4), 4), Char())
                        Else
                            .BplPlan = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                        End If

                        If Not (BplLevel Is Nothing) Then
                            .BplLevel = CType(QSSHPNET.VBStrToHPStr(BplLevel.PadRight(4), 4), Char())
                        Else
                            .BplLevel = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                        End If

                        ' Dates are not checked for Nothing like the strings; they are passed
                        ' straight to the QDBI date encoder.
                        .BplDateStart = CType(QSSHPNET.VBDateToHPUnsignedNum(BplDateStart), Char())
                        .BplDateEnd = CType(QSSHPNET.VBDateToHPUnsignedNum(BplDateEnd), Char())
                        ' Money amounts use width 5 and scale 2 in both layouts; only the encoder
                        ' differs (QDBI signed here, COMP3 in the HP branch).
                        .BplEmpeAmount = CType(QSSHPNET.VarToQDBISignedNum(BplEmpeAmount, 5, 2), Char())
                        .BplEmprAmount = CType(QSSHPNET.VarToQDBISignedNum(BplEmprAmount, 5, 2), Char())

                        If Not (BplEmpeAmtFlag Is Nothing) Then
                            .BplEmpeAmtFlag = CType(QSSHPNET.VBStrToHPStr(BplEmpeAmtFlag.PadRight(1), 1), Char())
                        Else
                            .BplEmpeAmtFlag = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If

                        If Not (BplEmprAmtFlag Is Nothing) Then
                            .BplEmprAmtFlag = CType(QSSHPNET.VBStrToHPStr(BplEmprAmtFlag.PadRight(1), 1), Char())
                        Else
                            .BplEmprAmtFlag = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If

                        If Not (BplBuNo Is Nothing) Then
                            .BplBuNo = CType(QSSHPNET.VBStrToHPStr(BplBuNo.PadRight(2), 2), Char())
                        Else
                            .BplBuNo = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If

                        If Not (BplAllocOpt Is Nothing) Then
                            .BplAllocOpt = CType(QSSHPNET.VBStrToHPStr(BplAllocOpt.PadRight(2), 2), Char())
                        Else
                            .BplAllocOpt = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If

                        If Not (BplAllocExt Is Nothing) Then
                            .BplAllocExt = CType(QSSHPNET.VBStrToHPStr(BplAllocExt.PadRight(2), 2), Char())
                        Else
                            .BplAllocExt = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If

                        If Not (BplVdNo Is Nothing) Then
                            .BplVdNo = CType(QSSHPNET.VBStrToHPStr(BplVdNo.PadRight(4), 4), Char())
                        Else
                            .BplVdNo = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                        End If

                        If Not (BplVdType Is Nothing) Then
                            .BplVdType = CType(QSSHPNET.VBStrToHPStr(BplVdType.PadRight(2), 2), Char())
                        Else
                            .BplVdType = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If

                        If Not (BplEmpeDontLoad Is Nothing) Then
                            .BplEmpeDontLoad = CType(QSSHPNET.VBStrToHPStr(BplEmpeDontLoad.PadRight(1), 1), Char())
                        Else
                            .BplEmpeDontLoad = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If

                        If Not (BplEmprDontLoad Is Nothing) Then
                            .BplEmprDontLoad = CType(QSSHPNET.VBStrToHPStr(BplEmprDontLoad.PadRight(1), 1), Char())
                        Else
                            .BplEmprDontLoad = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If

                        If Not (BplPlanType Is Nothing) Then
                            .BplPlanType = CType(QSSHPNET.VBStrToHPStr(BplPlanType.PadRight(2), 2), Char())
                        Else
                            .BplPlanType = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If

                        If Not (BplSubjectivity Is Nothing) Then
                            .BplSubjectivity = CType(QSSHPNET.VBStrToHPStr(BplSubjectivity.PadRight(2), 2), Char())
                        Else
                            .BplSubjectivity = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If

                        ' BplMaxAmount and BplBalAmount use the same 5,2 signed encoding as the
                        ' employee and employer amounts above.
                        .BplMaxAmount = CType(QSSHPNET.VarToQDBISignedNum(BplMaxAmount, 5, 2), Char())
                        .BplBalAmount = CType(QSSHPNET.VarToQDBISignedNum(BplBalAmount, 5, 2), Char())
                        .BplAuditDate = CType(QSSHPNET.VBDateToHPUnsignedNum(BplAuditDate), Char())
                        ' Audit time uses width 8 with scale 0, an integer count, unlike the 5,2
                        ' money fields.
                        .BplAuditTime = CType(QSSHPNET.VarToHPUnsignedNum(BplAuditTime, 8, 0), Char())

                        ' BplAuditId is eight wide in this layout but four wide in the HP layout,
                        ' so the same id can be cut short in one output and not the other.
                        If Not (BplAuditId Is Nothing) Then
                            .BplAuditId = CType(QSSHPNET.VBStrToHPStr(BplAuditId.PadRight(8), 8), Char())
                        Else
                            .BplAuditId = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If

                        If Not (BplBillingBasis Is Nothing) Then
                            .BplBillingBasis = CType(QSSHPNET.VBStrToHPStr(BplBillingBasis.PadRight(2), 2), Char())
                        Else
                            .BplBillingBasis = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If

                        If Not (BplInvCycle Is Nothing) Then
                            .BplInvCycle = CType(QSSHPNET.VBStrToHPStr(BplInvCycle.PadRight(2), 2), Char())
                        Else
                            .BplInvCycle = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If

                        ' Invoice amounts share the 5,2 signed encoding used for the other money
                        ' values.
                        .BplInvAmount = CType(QSSHPNET.VarToQDBISignedNum(BplInvAmount, 5, 2), Char())
                        .BplInvOverAmount = CType(QSSHPNET.VarToQDBISignedNum(BplInvOverAmount, 5, 2), Char())

                        If Not (BplAgeLow Is Nothing) Then
                            .BplAgeLow = CType(QSSHPNET.VBStrToHPStr(BplAgeLow.PadRight(2), 2), Char())
                        Else
                            .BplAgeLow = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If

                        If Not (BplAgeHigh Is Nothing) Then
                            .BplAgeHigh = CType(QSSHPNET.VBStrToHPStr(BplAgeHigh.PadRight(2), 2), Char())
                        Else
                            .BplAgeHigh = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If

                        ' Benefit limits and the increment are unsigned with width 7 and scale 0
                        ' here, while the HP branch sends them through VarToCOMP3.
                        .BplMinBenefit = CType(QSSHPNET.VarToHPUnsignedNum(BplMinBenefit, 7, 0), Char())
                        .BplMaxBenefit = CType(QSSHPNET.VarToHPUnsignedNum(BplMaxBenefit, 7, 0), Char())

                        If Not (BplMaxBenMulti Is Nothing) Then
                            .BplMaxBenMulti = CType(QSSHPNET.VBStrToHPStr(BplMaxBenMulti.PadRight(2), 2), Char())
                        Else
                            .BplMaxBenMulti = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If

                        .BplIncrement = CType(QSSHPNET.VarToHPUnsignedNum(BplIncrement, 7, 0), Char())
                        ' The record string comes from the buffer's own AsString; this method adds
                        ' no separators, so field positions depend entirely on the buffer's
                        ' layout.
                        AsString = sQDBIInt.AsString
                    End With
                Catch ex As Exception
                    ' MsgBox opens a modal dialog, so in a desktop process the call waits until
                    ' the dialog is dismissed before the exception is raised.
                    MsgBox("Error in public AsString.  Class>BENMGT and structure>D_PLAN_LEVEL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    ' The new ApplicationException carries the original message and stack trace
                    ' only as text; the original exception is not attached as an inner exception,
                    ' so callers can't catch it by its original type.
                    Throw New System.ApplicationException("Error in public AsString.  Class>BENMGT and structure>D_PLAN_LEVEL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                ' The HP branch fills sHPInt instead, using the same field order but different
                ' widths and encoders for several fields.
                Try
                    With sHPInt
                        If Not (BplDist Is Nothing) Then
                            ' BplDist is two wide here and uses VBStrToHPStr, while the QDBI
                            ' branch makes it three wide through InflateString.
                            .BplDist = CType(QSSHPNET.VBStrToHPStr(BplDist.PadRight(2), 2), Char())
                        Else
                            .BplDist = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If

                        If Not (BplPlan Is Nothing) Then
                            .BplPlan = CType(QSSHPNET.VBStrToHPStr(BplPlan.PadRight(4), 4), Char())
                        Else
                            .BplPlan = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                        End If

                        If Not (BplLevel Is Nothing) Then
                            .BplLevel = CType(QSSHPNET.VBStrToHPStr(BplLevel.PadRight(4), 4), Char())
                        Else
                            .BplLevel = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                        End If

                        ' Dates use the COMP encoder in this layout instead of the unsigned
                        ' encoder used for QDBI.
                        .BplDateStart = CType(QSSHPNET.VBDateToCOMP(BplDateStart), Char())
                        .BplDateEnd = CType(QSSHPNET.VBDateToCOMP(BplDateEnd), Char())
                        ' Amounts keep width 5 and scale 2 but are encoded by VarToCOMP3, so for
                        ' the same value the bytes differ from the QDBI output.
                        .BplEmpeAmount = CType(QSSHPNET.VarToCOMP3(BplEmpeAmount, 5, 2), Char())
                        .BplEmprAmount = CType(QSSHPNET.VarToCOMP3(BplEmprAmount, 5, 2), Char())

                        If Not (BplEmpeAmtFlag Is Nothing) Then
                            .BplEmpeAmtFlag = CType(QSSHPNET.VBStrToHPStr(BplEmpeAmtFlag.PadRight(1), 1), Char())
                        Else
                            .BplEmpeAmtFlag = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If

                        If Not (BplEmprAmtFlag Is Nothing) Then
                            .BplEmprAmtFlag = CType(QSSHPNET.VBStrToHPStr(BplEmprAmtFlag.PadRight(1), 1), Char())
                        Else
                            .BplEmprAmtFlag = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If

                        If Not (BplBuNo Is Nothing) Then
                            .BplBuNo = CType(QSSHPNET.VBStrToHPStr(BplBuNo.PadRight(2), 2), Char())
                        Else
                            .BplBuNo = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If

                        If Not (BplAllocOpt Is Nothing) Then
                            .BplAllocOpt = CType(QSSHPNET.VBStrToHPStr(BplAllocOpt.PadRight(2), 2), Char())
                        Else
                            .BplAllocOpt = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If

                        If Not (BplAllocExt Is Nothing) Then
                            .BplAllocExt = CType(QSSHPNET.VBStrToHPStr(BplAllocExt.PadRight(2), 2), Char())
                        Else
                            .BplAllocExt = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If

                        If Not (BplVdNo Is Nothing) Then
                            .BplVdNo = CType(QSSHPNET.VBStrToHPStr(BplVdNo.PadRight(4), 4), Char())
                        Else
                            .BplVdNo = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                        End If

                        If Not (BplVdType Is Nothing) Then
                            .BplVdType = CType(QSSHPNET.VBStrToHPStr(BplVdType.PadRight(2), 2), Char())
                        Else
                            .BplVdType = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If

                        If Not (BplEmpeDontLoad Is Nothing) Then
                            .BplEmpeDontLoad = CType(QSSHPNET.VBStrToHPStr(BplEmpeDontLoad.PadRight(1), 1), Char())
                        Else
                            .BplEmpeDontLoad = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If

                        If Not (BplEmprDontLoad Is Nothing) Then
                            .BplEmprDontLoad = CType(QSSHPNET.VBStrToHPStr(BplEmprDontLoad.PadRight(1), 1), Char())
                        Else
                            .BplEmprDontLoad = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If

                        If Not (BplPlanType Is Nothing) Then
                            .BplPlanType = CType(QSSHPNET.VBStrToHPStr(BplPlanType.PadRight(2), 2), Char())
                        Else
                            .BplPlanType = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If

                        If Not (BplSubjectivity Is Nothing) Then
                            .BplSubjectivity = CType(QSSHPNET.VBStrToHPStr(BplSubjectivity.PadRight(2), 2), Char())
                        Else
                            .BplSubjectivity = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If

                        .BplMaxAmount = CType(QSSHPNET.VarToCOMP3(BplMaxAmount, 5, 2), Char())
                        .BplBalAmount = CType(QSSHPNET.VarToCOMP3(BplBalAmount, 5, 2), Char())
                        .BplAuditDate = CType(QSSHPNET.VBDateToCOMP(BplAuditDate), Char())
                        ' Audit time uses VarToCOMP here, not VarToCOMP3 like the amounts, still
                        ' with width 8 and scale 0.
                        .BplAuditTime = CType(QSSHPNET.VarToCOMP(BplAuditTime, 8, 0), Char())

                        If Not (BplAuditId Is Nothing) Then
                            ' Only four characters are kept for BplAuditId in this layout;
                            ' "ABCDEFGH" is passed unpadded at eight characters with a width of 4.
                            .BplAuditId = CType(QSSHPNET.VBStrToHPStr(BplAuditId.PadRight(4), 4), Char())
                        Else
                            .BplAuditId = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                        End If

                        If Not (BplBillingBasis Is Nothing) Then
                            .BplBillingBasis = CType(QSSHPNET.VBStrToHPStr(BplBillingBasis.PadRight(2), 2), Char())
                        Else
                            .BplBillingBasis = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If

                        If Not (BplInvCycle Is Nothing) Then
                            .BplInvCycle = CType(QSSHPNET.VBStrToHPStr(BplInvCycle.PadRight(2), 2), Char())
                        Else
                            .BplInvCycle = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If

                        .BplInvAmount = CType(QSSHPNET.VarToCOMP3(BplInvAmount, 5, 2), Char())
                        .BplInvOverAmount = CType(QSSHPNET.VarToCOMP3(BplInvOverAmount, 5, 2), Char())

                        If Not (BplAgeLow Is Nothing) Then
                            .BplAgeLow = CType(QSSHPNET.VBStrToHPStr(BplAgeLow.PadRight(2), 2), Char())
                        Else
                            .BplAgeLow = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If

                        If Not (BplAgeHigh Is Nothing) Then
                            .BplAgeHigh = CType(QSSHPNET.VBStrToHPStr(BplAgeHigh.PadRight(2), 2), Char())
                        Else
                            .BplAgeHigh = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If

                        ' Benefit limits use VarToCOMP3 with width 7 and scale 0 in this layout,
                        ' where QDBI uses the unsigned encoder.
                        .BplMinBenefit = CType(QSSHPNET.VarToCOMP3(BplMinBenefit, 7, 0), Char())
                        .BplMaxBenefit = CType(QSSHPNET.VarToCOMP3(BplMaxBenefit, 7, 0), Char())

                        If Not (BplMaxBenMulti Is Nothing) Then
                            .BplMaxBenMulti = CType(QSSHPNET.VBStrToHPStr(BplMaxBenMulti.PadRight(2), 2), Char())
                        Else
                            .BplMaxBenMulti = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If

                        ' BplIncrement follows the same 7,0 encoding as the benefit limits above
                        ' it.
                        .BplIncrement = CType(QSSHPNET.VarToCOMP3(BplIncrement, 7, 0), Char())

                        ' BplRfu is written only in this layout; it is fifty characters,
                        ' space-filled when Nothing, and the QDBI branch never touches it.
                        If Not (BplRfu Is Nothing) Then
                            .BplRfu = CType(QSSHPNET.VBStrToHPStr(BplRfu.PadRight(50), 50), Char())
                        Else
                            .BplRfu = CType(QSSHPNET.VBStrToHPStr(Space(50), 50), Char())
                        End If

                        ' The result is read only after every field, including BplRfu, is set, so
                        ' the string reflects this call's values and none left from an earlier
                        ' call.
                        AsString = sHPInt.AsString
                    End With
                Catch ex As Exception
                    ' Same handling as the QDBI branch: a modal message, then an
                    ' ApplicationException holding the message and stack trace as text.
                    MsgBox("Error in public AsString.  Class>BENMGT and structure>D_PLAN_LEVEL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in public AsString.  Class>BENMGT and structure>D_PLAN_LEVEL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function
    End Structure

End Class
