' Turns one D_PERS_RATES value into a fixed-layout record string in one of two encodings, chosen
' by the format name passed to AsString. Each public field goes through a QSSHPNET converter and
' is written into either sQDBIInt or sHPInt. That object's own AsString then gives the result, so
' whichever one was filled holds the last record written until the next call overwrites it.
' Strings are right-padded to fixed widths, with Nothing becoming spaces. Any failure is shown in
' a message box and rethrown as an ApplicationException.
Imports LorroZo.TELTANORNetBase

Partial Public Class RETSYS
    Partial Public Structure D_PERS_RATES
        Implements TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Written at width 3 through InflateString in the QDBI layout, but at width 2 through
        ''' VBStrToHPStr in the other layout.
        ''' </summary>
        Public DprDiNo As String
        ''' <summary>
        ''' Only the non-QDBI branch of AsString writes this field.
        ''' </summary>
        Public DprDistNo As String
        Public DprRateId As String
        Public DprRateIdType As String
        Public DprBeginDate As Date
        Public DprEndDate As Date
        ''' <summary>
        ''' Several rate fields are typed Object, so the converter receives whatever was assigned,
        ''' including Nothing.
        ''' </summary>
        Public DprEeRate As Object
        Public DprEeDeduct As Double
        Public DprEeMin As Double
        Public DprEeMinFactor As Object
        Public DprSurvBenRate As Double
        Public DprErRate As Object
        ''' <summary>
        ''' VBFixedArray(2) gives bounds 0 to 2, three elements, but does not allocate. AsString
        ''' indexes every element, so these arrays must be created before it is called or the
        ''' indexing throws.
        ''' </summary>
        <VBFixedArray(2), ArraySize(2)> Public DprMaxRateType() As String
        <VBFixedArray(2), ArraySize(2)> Public DprMaxAmount() As Double
        Public DprRfuX36 As String
        Public DprRevLimitRate As Object
        Public DprRevLimitRedRate As Object
        ''' <summary>
        ''' Bounds 0 to 3, so four rate slots, each written as DprRfuRates_1 to _4.
        ''' </summary>
        <VBFixedArray(3), ArraySize(3)> Public DprRfuRates() As Object
        ''' <summary>
        ''' Bounds 0 to 5, so six amount slots, each written as DprRfuAmounts_1 to _6.
        ''' </summary>
        <VBFixedArray(5), ArraySize(5)> Public DprRfuAmounts() As Double
        ''' <summary>
        ''' Padded to 8 characters in the QDBI layout but to 4 in the other layout.
        ''' </summary>
        Public DprAuditId As String
        Public DprAuditDate As Date
        ''' <summary>
        ''' Passed with the arguments 8, 0 to an unsigned converter in the QDBI layout and to
        ''' VarToCOMP in the other layout.
        ''' </summary>
        Public DprAuditTime As Integer

        ''' <summary>
        ''' Builds the whole record on each call. The same field set and argument pairs appear in
        ''' both branches except for DiNo, DistNo, AuditId and AuditTime, so a new field must be
        ''' added to both branches.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.AsString

            Dim lDataFormatStringUpper As String

            ' Trimming and upper-casing make " qdbi" select the QDBI branch. Any other value,
            ' including an empty string or Nothing, falls to the else branch.
            lDataFormatStringUpper = Trim(UCase(DataFormatString))

            If lDataFormatStringUpper = "QDBI" Then
                Try
                    ' Every assignment in this block writes into sQDBIInt in place, and its
                    ' AsString is read only after all the fields are set.
                    With sQDBIInt
                        If DprDiNo IsNot Nothing Then
                            ' A Nothing value is replaced by three spaces before inflation, so the
                            ' converter always gets a string.
                            .DprDiNo = QSSHPNET.InflateString((DprDiNo).PadRight(3), 3, "0", False)
                        Else
                            .DprDiNo = QSSHPNET.InflateString(Space(3), 3, "0", False)
                        End If
                        If DprRateId IsNot Nothing Then
                            ' PadRight only lengthens: "AB" becomes "AB  ", while a value longer
                            ' than 4 reaches VBStrToHPStr at full length.
                            .DprRateId = QSSHPNET.VBStrToHPStr((DprRateId).PadRight(4), 4)
                        Else
                            .DprRateId = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If
                        If DprRateIdType IsNot Nothing Then
                            .DprRateIdType = QSSHPNET.VBStrToHPStr((DprRateIdType).PadRight(2), 2)
                        Else
                            .DprRateIdType = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        ' Dates use the QDBI unsigned-number converter here. The other branch uses
                        ' VBDateToCOMP for the same fields.
                        .DprBeginDate = QSSHPNET.VBDateToHPUnsignedNum(DprBeginDate)
                        .DprEndDate = QSSHPNET.VBDateToHPUnsignedNum(DprEndDate)
                        ' Rate-like fields pass 0, 7 and amount-like fields pass 5, 2. The pairs
                        ' match field for field in the other branch.
                        .DprEeRate = QSSHPNET.VarToQDBISignedNum(DprEeRate, 0, 7)
                        .DprEeDeduct = QSSHPNET.VarToQDBISignedNum(DprEeDeduct, 5, 2)
                        .DprEeMin = QSSHPNET.VarToQDBISignedNum(DprEeMin, 5, 2)
                        .DprEeMinFactor = QSSHPNET.VarToQDBISignedNum(DprEeMinFactor, 0, 7)
                        .DprSurvBenRate = QSSHPNET.VarToQDBISignedNum(DprSurvBenRate, 5, 2)
                        .DprErRate = QSSHPNET.VarToQDBISignedNum(DprErRate, 0, 7)
                        ' Each slot is checked separately, so an array with some Nothing entries
                        ' still yields blanks for those slots.
                        If DprMaxRateType(0) IsNot Nothing Then
                            .DprMaxRateType_1 = QSSHPNET.VBStrToHPStr((DprMaxRateType(0)).PadRight(2), 2)
                        Else
                            .DprMaxRateType_1 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If DprMaxRateType(1) IsNot Nothing Then
                            .DprMaxRateType_2 = QSSHPNET.VBStrToHPStr((DprMaxRateType(1)).PadRight(2), 2)
                        Else
                            .DprMaxRateType_2 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If DprMaxRateType(2) IsNot Nothing Then
                            .DprMaxRateType_3 = QSSHPNET.VBStrToHPStr((DprMaxRateType(2)).PadRight(2), 2)
                        Else
                            .DprMaxRateType_3 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        ' Three amounts map one-to-one onto suffixes _1 to _3, with index 0 going
                        ' to _1.
                        .DprMaxAmount_1 = QSSHPNET.VarToQDBISignedNum(DprMaxAmount(0), 5, 2)
                        .DprMaxAmount_2 = QSSHPNET.VarToQDBISignedNum(DprMaxAmount(1), 5, 2)
                        .DprMaxAmount_3 = QSSHPNET.VarToQDBISignedNum(DprMaxAmount(2), 5, 2)
                        If DprRfuX36 IsNot Nothing Then
                            .DprRfuX36 = QSSHPNET.VBStrToHPStr((DprRfuX36).PadRight(36), 36)
                        Else
                            .DprRfuX36 = QSSHPNET.VBStrToHPStr(Space(36), 36)
                        End If
                        .DprRevLimitRate = QSSHPNET.VarToQDBISignedNum(DprRevLimitRate, 0, 7)
                        .DprRevLimitRedRate = QSSHPNET.VarToQDBISignedNum(DprRevLimitRedRate, 0, 7)
                        ' Index n goes to suffix n+1, here for all four rate slots.
                        .DprRfuRates_1 = QSSHPNET.VarToQDBISignedNum(DprRfuRates(0), 0, 7)
                        .DprRfuRates_2 = QSSHPNET.VarToQDBISignedNum(DprRfuRates(1), 0, 7)
                        .DprRfuRates_3 = QSSHPNET.VarToQDBISignedNum(DprRfuRates(2), 0, 7)
                        .DprRfuRates_4 = QSSHPNET.VarToQDBISignedNum(DprRfuRates(3), 0, 7)
                        ' All six amount slots are written, with index 5 going to _6.
                        .DprRfuAmounts_1 = QSSHPNET.VarToQDBISignedNum(DprRfuAmounts(0), 5, 2)
                        .DprRfuAmounts_2 = QSSHPNET.VarToQDBISignedNum(DprRfuAmounts(1), 5, 2)
                        .DprRfuAmounts_3 = QSSHPNET.VarToQDBISignedNum(DprRfuAmounts(2), 5, 2)
                        .DprRfuAmounts_4 = QSSHPNET.VarToQDBISignedNum(DprRfuAmounts(3), 5, 2)
                        .DprRfuAmounts_5 = QSSHPNET.VarToQDBISignedNum(DprRfuAmounts(4), 5, 2)
                        .DprRfuAmounts_6 = QSSHPNET.VarToQDBISignedNum(DprRfuAmounts(5), 5, 2)
                        ' This is the only field whose width differs between the two branches
                        ' apart from DiNo.
                        If DprAuditId IsNot Nothing Then
                            .DprAuditId = QSSHPNET.VBStrToHPStr((DprAuditId).PadRight(8), 8)
                        Else
                            .DprAuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        .DprAuditDate = QSSHPNET.VBDateToHPUnsignedNum(DprAuditDate)
                        ' The Integer time is passed with 8, 0, so it is treated as a whole
                        ' number.
                        .DprAuditTime = QSSHPNET.VarToHPUnsignedNum(DprAuditTime, 8, 0)
                        ' Assigning to the function name sets the return value, and the With block
                        ' then ends normally.
                        AsString = sQDBIInt.AsString()
                    End With
                Catch lException As Exception
                    ' A MsgBox waits for the user to dismiss it before the throw below runs, so a
                    ' caller without a UI still stops here.
                    MsgBox("Error in public AsString.  Class>RETSYS and structure>D_PERS_RATES.  message>" _
                        & lException.Message.ToString() & "<stacktrace>" _
                        & lException.StackTrace.ToString())
                    ' The new exception carries only the original message and stack text as a
                    ' string, not the original exception object, so callers cannot catch by the
                    ' original type.
                    Throw New ApplicationException("Error in public AsString.  Class>RETSYS and structure>D_PERS_RATES.  message>" _
                        & lException.Message.ToString() & "<stacktrace>" _
                        & lException.StackTrace.ToString())
                End Try
            Else
                Try
                    ' The else branch fills sHPInt, which has a DistNo field that sQDBIInt is not
                    ' given.
                    With sHPInt
                        If DprDiNo IsNot Nothing Then
                            ' DiNo is a plain 2-character padded string here, with no inflation.
                            .DprDiNo = QSSHPNET.VBStrToHPStr((DprDiNo).PadRight(2), 2)
                        Else
                            .DprDiNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        ' DistNo follows the same rule as the other string fields: padded to 2,
                        ' with Nothing becoming two spaces.
                        If DprDistNo IsNot Nothing Then
                            .DprDistNo = QSSHPNET.VBStrToHPStr((DprDistNo).PadRight(2), 2)
                        Else
                            .DprDistNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If DprRateId IsNot Nothing Then
                            .DprRateId = QSSHPNET.VBStrToHPStr((DprRateId).PadRight(4), 4)
                        Else
                            .DprRateId = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If
                        If DprRateIdType IsNot Nothing Then
                            .DprRateIdType = QSSHPNET.VBStrToHPStr((DprRateIdType).PadRight(2), 2)
                        Else
                            .DprRateIdType = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        ' Dates are converted by VBDateToCOMP rather than the unsigned-number
                        ' routine used in the QDBI branch.
                        .DprBeginDate = QSSHPNET.VBDateToCOMP(DprBeginDate)
                        .DprEndDate = QSSHPNET.VBDateToCOMP(DprEndDate)
                        ' VarToCOMP3 gets the same argument pairs as VarToQDBISignedNum gets in
                        ' the QDBI branch, so changing one branch's pair means changing the
                        ' other's.
                        .DprEeRate = QSSHPNET.VarToCOMP3(DprEeRate, 0, 7)
                        .DprEeDeduct = QSSHPNET.VarToCOMP3(DprEeDeduct, 5, 2)
                        .DprEeMin = QSSHPNET.VarToCOMP3(DprEeMin, 5, 2)
                        .DprEeMinFactor = QSSHPNET.VarToCOMP3(DprEeMinFactor, 0, 7)
                        .DprSurvBenRate = QSSHPNET.VarToCOMP3(DprSurvBenRate, 5, 2)
                        .DprErRate = QSSHPNET.VarToCOMP3(DprErRate, 0, 7)
                        If DprMaxRateType(0) IsNot Nothing Then
                            .DprMaxRateType_1 = QSSHPNET.VBStrToHPStr((DprMaxRateType(0)).PadRight(2), 2)
                        Else
                            .DprMaxRateType_1 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If DprMaxRateType(1) IsNot Nothing Then
                            .DprMaxRateType_2 = QSSHPNET.VBStrToHPStr((DprMaxRateType(1)).PadRight(2), 2)
                        Else
                            .DprMaxRateType_2 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If DprMaxRateType(2) IsNot Nothing Then
                            .DprMaxRateType_3 = QSSHPNET.VBStrToHPStr((DprMaxRateType(2)).PadRight(2), 2)
                        Else
                            .DprMaxRateType_3 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        .DprMaxAmount_1 = QSSHPNET.VarToCOMP3(DprMaxAmount(0), 5, 2)
                        .DprMaxAmount_2 = QSSHPNET.VarToCOMP3(DprMaxAmount(1), 5, 2)
                        .DprMaxAmount_3 = QSSHPNET.VarToCOMP3(DprMaxAmount(2), 5, 2)
                        If DprRfuX36 IsNot Nothing Then
                            .DprRfuX36 = QSSHPNET.VBStrToHPStr((DprRfuX36).PadRight(36), 36)
                        Else
                            .DprRfuX36 = QSSHPNET.VBStrToHPStr(Space(36), 36)
                        End If
                        .DprRevLimitRate = QSSHPNET.VarToCOMP3(DprRevLimitRate, 0, 7)
                        .DprRevLimitRedRate = QSSHPNET.VarToCOMP3(DprRevLimitRedRate, 0, 7)
                        .DprRfuRates_1 = QSSHPNET.VarToCOMP3(DprRfuRates(0), 0, 7)
                        .DprRfuRates_2 = QSSHPNET.VarToCOMP3(DprRfuRates(1), 0, 7)
                        .DprRfuRates_3 = QSSHPNET.VarToCOMP3(DprRfuRates(2), 0, 7)
                        .DprRfuRates_4 = QSSHPNET.VarToCOMP3(DprRfuRates(3), 0, 7)
                        .DprRfuAmounts_1 = QSSHPNET.VarToCOMP3(DprRfuAmounts(0), 5, 2)
                        .DprRfuAmounts_2 = QSSHPNET.VarToCOMP3(DprRfuAmounts(1), 5, 2)
                        .DprRfuAmounts_3 = QSSHPNET.VarToCOMP3(DprRfuAmounts(2), 5, 2)
                        .DprRfuAmounts_4 = QSSHPNET.VarToCOMP3(DprRfuAmounts(3), 5, 2)
                        .DprRfuAmounts_5 = QSSHPNET.VarToCOMP3(DprRfuAmounts(4), 5, 2)
                        .DprRfuAmounts_6 = QSSHPNET.VarToCOMP3(DprRfuAmounts(5), 5, 2)
                        If DprAuditId IsNot Nothing Then
                            ' The audit id is cut to a 4-character field in this layout, with
                            ' Nothing becoming four spaces.
                            .DprAuditId = QSSHPNET.VBStrToHPStr((DprAuditId).PadRight(4), 4)
                        Else
                            .DprAuditId = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If
                        .DprAuditDate = QSSHPNET.VBDateToCOMP(DprAuditDate)
                        ' Audit time uses VarToCOMP, not VarToCOMP3, with the same 8, 0 arguments
                        ' as the QDBI branch.
                        .DprAuditTime = QSSHPNET.VarToCOMP(DprAuditTime, 8, 0)
                        ' The result is the text of sHPInt after every field above has been
                        ' assigned.
                        AsString = sHPInt.AsString()
                    End With
                Catch lException As Exception
                    ' This handler repeats the QDBI one word for word, so the message does not
                    ' tell which branch failed.
                    MsgBox("Error in public AsString.  Class>RETSYS and structure>D_PERS_RATES.  message>" _
                        & lException.Message.ToString() & "<stacktrace>" _
                        & lException.StackTrace.ToString())
                    Throw New ApplicationException("Error in public AsString.  Class>RETSYS and structure>D_PERS_RATES.  message>" _
                        & lException.Message.ToString() & "<stacktrace>" _
                        & lException.StackTrace.ToString())
                End Try
            End If
        End Function

    End Structure

End Class
