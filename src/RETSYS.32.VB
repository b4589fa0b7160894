Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase
Partial Public Class RETSYS
#Region "Public Structure D_STRS_RATES"
    Partial Public Structure D_STRS_RATES
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever
        Private Shared sHPInt As HPStruct
        Private Shared sQDBIInt As QDBIStruct

        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
            ReDim DsrMaxRateType(2)
            ReDim DsrMaxAmount(2)
            ReDim DsrRfuRates(5)
            ReDim DsrRfuAmounts(5)
        End Sub

        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    GetSize = Marshal.SizeOf(sQDBIInt)
                Catch e As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>RETSYS and structure>D_STRS_RATES.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>RETSYS and structure>D_STRS_RATES.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            Else
                Try
                    GetSize = Marshal.SizeOf(sHPInt)
                Catch e As Exception
                    MsgBox("Error in GetSizeMPE.  Class>RETSYS and structure>D_STRS_RATES.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>RETSYS and structure>D_STRS_RATES.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End If
        End Function
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            Dim DataFormat As String = Trim(UCase(DataFormatString))
            If DataFormat = "QDBI" Then
                Try
                    With sQDBIInt
                        If DsrDiNo IsNot Nothing Then
                            .DsrDiNo = CType(QSSHPNET.InflateString(DsrDiNo.PadRight(3), 3, "0", False), Char())
                        Else
                            .DsrDiNo = CType(QSSHPNET.InflateString(Space(3), 3, "0", False), Char())
                        End If
                        If DsrRateId IsNot Nothing Then
                            .DsrRateId = CType(QSSHPNET.VBStrToHPStr(DsrRateId.PadRight(4), 4), Char())
                        Else
                            .DsrRateId = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                        End If
                        If DsrRateIdType IsNot Nothing Then
                            .DsrRateIdType = CType(QSSHPNET.VBStrToHPStr(DsrRateIdType.PadRight(2), 2), Char())
                        Else
                            .DsrRateIdType = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        .DsrBeginDate = CType(QSSHPNET.VBDateToHPUnsignedNum(DsrBeginDate), Char())
                        .DsrEndDate = CType(QSSHPNET.VBDateToHPUnsignedNum(DsrEndDate), Char())
                        .DsrEeRate = CType(QSSHPNET.VarToQDBISignedNum(DsrEeRate, 0, 7), Char())
                        .DsrErNormalRate = CType(QSSHPNET.VarToQDBISignedNum(DsrErNormalRate, 0, 7), Char())
                        .DsrErRedwldRate = CType(QSSHPNET.VarToQDBISignedNum(DsrErRedwldRate, 0, 7), Char())
                        If DsrMaxRateType(0) IsNot Nothing Then
                            .DsrMaxRateType_1 = CType(QSSHPNET.VBStrToHPStr(DsrMaxRateType(0).PadRight(2), 2), Char())
                        Else
                            .DsrMaxRateType_1 = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        If DsrMaxRateType(1) IsNot Nothing Then
                            .DsrMaxRateType_2 = CType(QSSHPNET.VBStrToHPStr(DsrMaxRateType(1).PadRight(2), 2), Char())
                        Else
                            .DsrMaxRateType_2 = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        If DsrMaxRateType(2) IsNot Nothing Then
                            .DsrMaxRateType_3 = CType(QSSHPNET.VBStrToHPStr(DsrMaxRateType(2).PadRight(2), 2), Char())
                        Else
                            .DsrMaxRateType_3 = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        .DsrMaxAmount_1 = CType(QSSHPNET.VarToQDBISignedNum(DsrMaxAmount(0), 5, 2), Char())
                        .DsrMaxAmount_2 = CType(QSSHPNET.VarToQDBISignedNum(DsrMaxAmount(1), 5, 2), Char())
                        .DsrMaxAmount_3 = CType(QSSHPNET.VarToQDBISignedNum(DsrMaxAmount(2), 5, 2), Char())
                        If DsrRfuX36 IsNot Nothing Then
                            .DsrRfuX36 = CType(QSSHPNET.VBStrToHPStr(DsrRfuX36.PadRight(36), 36), Char())
                        Else
                            .DsrRfuX36 = CType(QSSHPNET.VBStrToHPStr(Space(36), 36), Char())
                        End If
                        .DsrRfuRates_1 = CType(QSSHPNET.VarToQDBISignedNum(DsrRfuRates(0), 0, 7), Char())
                        .DsrRfuRates_2 = CType(QSSHPNET.VarToQDBISignedNum(DsrRfuRates(1), 0, 7), Char())
                        .DsrRfuRates_3 = CType(QSSHPNET.VarToQDBISignedNum(DsrRfuRates(2), 0, 7), Char())
                        .DsrRfuRates_4 = CType(QSSHPNET.VarToQDBISignedNum(DsrRfuRates(3), 0, 7), Char())
                        .DsrRfuRates_5 = CType(QSSHPNET.VarToQDBISignedNum(DsrRfuRates(4), 0, 7), Char())
                        .DsrRfuRates_6 = CType(QSSHPNET.VarToQDBISignedNum(DsrRfuRates(5), 0, 7), Char())
                        .DsrRfuAmounts_1 = CType(QSSHPNET.VarToQDBISignedNum(DsrRfuAmounts(0), 5, 2), Char())
                        .DsrRfuAmounts_2 = CType(QSSHPNET.VarToQDBISignedNum(DsrRfuAmounts(1), 5, 2), Char())
                        .DsrRfuAmounts_3 = CType(QSSHPNET.VarToQDBISignedNum(DsrRfuAmounts(2), 5, 2), Char())
                        .DsrRfuAmounts_4 = CType(QSSHPNET.VarToQDBISignedNum(DsrRfuAmounts(3), 5, 2), Char())
                        .DsrRfuAmounts_5 = CType(QSSHPNET.VarToQDBISignedNum(DsrRfuAmounts(4), 5, 2), Char())
                        .DsrRfuAmounts_6 = CType(QSSHPNET.VarToQDBISignedNum(DsrRfuAmounts(5), 5, 2), Char())
                        If DsrAuditId IsNot Nothing Then
                            .DsrAuditId = CType(QSSHPNET.VBStrToHPStr(DsrAuditId.PadRight(8), 8), Char())
                        Else
                            .DsrAuditId = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        .DsrAuditDate = CType(QSSHPNET.VBDateToHPUnsignedNum(DsrAuditDate), Char())
                        .DsrAuditTime = CType(QSSHPNET.VarToHPUnsignedNum(DsrAuditTime, 8, 0), Char())
                        AsString = sQDBIInt.AsString
                    End With
                Catch e As Exception
                    MsgBox("Error in public AsString.  Class>RETSYS and structure>D_STRS_RATES.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>RETSYS and structure>D_STRS_RATES.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            Else
                Try
                    With sHPInt
                        If DsrDiNo IsNot Nothing Then
                            .DsrDiNo = CType(QSSHPNET.VBStrToHPStr(DsrDiNo.PadRight(2), 2), Char())
                        Else
                            .DsrDiNo = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        If DsrDistNo IsNot Nothing Then
                            .DsrDistNo = CType(QSSHPNET.VBStrToHPStr(DsrDistNo.PadRight(2), 2), Char())
                        Else
                            .DsrDistNo = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        If DsrRateId IsNot Nothing Then
                            .DsrRateId = CType(QSSHPNET.VBStrToHPStr(DsrRateId.PadRight(4), 4), Char())
                        Else
                            .DsrRateId = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                        End If
                        If DsrRateIdType IsNot Nothing Then
                            .DsrRateIdType = CType(QSSHPNET.VBStrToHPStr(DsrRateIdType.PadRight(2), 2), Char())
                        Else
                            .DsrRateIdType = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        .DsrBeginDate = CType(QSSHPNET.VBDateToCOMP(DsrBeginDate), Char())
                        .DsrEndDate = CType(QSSHPNET.VBDateToCOMP(DsrEndDate), Char())
                        .DsrEeRate = CType(QSSHPNET.VarToCOMP3(DsrEeRate, 0, 7), Char())
                        .DsrErNormalRate = CType(QSSHPNET.VarToCOMP3(DsrErNormalRate, 0, 7), Char())
                        .DsrErRedwldRate = CType(QSSHPNET.VarToCOMP3(DsrErRedwldRate, 0, 7), Char())
                        If DsrMaxRateType(0) IsNot Nothing Then
                            .DsrMaxRateType_1 = CType(QSSHPNET.VBStrToHPStr(DsrMaxRateType(0).PadRight(2), 2), Char())
                        Else
                            .DsrMaxRateType_1 = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        If DsrMaxRateType(1) IsNot Nothing Then
                            .DsrMaxRateType_2 = CType(QSSHPNET.VBStrToHPStr(DsrMaxRateType(1).PadRight(2), 2), Char())
                        Else
                            .DsrMaxRateType_2 = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        If DsrMaxRateType(2) IsNot Nothing Then
                            .DsrMaxRateType_3 = CType(QSSHPNET.VBStrToHPStr(DsrMaxRateType(2).PadRight(2), 2), Char())
                        Else
                            .DsrMaxRateType_3 = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        .DsrMaxAmount_1 = CType(QSSHPNET.VarToCOMP3(DsrMaxAmount(0), 5, 2), Char())
                        .DsrMaxAmount_2 = CType(QSSHPNET.VarToCOMP3(DsrMaxAmount(1), 5, 2), Char())
                        .DsrMaxAmount_3 = CType(QSSHPNET.VarToCOMP3(DsrMaxAmount(2), 5, 2), Char())
                        If DsrRfuX36 IsNot Nothing Then
                            .DsrRfuX36 = CType(QSSHPNET.VBStrToHPStr(DsrRfuX36.PadRight(36), 36), Char())
                        Else
                            .DsrRfuX36 = CType(QSSHPNET.VBStrToHPStr(Space(36), 36), Char())
                        End If
                        .DsrRfuRates_1 = CType(QSSHPNET.VarToCOMP3(DsrRfuRates(0), 0, 7), Char())
                        .DsrRfuRates_2 = CType(QSSHPNET.VarToCOMP3(DsrRfuRates(1), 0, 7), Char())
                        .DsrRfuRates_3 = CType(QSSHPNET.VarToCOMP3(DsrRfuRates(2), 0, 7), Char())
                        .DsrRfuRates_4 = CType(QSSHPNET.VarToCOMP3(DsrRfuRates(3), 0, 7), Char())
                        .DsrRfuRates_5 = CType(QSSHPNET.VarToCOMP3(DsrRfuRates(4), 0, 7), Char())
                        .DsrRfuRates_6 = CType(QSSHPNET.VarToCOMP3(DsrRfuRates(5), 0, 7), Char())
                        .DsrRfuAmounts_1 = CType(QSSHPNET.VarToCOMP3(DsrRfuAmounts(0), 5, 2), Char())
                        .DsrRfuAmounts_2 = CType(QSSHPNET.VarToCOMP3(DsrRfuAmounts(1), 5, 2), Char())
                        .DsrRfuAmounts_3 = CType(QSSHPNET.VarToCOMP3(DsrRfuAmounts(2), 5, 2), Char())
                        .DsrRfuAmounts_4 = CType(QSSHPNET.VarToCOMP3(DsrRfuAmounts(3), 5, 2), Char())
                        .DsrRfuAmounts_5 = CType(QSSHPNET.VarToCOMP3(DsrRfuAmounts(4), 5, 2), Char())
                        .DsrRfuAmounts_6 = CType(QSSHPNET.VarToCOMP3(DsrRfuAmounts(5), 5, 2), Char())
                        If DsrAuditId IsNot Nothing Then
                            .DsrAuditId = CType(QSSHPNET.VBStrToHPStr(DsrAuditId.PadRight(4), 4), Char())
                        Else
                            .DsrAuditId = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                        End If
                        .DsrAuditDate = CType(QSSHPNET.VBDateToCOMP(DsrAuditDate), Char())
                        .DsrAuditTime = CType(QSSHPNET.VarToCOMP(DsrAuditTime, 8, 0), Char())
                        AsString = sHPInt.AsString
                    End With
                Catch e As Exception
                    MsgBox("Error in public AsString.  Class>RETSYS and structure>D_STRS_RATES.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>RETSYS and structure>D_STRS_RATES.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End If
        End Function
    End Structure
#End Region
End Class
