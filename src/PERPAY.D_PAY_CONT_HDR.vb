' Converts a pay contract header record between its in-memory fields and two fixed-width text
' layouts, chosen by a format string: "QDBI" selects one, and any other value selects the HP
' layout. AsString packs each field through the QSSHPNET conversion helpers into the sQDBIInt or
' sHPInt buffer and returns that buffer's text. FromString parses text into the same buffer and
' unpacks each slot into a fresh record. Both methods overwrite the buffer of the chosen layout,
' so it holds whatever was last packed or parsed. ObjectToString and StringToObject expose the
' pair through IMasterfileRetriever.
Imports LorroZo.TELTANORNetBase
Imports System.Xml.Serialization
Imports System.Data.SqlClient
Imports LorroZo.Translators

Partial Public Class PERPAY

Partial Public Structure D_PAY_CONT_HDR
    Implements TELTANORNetBase.IMasterfileRetriever

#Region "IMasterfileRetriever"

    ''' <summary>
    ''' Builds the record's fixed-width text by filling every slot of the chosen layout's buffer and
    ''' then asking that buffer for its string form. The result depends only on this instance's
    ''' fields; the buffer is left holding the packed values.
    ''' </summary>
    Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
        Dim sRet As String
        ' Upper-casing and trimming make " qdbi " match as well; a null or any other format string
        ' falls through to the HP branch.
        Dim sFormat As String = Trim(UCase(DataFormatString))
        If sFormat = "QDBI" Then
            Try
                With sQDBIInt
                    ' Each string field is right-padded to its slot width before conversion, and a
                    ' null field becomes spaces of the same width, so a null never reaches the
                    ' helpers; for example HDiSsn "7" becomes "7  " for the 3-wide QDBI slot.
                    If HDiSsn IsNot Nothing Then
                        ' HDiSsn is 3 wide here but only 2 wide in the HP layout; FromString
                        ' deflates it back to 2 characters when reading QDBI text.
                        .HDiSsn = TELTANORNetBase.QSSHPNET.InflateString(HDiSsn.PadRight(3), 3, "0", False)
                    Else
                        .HDiSsn = TELTANORNetBase.QSSHPNET.InflateString(Space(3), 3, "0", False)
                    End If
                    ' HSsn is written as a 9-digit unsigned number with no decimals, the same as
                    ' in the HP layout.
                    .HSsn = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(HSsn, 9, 0)
                    If HYear IsNot Nothing Then
                        ' The QDBI year slot is 4 wide and goes through the year helper with an
                        ' "XXXX" pattern, while HP stores the year as a plain 2-character string.
                        .HYear = TELTANORNetBase.QSSHPNET.VBStrToQDBIYear(HYear.PadRight(4), "XXXX")
                    Else
                        .HYear = TELTANORNetBase.QSSHPNET.VBStrToQDBIYear(Space(4), "XXXX")
                    End If
                    If HAuditId IsNot Nothing Then
                        ' The audit id is 8 wide in QDBI but 4 wide in HP, so the same value is
                        ' padded to different widths depending on the format.
                        .HAuditId = TELTANORNetBase.QSSHPNET.VBStrToHPStr(HAuditId.PadRight(8), 8)
                    Else
                        .HAuditId = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                    End If
                    ' Dates use the unsigned-number date helper in QDBI and VBDateToCOMP in HP,
                    ' and FromString uses the matching reverse helper for each.
                    .HAuditDate = TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(HAuditDate)
                    .HAuditTime = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(HAuditTime, 8, 0)
                    If HContractType IsNot Nothing Then
                        .HContractType = TELTANORNetBase.QSSHPNET.VBStrToHPStr(HContractType.PadRight(2), 2)
                    Else
                        .HContractType = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                    End If
                    If HContractNo IsNot Nothing Then
                        .HContractNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(HContractNo.PadRight(2), 2)
                    Else
                        .HContractNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                    End If
                    If HContractNoRev IsNot Nothing Then
                        .HContractNoRev = TELTANORNetBase.QSSHPNET.VBStrToHPStr(HContractNoRev.PadRight(2), 2)
                    Else
                        .HContractNoRev = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                    End If
                    ' Money fields are signed, passed with arguments 9 and 2, and FromString reads
                    ' them back passing 2; changing one side without the other would misplace the
                    ' decimal point.
                    .HContractPay = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(HContractPay, 9, 2)
                    .HFtdPaid = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(HFtdPaid, 9, 2)
                    .HAdjPaid = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(HAdjPaid, 9, 2)
                    .HFirstUploadDate = TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(HFirstUploadDate)
                    .HLastUploadDate = TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(HLastUploadDate)
                    .HLastCheckDate = TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(HLastCheckDate)
                    ' The last check amount uses 5 and 2 rather than 9 and 2, in both layouts and
                    ' on both read paths.
                    .HLastCheckAmount = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(HLastCheckAmount, 5, 2)
                    .HLastCheckNum = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(HLastCheckNum, 8, 0)
                    If HStatus IsNot Nothing Then
                        .HStatus = TELTANORNetBase.QSSHPNET.VBStrToHPStr(HStatus.PadRight(1), 1)
                    Else
                        .HStatus = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                    End If
                    If HMf IsNot Nothing Then
                        .HMf = TELTANORNetBase.QSSHPNET.VBStrToHPStr(HMf.PadRight(19), 19)
                    Else
                        .HMf = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(19), 19)
                    End If
                    ' HAdjContract is the last QDBI slot; the QDBI layout has no HRfu, HSsn0,
                    ' HSsn10, HDist1, HDist2 or HYear2 slot, so those fields are not written here.
                    .HAdjContract = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(HAdjContract, 9, 2)
                End With
                ' The text comes from the member buffer filled in the With block above, so the
                ' buffer must be fully assigned before this call.
                sRet = sQDBIInt.AsString()
            Catch ex As System.Exception
                ' The error is shown in a message box before rethrowing, so this path needs an
                ' interactive session; the new exception carries the original message and stack
                ' text in its string, not as an inner exception.
                MsgBox("Error in public AsString.  Class>PERPAY and structure>D_PAY_CONT_HDR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString, MsgBoxStyle.OkOnly)
                Throw (New System.ApplicationException("Error in public AsString.  Class>PERPAY and structure>D_PAY_CONT_HDR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString))
            End Try
        Else
            Try
                ' The HP layout has 26 slots, including HSsn0, HDist1, HSsn10, HSsn1, HDist2,
                ' HYear2 and the 44-wide HRfu, which QDBI lacks.
                With sHPInt
                    If HDiSsn IsNot Nothing Then
                        .HDiSsn = TELTANORNetBase.QSSHPNET.VBStrToHPStr(HDiSsn.PadRight(2), 2)
                    Else
                        .HDiSsn = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                    End If
                    ' HSsn0 and HSsn10 are single-digit unsigned numbers that sit just before the
                    ' 9-digit HSsn and HSsn1 values.
                    .HSsn0 = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(HSsn0, 1, 0)
                    .HSsn = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(HSsn, 9, 0)
                    If HDist1 IsNot Nothing Then
                        .HDist1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(HDist1.PadRight(2), 2)
                    Else
                        .HDist1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                    End If
                    .HSsn10 = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(HSsn10, 1, 0)
                    .HSsn1 = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(HSsn1, 9, 0)
                    If HYear IsNot Nothing Then
                        .HYear = TELTANORNetBase.QSSHPNET.VBStrToHPStr(HYear.PadRight(2), 2)
                    Else
                        .HYear = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                    End If
                    If HDist2 IsNot Nothing Then
                        .HDist2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(HDist2.PadRight(2), 2)
                    Else
                        .HDist2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                    End If
                    If HYear2 IsNot Nothing Then
                        .HYear2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(HYear2.PadRight(2), 2)
                    Else
                        .HYear2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                    End If
                    If HAuditId IsNot Nothing Then
                        .HAuditId = TELTANORNetBase.QSSHPNET.VBStrToHPStr(HAuditId.PadRight(4), 4)
                    Else
                        .HAuditId = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                    End If
                    ' The audit date and time use COMP conversions, while the money fields further
                    ' down use COMP3 with the same 9 and 2 arguments as the QDBI branch.
                    .HAuditDate = TELTANORNetBase.QSSHPNET.VBDateToCOMP(HAuditDate)
                    .HAuditTime = TELTANORNetBase.QSSHPNET.VarToCOMP(HAuditTime, 8, 0)
                    If HContractType IsNot Nothing Then
                        .HContractType = TELTANORNetBase.QSSHPNET.VBStrToHPStr(HContractType.PadRight(2), 2)
                    Else
                        .HContractType = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                    End If
                    If HContractNo IsNot Nothing Then
                        .HContractNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(HContractNo.PadRight(2), 2)
                    Else
                        .HContractNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                    End If
                    If HContractNoRev IsNot Nothing Then
                        .HContractNoRev = TELTANORNetBase.QSSHPNET.VBStrToHPStr(HContractNoRev.PadRight(2), 2)
                    Else
                        .HContractNoRev = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                    End If
                    .HContractPay = TELTANORNetBase.QSSHPNET.VarToCOMP3(HContractPay, 9, 2)
                    .HFtdPaid = TELTANORNetBase.QSSHPNET.VarToCOMP3(HFtdPaid, 9, 2)
                    .HAdjPaid = TELTANORNetBase.QSSHPNET.VarToCOMP3(HAdjPaid, 9, 2)
                    .HFirstUploadDate = TELTANORNetBase.QSSHPNET.VBDateToCOMP(HFirstUploadDate)
                    .HLastUploadDate = TELTANORNetBase.QSSHPNET.VBDateToCOMP(HLastUploadDate)
                    .HLastCheckDate = TELTANORNetBase.QSSHPNET.VBDateToCOMP(HLastCheckDate)
                    .HLastCheckAmount = TELTANORNetBase.QSSHPNET.VarToCOMP3(HLastCheckAmount, 5, 2)
                    ' HLastCheckNum uses the same 8-digit unsigned conversion in both layouts,
                    ' unlike the other numeric fields in this branch.
                    .HLastCheckNum = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(HLastCheckNum, 8, 0)
                    If HStatus IsNot Nothing Then
                        .HStatus = TELTANORNetBase.QSSHPNET.VBStrToHPStr(HStatus.PadRight(1), 1)
                    Else
                        .HStatus = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                    End If
                    If HMf IsNot Nothing Then
                        .HMf = TELTANORNetBase.QSSHPNET.VBStrToHPStr(HMf.PadRight(19), 19)
                    Else
                        .HMf = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(19), 19)
                    End If
                    .HAdjContract = TELTANORNetBase.QSSHPNET.VarToCOMP3(HAdjContract, 9, 2)
                    ' HRfu is padded to 44 characters; a null gives 44 spaces, so the HP record
                    ' always gets this trailing slot.
                    If HRfu IsNot Nothing Then
                        .HRfu = TELTANORNetBase.QSSHPNET.VBStrToHPStr(HRfu.PadRight(44), 44)
                    Else
                        .HRfu = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(44), 44)
                    End If
                End With
                sRet = sHPInt.AsString()
            Catch ex As System.Exception
                MsgBox("Error in public AsString.  Class>PERPAY and structure>D_PAY_CONT_HDR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString, MsgBoxStyle.OkOnly)
                Throw (New System.ApplicationException("Error in public AsString.  Class>PERPAY and structure>D_PAY_CONT_HDR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString))
            End Try
        End If
        ' sRet is set only by whichever branch ran; a failure never reaches this line because both
        ' catch blocks rethrow.
        Return (sRet)
    End Function

    ''' <summary>
    ''' Parses fixed-width text into a new record and returns it; the current instance's fields are
    ''' not changed, only its sQDBIInt or sHPInt buffer. This method is the worker behind
    ''' StringToObject.
    ''' </summary>
    Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_PAY_CONT_HDR
        Dim retVal As D_PAY_CONT_HDR
        Try
            ' Fields that the chosen layout does not carry keep whatever the
            ' D_PAY_CONT_HDR(Nothing) constructor gives them; for QDBI text that means HSsn0,
            ' HSsn10 and HRfu.
            Dim tmpRec As New D_PAY_CONT_HDR(Nothing)
            Dim sFormat As String = Trim(UCase(DataFormatString))
            If sFormat = "QDBI" Then
                ' The member buffer is replaced by the parsed text before any slot is read, so
                ' every line below reads this input and not a value left from an earlier AsString
                ' call.
                sQDBIInt = sQDBIInt.FromString(str)
                ' DeflateString narrows the 3-wide QDBI slot to 2 characters, matching the HP
                ' width of HDiSsn.
                tmpRec.HDiSsn = TELTANORNetBase.QSSHPNET.DeflateString(New String(sQDBIInt.HDiSsn), 2, "0", True)
                tmpRec.HSsn = CInt(TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.HSsn), 0))
                ' With no HDist1, HSsn1, HDist2 or HYear2 slot in QDBI, these fields are filled
                ' from the HDiSsn, HSsn and HYear slots; after a QDBI read, HDist1 and HDist2
                ' equal HDiSsn, HSsn1 equals HSsn, and HYear2 equals HYear.
                tmpRec.HDist1 = TELTANORNetBase.QSSHPNET.DeflateString(New String(sQDBIInt.HDiSsn), 2, "0", True)
                tmpRec.HSsn1 = CInt(TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.HSsn), 0))
                ' The 4-wide QDBI year comes back as 2 characters through the "XX" pattern, the
                ' width the HP layout stores.
                tmpRec.HYear = TELTANORNetBase.QSSHPNET.QDBIYearToVBStr(New String(sQDBIInt.HYear), "XX")
                tmpRec.HDist2 = TELTANORNetBase.QSSHPNET.DeflateString(New String(sQDBIInt.HDiSsn), 2, "0", True)
                tmpRec.HYear2 = TELTANORNetBase.QSSHPNET.QDBIYearToVBStr(New String(sQDBIInt.HYear), "XX")
                tmpRec.HAuditId = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.HAuditId))
                tmpRec.HAuditDate = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.HAuditDate))
                ' CInt on a number up to 8 or 9 digits stays in range, since 999,999,999 is below
                ' Integer's 2,147,483,647 limit.
                tmpRec.HAuditTime = CInt(TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.HAuditTime), 0))
                tmpRec.HContractType = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.HContractType))
                tmpRec.HContractNo = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.HContractNo))
                tmpRec.HContractNoRev = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.HContractNoRev))
                ' Signed QDBI money is read passing 2, matching the 9 and 2 used when writing, and
                ' converted to Double.
                tmpRec.HContractPay = Convert.ToDouble(TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.HContractPay), 2))
                tmpRec.HFtdPaid = Convert.ToDouble(TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.HFtdPaid), 2))
                tmpRec.HAdjPaid = Convert.ToDouble(TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.HAdjPaid), 2))
                tmpRec.HFirstUploadDate = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.HFirstUploadDate))
                tmpRec.HLastUploadDate = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.HLastUploadDate))
                tmpRec.HLastCheckDate = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.HLastCheckDate))
                tmpRec.HLastCheckAmount = Convert.ToDouble(TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.HLastCheckAmount), 2))
                tmpRec.HLastCheckNum = CInt(TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.HLastCheckNum), 0))
                tmpRec.HStatus = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.HStatus))
                tmpRec.HMf = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.HMf))
                tmpRec.HAdjContract = Convert.ToDouble(TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.HAdjContract), 2))
            Else
                ' The HP branch reads every slot, including HSsn0, HSsn10 and HRfu, so an HP round
                ' trip restores all of the record's fields.
                sHPInt = sHPInt.FromString(str)
                tmpRec.HDiSsn = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.HDiSsn))
                tmpRec.HSsn0 = CInt(TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.HSsn0), 0))
                tmpRec.HSsn = CInt(TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.HSsn), 0))
                tmpRec.HDist1 = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.HDist1))
                tmpRec.HSsn10 = CInt(TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.HSsn10), 0))
                tmpRec.HSsn1 = CInt(TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.HSsn1), 0))
                tmpRec.HYear = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.HYear))
                tmpRec.HDist2 = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.HDist2))
                tmpRec.HYear2 = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.HYear2))
                tmpRec.HAuditId = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.HAuditId))
                tmpRec.HAuditDate = TELTANORNetBase.QSSHPNET.COMPToVBDate(New String(sHPInt.HAuditDate))
                ' COMPToVar reverses the VarToCOMP call used for the audit time in AsString.
                tmpRec.HAuditTime = CInt(TELTANORNetBase.QSSHPNET.COMPToVar(New String(sHPInt.HAuditTime), 0))
                tmpRec.HContractType = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.HContractType))
                tmpRec.HContractNo = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.HContractNo))
                tmpRec.HContractNoRev = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.HContractNoRev))
                ' COMP3ToVar is passed 9 and 2 again here, the same values AsString gave
                ' VarToCOMP3, so the packed value unpacks at the same size and scale.
                tmpRec.HContractPay = CDbl(TELTANORNetBase.QSSHPNET.COMP3ToVar(New String(sHPInt.HContractPay), 9, 2))
                tmpRec.HFtdPaid = CDbl(TELTANORNetBase.QSSHPNET.COMP3ToVar(New String(sHPInt.HFtdPaid), 9, 2))
                tmpRec.HAdjPaid = CDbl(TELTANORNetBase.QSSHPNET.COMP3ToVar(New String(sHPInt.HAdjPaid), 9, 2))
                tmpRec.HFirstUploadDate = TELTANORNetBase.QSSHPNET.COMPToVBDate(New String(sHPInt.HFirstUploadDate))
                tmpRec.HLastUploadDate = TELTANORNetBase.QSSHPNET.COMPToVBDate(New String(sHPInt.HLastUploadDate))
                tmpRec.HLastCheckDate = TELTANORNetBase.QSSHPNET.COMPToVBDate(New String(sHPInt.HLastCheckDate))
                ' The last check amount unpacks with 5 and 2, matching its write side.
                tmpRec.HLastCheckAmount = CDbl(TELTANORNetBase.QSSHPNET.COMP3ToVar(New String(sHPInt.HLastCheckAmount), 5, 2))
                tmpRec.HLastCheckNum = CInt(TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.HLastCheckNum), 0))
                tmpRec.HStatus = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.HStatus))
                tmpRec.HMf = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.HMf))
                tmpRec.HAdjContract = CDbl(TELTANORNetBase.QSSHPNET.COMP3ToVar(New String(sHPInt.HAdjContract), 9, 2))
                ' HRfu is read back as a string, including any padding spaces that HPStrToVBStr
                ' leaves.
                tmpRec.HRfu = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.HRfu))
            End If
            ' The record is only returned after all slots convert; any conversion failure jumps to
            ' the catch, so no partly filled record is returned.
            retVal = tmpRec
        Catch ex As System.Exception
            ' As in AsString, a message box is shown first and then an ApplicationException
            ' carrying the original text is thrown, so callers never get a default record back on
            ' bad input.
            MsgBox("Error in Public FromString.  Class>PERPAY and structure>D_PAY_CONT_HDR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString, MsgBoxStyle.OkOnly)
            Throw (New System.ApplicationException("Error in Public FromString.  Class>PERPAY and structure>D_PAY_CONT_HDR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString))
        End Try
        Return (retVal)
    End Function

    ''' <summary>
    ''' The obj argument is not used; the text always comes from this instance through AsString with
    ''' the given format.
    ''' </summary>
    Public Function ObjectToString(ByVal obj As TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.ObjectToString
        Return (Me.AsString(DataFormatString))
    End Function

    ''' <summary>
    ''' The returned structure is boxed into the interface type, so the caller gets a copy separate
    ''' from this instance.
    ''' </summary>
    Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As TELTANORNetBase.IMasterfileRetriever Implements TELTANORNetBase.IMasterfileRetriever.StringToObject
        StringToObject = Me.FromString(str, DataFormatString)
    End Function
#End Region

End Structure

End Class
