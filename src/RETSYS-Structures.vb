Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase

Partial Public Class RETSYS
	Partial Public Structure D_PERS_RATES_GRP
        Implements TELTANORNetBase.IMasterfileRetriever
        'DPRG_DI_NO X(3)
        'DPRG_GROUP X(2)
        'DPRG_DIST_NO X(2)
        'DPRG_GROUP_NO X(2)
        'DPRG_RATE_ID X(4)
        'DPRG_RATE_ID_TYPE X(2)
        'DPRG_BEGIN_DATE 9(08)
        'DPRG_END_DATE 9(08)
        'DPRG_EE_RATE S9(01)V9(06)
        'DPRG_EE_DEDUCT S9(05)V9(02)
        'DPRG_EE_MIN S9(05)V9(02)
        'DPRG_EE_MIN_FACTOR S9(01)V9(06)
        'DPRG_SURV_BEN_RATE S9(01)V9(06)
        'DPRG_ER_RATE S9(01)V9(06)
        'DPRG_MAX_RATE_TYPE O2 OCCURS 3
        'DPRG_MAX_AMOUNT O2 OCCURS 3
        'DPRG_RFU_X36 X(36)
        'DPRG_REV_LIMIT_RATE S9(01)V9(06)
        'DPRG_REV_LIMIT_RED_RATE S9(01)V9(06)
        'DPRG_RFU_RATES S9(01)V9(06) OCCURS 4
        'DPRG_RFU_AMOUNTS S9(05)V9(02) OCCURS 6
        'DPRG_AUDIT_ID X(08)
        'DPRG_AUDIT_DATE 9(08)
        'DPRG_AUDIT_TIME S9(08)
        ''' <summary>
        ''' Returns one record as a fixed-width string. The format name is trimmed and uppercased,
        ''' so only "QDBI", in any case, selects the queued interface layout. Every other value,
        ''' including "HP", "MF", an empty string or Nothing, gets the master file layout. The
        ''' VBFixedArray attributes do not allocate the arrays. DprgMaxRateType and DprgMaxAmount
        ''' need 3 elements, DprgRfuRates 4 and DprgRfuAmounts 6 before this is called, or the
        ''' indexing below throws and the error path runs.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            'Routine to load data into a structure and return it as a string.
            'Parameters are:
            ' passed:  name = and the id of the DataFormatString. 
            '           "HP"/"MF" Returns a string of bytes formatted for HP (master file file usage)
            '           "QDBI" - Returns a string of bytes formatted for the Queued DataBase Interface.
            'Value Sent Back:  A string of characters containing the data from the structure
            'Called by:	Various programs calling SQL
            Dim strLastProc As String = "public AsString"
            Dim strTemp As String
            strTemp = Trim(UCase(DataFormatString))
            ' The comparison is made on the normalized value, so " qdbi " also matches.
            If strTemp = "QDBI" Then
                Try
                    'move each element of the array to hparea.
                    With sQDBIInt
                        ' A Nothing string becomes spaces of the field width. PadRight only
                        ' lengthens, so a value longer than the field reaches the converter
                        ' unshortened.
                        If Not DprgDiNo Is Nothing Then
                            'DPRG_DI_NO X(3)
                            .DprgDiNo = QSSHPNET.InflateString(DprgDiNo.PadRight(3), 3, "0", False)
                        Else
                            'DPRG_DI_NO X(3)
                            .DprgDiNo = QSSHPNET.InflateString(Space(3), 3, "0", False)
                        End If
                        If Not DprgGroup Is Nothing Then
                            'DPRG_GROUP X(2)
                            .DprgGroup = QSSHPNET.VBStrToHPStr(DprgGroup.PadRight(2), 2)
                        Else
                            'DPRG_GROUP X(2)
                            .DprgGroup = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not DprgRateId Is Nothing Then
                            'DPRG_RATE_ID X(4)
                            .DprgRateId = QSSHPNET.VBStrToHPStr(DprgRateId.PadRight(4), 4)
                        Else
                            'DPRG_RATE_ID X(4)
                            .DprgRateId = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If
                        If Not DprgRateIdType Is Nothing Then
                            'DPRG_RATE_ID_TYPE X(2)
                            .DprgRateIdType = QSSHPNET.VBStrToHPStr(DprgRateIdType.PadRight(2), 2)
                        Else
                            'DPRG_RATE_ID_TYPE X(2)
                            .DprgRateIdType = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        'DPRG_BEGIN_DATE 9(08)
                        .DprgBeginDate = QSSHPNET.VBDateToHPUnsignedNum(DprgBeginDate)
                        'DPRG_END_DATE 9(08)
                        .DprgEndDate = QSSHPNET.VBDateToHPUnsignedNum(DprgEndDate)
                        'DPRG_EE_RATE S9(01)V9(06)
                        .DprgEeRate = QSSHPNET.VarToQDBISignedNum(DprgEeRate, 0, 7)
                        'DPRG_EE_DEDUCT S9(05)V9(02)
                        .DprgEeDeduct = QSSHPNET.VarToQDBISignedNum(DprgEeDeduct, 5, 2)
                        'DPRG_EE_MIN S9(05)V9(02)
                        .DprgEeMin = QSSHPNET.VarToQDBISignedNum(DprgEeMin, 5, 2)
                        'DPRG_EE_MIN_FACTOR S9(01)V9(06)
                        .DprgEeMinFactor = QSSHPNET.VarToQDBISignedNum(DprgEeMinFactor, 0, 7)
                        'DPRG_SURV_BEN_RATE S9(01)V9(06)
                        .DprgSurvBenRate = QSSHPNET.VarToQDBISignedNum(DprgSurvBenRate, 5, 2)
                        'DPRG_ER_RATE S9(01)V9(06)
                        .DprgErRate = QSSHPNET.VarToQDBISignedNum(DprgErRate, 0, 7)
                        'DPRG_MAX_RATE_TYPE O2 OCCURS 3
                        If Not DprgMaxRateType(0) Is Nothing Then
                            .DprgMaxRateType_1 = QSSHPNET.VBStrToHPStr(DprgMaxRateType(0).PadRight(2), 2)
                        Else
                            .DprgMaxRateType_1 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not DprgMaxRateType(1) Is Nothing Then
                            .DprgMaxRateType_2 = QSSHPNET.VBStrToHPStr(DprgMaxRateType(1).PadRight(2), 2)
                        Else
                            .DprgMaxRateType_2 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not DprgMaxRateType(2) Is Nothing Then
                            .DprgMaxRateType_3 = QSSHPNET.VBStrToHPStr(DprgMaxRateType(2).PadRight(2), 2)
                        Else
                            .DprgMaxRateType_3 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        'DPRG_MAX_AMOUNT O2 OCCURS 3
                        .DprgMaxAmount_1 = QSSHPNET.VarToQDBISignedNum(DprgMaxAmount(0), 5, 2)
                        ' Amounts are Doubles, so they need no null check, and an allocated but
                        ' unset element is 0. Under S9(05)V9(02) the range is -99999.99 to
                        ' 99999.99. For example, 1234.5 is held as the digits 0123450 with an
                        ' implied decimal point.
                        .DprgMaxAmount_2 = QSSHPNET.VarToQDBISignedNum(DprgMaxAmount(1), 5, 2)
                        .DprgMaxAmount_3 = QSSHPNET.VarToQDBISignedNum(DprgMaxAmount(2), 5, 2)
                        'DPRG_RFU_X36 X(36)
                        If Not DprgRfuX36 Is Nothing Then
                            ' When unset, the reserved 36-character area is written as spaces, so
                            ' the field keeps its full width.
                            .DprgRfuX36 = QSSHPNET.VBStrToHPStr(DprgRfuX36.PadRight(36), 36)
                        Else
                            .DprgRfuX36 = QSSHPNET.VBStrToHPStr(Space(36), 36)
                        End If
                        'DPRG_REV_LIMIT_RATE S9(01)V9(06)
                        .DprgRevLimitRate = QSSHPNET.VarToQDBISignedNum(DprgRevLimitRate, 0, 7)
                        'DPRG_REV_LIMIT_RED_RATE S9(01)V9(06)
                        .DprgRevLimitRedRate = QSSHPNET.VarToQDBISignedNum(DprgRevLimitRedRate, 0, 7)
                        'DPRG_RFU_RATES S9(01)V9(06) OCCURS 4
                        .DprgRfuRates_1 = QSSHPNET.VarToQDBISignedNum(DprgRfuRates(0), 0, 7)
                        ' Rate elements are Objects and are passed to the converter without a null
                        ' check. Under S9(01)V9(06), 0.0825 is held as the digits 0082500, and the
                        ' range is -9.999999 to 9.999999.
                        .DprgRfuRates_2 = QSSHPNET.VarToQDBISignedNum(DprgRfuRates(1), 0, 7)
                        .DprgRfuRates_3 = QSSHPNET.VarToQDBISignedNum(DprgRfuRates(2), 0, 7)
                        .DprgRfuRates_4 = QSSHPNET.VarToQDBISignedNum(DprgRfuRates(3), 0, 7)
                        'DPRG_RFU_AMOUNTS S9(05)V9(02) OCCURS 6
                        .DprgRfuAmounts_1 = QSSHPNET.VarToQDBISignedNum(DprgRfuAmounts(0), 5, 2)
                        .DprgRfuAmounts_2 = QSSHPNET.VarToQDBISignedNum(DprgRfuAmounts(1), 5, 2)
                        .DprgRfuAmounts_3 = QSSHPNET.VarToQDBISignedNum(DprgRfuAmounts(2), 5, 2)
                        .DprgRfuAmounts_4 = QSSHPNET.VarToQDBISignedNum(DprgRfuAmounts(3), 5, 2)
                        .DprgRfuAmounts_5 = QSSHPNET.VarToQDBISignedNum(DprgRfuAmounts(4), 5, 2)
                        .DprgRfuAmounts_6 = QSSHPNET.VarToQDBISignedNum(DprgRfuAmounts(5), 5, 2)
                        'DPRG_AUDIT_ID X(08)
                        If Not DprgAuditId Is Nothing Then
                            .DprgAuditId = QSSHPNET.VBStrToHPStr(DprgAuditId.PadRight(8), 8)
                        Else
                            .DprgAuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        'DPRG_AUDIT_DATE 9(08)
                        .DprgAuditDate = QSSHPNET.VBDateToHPUnsignedNum(DprgAuditDate)
                        'DPRG_AUDIT_TIME S9(08)
                        .DprgAuditTime = QSSHPNET.VarToHPUnsignedNum(DprgAuditTime, 8, 0)
                    End With
                    ' The string is read from the shared buffer only after every field above has
                    ' been set for this record.
                    Return sQDBIInt.AsString
                Catch ex As Exception
                    ' MsgBox shows a modal dialog and blocks until the user closes it. Only then
                    ' is the error raised again.
                    MsgBox("Error in " & strLastProc & ".  Class>" & _
                    "RETSYS" & " and structure>" & "D_PERS_RATES_GRP" & _
                    ".  message>" & ex.Message.ToString & _
                    "<stacktrace>" & ex.StackTrace.ToString)
                    ' Callers receive an ApplicationException, never the original exception type.
                    ' The original message and stack trace survive only as text inside the new
                    ' message, not as InnerException.
                    Throw New System.ApplicationException("Error in " & strLastProc & ".  Class>" & _
                    "RETSYS" & " and structure>" & "D_PERS_RATES_GRP" & _
                    ".  message>" & ex.Message.ToString & _
                    "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                ' This branch is reached for "HP", "MF" and any other format name.
                Try
                    'move each element of the array to hparea.
                    With sHPInt
                        If Not DprgDiNo Is Nothing Then
                            'DPRG_DI_NO X(2)
                            .DprgDiNo = QSSHPNET.VBStrToHPStr(DprgDiNo.PadRight(2), 2)
                        Else
                            'DPRG_DI_NO X(2)
                            .DprgDiNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not DprgGroup Is Nothing Then
                            'DPRG_GROUP X(2)
                            .DprgGroup = QSSHPNET.VBStrToHPStr(DprgGroup.PadRight(2), 2)
                        Else
                            'DPRG_GROUP X(2)
                            .DprgGroup = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        ' DprgDistNo and DprgGroupNo are written only in the master file layout.
                        If Not DprgDistNo Is Nothing Then
                            'DPRG_DIST_NO X(2)
                            .DprgDistNo = QSSHPNET.VBStrToHPStr(DprgDistNo.PadRight(2), 2)
                        Else
                            'DPRG_DIST_NO X(2)
                            .DprgDistNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not DprgGroupNo Is Nothing Then
                            'DPRG_GROUP_NO X(2)
                            .DprgGroupNo = QSSHPNET.VBStrToHPStr(DprgGroupNo.PadRight(2), 2)
                        Else
                            'DPRG_GROUP_NO X(2)
                            .DprgGroupNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not DprgRateId Is Nothing Then
                            'DPRG_RATE_ID X(4)
                            .DprgRateId = QSSHPNET.VBStrToHPStr(DprgRateId.PadRight(4), 4)
                        Else
                            'DPRG_RATE_ID X(4)
                            .DprgRateId = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If
                        If Not DprgRateIdType Is Nothing Then
                            'DPRG_RATE_ID_TYPE X(2)
                            .DprgRateIdType = QSSHPNET.VBStrToHPStr(DprgRateIdType.PadRight(2), 2)
                        Else
                            'DPRG_RATE_ID_TYPE X(2)
                            .DprgRateIdType = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        'DPRG_BEGIN_DATE 9(08)
                        .DprgBeginDate = QSSHPNET.VBDateToCOMP(DprgBeginDate)
                        'DPRG_END_DATE 9(08)
                        .DprgEndDate = QSSHPNET.VBDateToCOMP(DprgEndDate)
                        'DPRG_EE_RATE S9(01)V9(06)
                        .DprgEeRate = QSSHPNET.VarToCOMP3(DprgEeRate, 0, 7)
                        'DPRG_EE_DEDUCT S9(05)V9(02)
                        .DprgEeDeduct = QSSHPNET.VarToCOMP3(DprgEeDeduct, 5, 2)
                        'DPRG_EE_MIN S9(05)V9(02)
                        .DprgEeMin = QSSHPNET.VarToCOMP3(DprgEeMin, 5, 2)
                        'DPRG_EE_MIN_FACTOR S9(01)V9(06)
                        .DprgEeMinFactor = QSSHPNET.VarToCOMP3(DprgEeMinFactor, 0, 7)
                        'DPRG_SURV_BEN_RATE S9(01)V9(06)
                        .DprgSurvBenRate = QSSHPNET.VarToCOMP3(DprgSurvBenRate, 5, 2)
                        'DPRG_ER_RATE S9(01)V9(06)
                        .DprgErRate = QSSHPNET.VarToCOMP3(DprgErRate, 0, 7)
                        'DPRG_MAX_RATE_TYPE O2 OCCURS 3
                        If Not DprgMaxRateType(0) Is Nothing Then
                            .DprgMaxRateType_1 = QSSHPNET.VBStrToHPStr(DprgMaxRateType(0).PadRight(2), 2)
                        Else
                            .DprgMaxRateType_1 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not DprgMaxRateType(1) Is Nothing Then
                            .DprgMaxRateType_2 = QSSHPNET.VBStrToHPStr(DprgMaxRateType(1).PadRight(2), 2)
                        Else
                            .DprgMaxRateType_2 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not DprgMaxRateType(2) Is Nothing Then
                            .DprgMaxRateType_3 = QSSHPNET.VBStrToHPStr(DprgMaxRateType(2).PadRight(2), 2)
                        Else
                            .DprgMaxRateType_3 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        'DPRG_MAX_AMOUNT O2 OCCURS 3
                        .DprgMaxAmount_1 = QSSHPNET.VarToCOMP3(DprgMaxAmount(0), 5, 2)
                        .DprgMaxAmount_2 = QSSHPNET.VarToCOMP3(DprgMaxAmount(1), 5, 2)
                        .DprgMaxAmount_3 = QSSHPNET.VarToCOMP3(DprgMaxAmount(2), 5, 2)
                        'DPRG_RFU_X36 X(36)
                        If Not DprgRfuX36 Is Nothing Then
                            .DprgRfuX36 = QSSHPNET.VBStrToHPStr(DprgRfuX36.PadRight(36), 36)
                        Else
                            .DprgRfuX36 = QSSHPNET.VBStrToHPStr(Space(36), 36)
                        End If
                        'DPRG_REV_LIMIT_RATE S9(01)V9(06)
                        .DprgRevLimitRate = QSSHPNET.VarToCOMP3(DprgRevLimitRate, 0, 7)
                        'DPRG_REV_LIMIT_RED_RATE S9(01)V9(06)
                        .DprgRevLimitRedRate = QSSHPNET.VarToCOMP3(DprgRevLimitRedRate, 0, 7)
                        'DPRG_RFU_RATES S9(01)V9(06) OCCURS 4
                        .DprgRfuRates_1 = QSSHPNET.VarToCOMP3(DprgRfuRates(0), 0, 7)
                        .DprgRfuRates_2 = QSSHPNET.VarToCOMP3(DprgRfuRates(1), 0, 7)
                        .DprgRfuRates_3 = QSSHPNET.VarToCOMP3(DprgRfuRates(2), 0, 7)
                        .DprgRfuRates_4 = QSSHPNET.VarToCOMP3(DprgRfuRates(3), 0, 7)
                        'DPRG_RFU_AMOUNTS S9(05)V9(02) OCCURS 6
                        .DprgRfuAmounts_1 = QSSHPNET.VarToCOMP3(DprgRfuAmounts(0), 5, 2)
                        .DprgRfuAmounts_2 = QSSHPNET.VarToCOMP3(DprgRfuAmounts(1), 5, 2)
                        .DprgRfuAmounts_3 = QSSHPNET.VarToCOMP3(DprgRfuAmounts(2), 5, 2)
                        .DprgRfuAmounts_4 = QSSHPNET.VarToCOMP3(DprgRfuAmounts(3), 5, 2)
                        .DprgRfuAmounts_5 = QSSHPNET.VarToCOMP3(DprgRfuAmounts(4), 5, 2)
                        .DprgRfuAmounts_6 = QSSHPNET.VarToCOMP3(DprgRfuAmounts(5), 5, 2)
                        'DPRG_AUDIT_ID X(08)
                        If Not DprgAuditId Is Nothing Then
                            .DprgAuditId = QSSHPNET.VBStrToHPStr(DprgAuditId.PadRight(4), 4)
                        Else
                            .DprgAuditId = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If
                        'DPRG_AUDIT_DATE 9(08)
                        .DprgAuditDate = QSSHPNET.VBDateToCOMP(DprgAuditDate)
                        'DPRG_AUDIT_TIME S9(08)
                        .DprgAuditTime = QSSHPNET.VarToCOMP(DprgAuditTime, 8, 0)
                    End With
                    Return sHPInt.AsString
                Catch ex As Exception
                    ' Errors are reported the same way as in the queued branch: the dialog comes
                    ' first, then the ApplicationException.
                    MsgBox("Error in " & strLastProc & ".  Class>" & _
                    "RETSYS" & " and structure>" & "D_PERS_RATES_GRP" & _
                    ".  message>" & ex.Message.ToString & _
                    "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in " & strLastProc & ".  Class>" & _
                    "RETSYS" & " and structure>" & "D_PERS_RATES_GRP" & _
                    ".  message>" & ex.Message.ToString & _
                    "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function
	End Structure
End Class
