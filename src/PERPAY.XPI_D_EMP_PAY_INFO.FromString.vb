' Turns one raw employee pay record string into an XPI_D_EMP_PAY_INFO value. It decodes the QDBI
' layout, or the HP layout for any other format name, and exposes that decoding and the matching
' AsString encoding through the IMasterfileRetriever interface. FromString first parses the text
' into an intermediate layout value (sQDBIInt or sHPInt). It then runs each field of that layout
' through a QSSHPNET converter chosen by field kind: text, signed or packed-decimal amount, date,
' or time. StringToObject and ObjectToString are thin adapters that let generic masterfile code
' call FromString and AsString without knowing this type, and Option Strict Off lets the converter
' results be assigned to the fields without explicit casts.
Option Strict Off

Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetBase.QSSHPNET

Partial Public Class PERPAY

    Partial Public Structure XPI_D_EMP_PAY_INFO
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

#Region " Public Variables "
        'PIEIH AUDIT TIME
        'PIEIH AUDIT DISTRICT AND OFFICER ID

#End Region

#Region " Public Methods and Properties "

        ''' <summary>
        ''' Returns a new value rather than filling Me, so the caller must use the return value. Any
        ''' exception raised while parsing or converting is reported to the user and rethrown as an
        ''' ApplicationException, so a malformed record never reaches the Return with a partly
        ''' filled result.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As XPI_D_EMP_PAY_INFO
            Try
                ' Fields that the chosen branch does not assign keep the values a new structure
                ' starts with. In the QDBI branch this includes PieiSsn0 and PieiSsn02, which only
                ' the HP branch fills.
                Dim payInfo As New XPI_D_EMP_PAY_INFO
                ' The format name is compared after trimming and upper-casing, so " qdbi " selects
                ' the QDBI branch, while every other value, including "HP" or an empty string,
                ' falls through to the HP layout.
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        ' The parsed layout is kept in sQDBIInt, which is not local to this
                        ' method, so it still holds this record after the call; payInfo itself
                        ' only receives the converted fields below.
                        sQDBIInt = sQDBIInt.FromString(str)
                        ' The QDBI layout has a single district source. PieiDiSsn feeds PieiDiSsn,
                        ' PieiDistNo, PieiDiNo2 and PieiDiNo through the same DeflateString call
                        ' with 2, "0" and True, so all four always come out equal for a QDBI
                        ' record.
                        payInfo.PieiDiSsn = QSSHPNET.DeflateString(sQDBIInt.PieiDiSsn, 2, "0", True)
                        ' PieiSsn2 below is filled from this same layout field, and PieiId is
                        ' filled from PieiId2, so each pair holds identical text for a QDBI
                        ' record.
                        payInfo.PieiSsn = QSSHPNET.HPStrToVBStr(sQDBIInt.PieiSsn)
                        payInfo.PieiDistNo = QSSHPNET.DeflateString(sQDBIInt.PieiDiSsn, 2, "0", True)
                        ' The year is decoded by QDBIYearToVBStr with "XX" as the second argument.
                        ' PieiYrNo2 and PieiYrNo repeat this exact call, so the three year fields
                        ' match.
                        payInfo.PieiYearNo = QSSHPNET.QDBIYearToVBStr(sQDBIInt.PieiYearNo, "XX")
                        payInfo.PieiDiNo2 = QSSHPNET.DeflateString(sQDBIInt.PieiDiSsn, 2, "0", True)
                        payInfo.PieiYrNo2 = QSSHPNET.QDBIYearToVBStr(sQDBIInt.PieiYearNo, "XX")
                        payInfo.PieiId2 = QSSHPNET.HPStrToVBStr(sQDBIInt.PieiId2)
                        payInfo.PieiDiNo = QSSHPNET.DeflateString(sQDBIInt.PieiDiSsn, 2, "0", True)
                        payInfo.PieiYrNo = QSSHPNET.QDBIYearToVBStr(sQDBIInt.PieiYearNo, "XX")
                        payInfo.PieiId = QSSHPNET.HPStrToVBStr(sQDBIInt.PieiId2)
                        payInfo.PieiSsn2 = QSSHPNET.HPStrToVBStr(sQDBIInt.PieiSsn)
                        payInfo.PieiSeq = QSSHPNET.HPStrToVBStr(sQDBIInt.PieiSeq)
                        ' Amounts in the QDBI layout are signed numbers converted by
                        ' QDBISignedNumToVar, each with 2 as the second argument. The HP branch
                        ' reads the same fields as COMP-3 packed decimals instead.
                        payInfo.PieiGross = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PieiGross, 2)
                        payInfo.PieiFedTax = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PieiFedTax, 2)
                        payInfo.PieiStateTax = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PieiStateTax, 2)
                        payInfo.PieiOasdi = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PieiOasdi, 2)
                        payInfo.PieiOasdiGross = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PieiOasdiGross, 2)
                        ' Code fields such as PieiMedicareCode sit among the amounts but are
                        ' converted as text with HPStrToVBStr, not as numbers.
                        payInfo.PieiMedicareCode = QSSHPNET.HPStrToVBStr(sQDBIInt.PieiMedicareCode)
                        payInfo.PieiMedicare = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PieiMedicare, 2)
                        payInfo.PieiMedicareGross = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PieiMedicareGross, 2)
                        payInfo.PieiRetCode = QSSHPNET.HPStrToVBStr(sQDBIInt.PieiRetCode)
                        payInfo.PieiRetire = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PieiRetire, 2)
                        payInfo.PieiRetireGross = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PieiRetireGross, 2)
                        payInfo.PieiRetDef = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PieiRetDef, 2)
                        payInfo.PieiRetAdjCode1 = QSSHPNET.HPStrToVBStr(sQDBIInt.PieiRetAdjCode1)
                        payInfo.PieiRetAdjCode2 = QSSHPNET.HPStrToVBStr(sQDBIInt.PieiRetAdjCode2)
                        payInfo.PieiRetAdj = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PieiRetAdj, 2)
                        payInfo.PieiRetRedepCode = QSSHPNET.HPStrToVBStr(sQDBIInt.PieiRetRedepCode)
                        payInfo.PieiRetRedep = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PieiRetRedep, 2)
                        payInfo.PieiSdi = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PieiSdi, 2)
                        payInfo.PieiSdiGross = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PieiSdiGross, 2)
                        payInfo.PieiEic = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PieiEic, 2)
                        payInfo.PieiEmpcCode = QSSHPNET.HPStrToVBStr(sQDBIInt.PieiEmpcCode)
                        payInfo.PieiEsa = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PieiEsa, 2)
                        payInfo.PieiDd = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PieiDd, 2)
                        payInfo.PieiSummerDef = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PieiSummerDef, 2)
                        payInfo.PieiSurvBen = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PieiSurvBen, 2)
                        payInfo.PieiNetPay = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PieiNetPay, 2)
                        payInfo.PieiWrNo = QSSHPNET.HPStrToVBStr(sQDBIInt.PieiWrNo)
                        payInfo.PieiRetDedEmpr = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PieiRetDedEmpr, 2)
                        payInfo.PieiRetAdjEmpr = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PieiRetAdjEmpr, 2)
                        ' The Ctd amounts use the same converter and argument as the per-period
                        ' amounts in this layout. In the HP branch, by contrast, the Ctd gross
                        ' fields use a wider setting.
                        payInfo.PieiCtdGross = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PieiCtdGross, 2)
                        payInfo.PieiCtdFedTax = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PieiCtdFedTax, 2)
                        payInfo.PieiCtdStateTax = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PieiCtdStateTax, 2)
                        payInfo.PieiCtdOasdi = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PieiCtdOasdi, 2)
                        payInfo.PieiCtdOasdiGross = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PieiCtdOasdiGross, 2)
                        payInfo.PieiCtdMedicare = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PieiCtdMedicare, 2)
                        payInfo.PieiCtdMedicareGross = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PieiCtdMedicareGross, 2)
                        payInfo.PieiCtdSdi = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PieiCtdSdi, 2)
                        payInfo.PieiCtdSdiGross = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PieiCtdSdiGross, 2)
                        payInfo.PieiCtdRetire = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PieiCtdRetire, 2)
                        payInfo.PieiCtdRetireGross = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PieiCtdRetireGross, 2)
                        payInfo.PieiCtdDeferred = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PieiCtdDeferred, 2)
                        payInfo.PieiCtdEic = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PieiCtdEic, 2)
                        payInfo.PieiCtdEsa = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PieiCtdEsa, 2)
                        payInfo.PieiCtdSurvBen = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PieiCtdSurvBen, 2)
                        ' Dates here come from unsigned numeric fields via HPUnsignedNumToVBDate,
                        ' the same helper used for PieiAuditDate below.
                        payInfo.PieiDatePerEnd = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.PieiDatePerEnd)
                        payInfo.PieiLastName = QSSHPNET.HPStrToVBStr(sQDBIInt.PieiLastName)
                        payInfo.PieiFirstName = QSSHPNET.HPStrToVBStr(sQDBIInt.PieiFirstName)
                        payInfo.PieiMidInit = QSSHPNET.HPStrToVBStr(sQDBIInt.PieiMidInit)
                        payInfo.PieiStreet = QSSHPNET.HPStrToVBStr(sQDBIInt.PieiStreet)
                        payInfo.PieiCity = QSSHPNET.HPStrToVBStr(sQDBIInt.PieiCity)
                        payInfo.PieiState = QSSHPNET.HPStrToVBStr(sQDBIInt.PieiState)
                        payInfo.PieiZipCode = QSSHPNET.HPStrToVBStr(sQDBIInt.PieiZipCode)
                        payInfo.PieiAuditDate = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.PieiAuditDate)
                        ' Audit time is read as an unsigned number with 0 as the second argument,
                        ' where the amounts pass 2.
                        payInfo.PieiAuditTime = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.PieiAuditTime, 0)
                        payInfo.PieiAuditId = QSSHPNET.HPStrToVBStr(sQDBIInt.PieiAuditId)
                    ' Any format name other than QDBI lands here, so a misspelt name is parsed
                    ' with the HP layout rather than rejected.
                    Case Else
                        ' As in the QDBI branch, the parsed layout stays in sHPInt after the call.
                        ' In this layout every identifier field, including PieiSsn0 and PieiSsn02,
                        ' has its own source field and is converted with HPStrToVBStr.
                        sHPInt = sHPInt.FromString(str)
                        payInfo.PieiDiSsn = QSSHPNET.HPStrToVBStr(sHPInt.PieiDiSsn)
                        payInfo.PieiSsn0 = QSSHPNET.HPStrToVBStr(sHPInt.PieiSsn0)
                        payInfo.PieiSsn = QSSHPNET.HPStrToVBStr(sHPInt.PieiSsn)
                        payInfo.PieiDistNo = QSSHPNET.HPStrToVBStr(sHPInt.PieiDistNo)
                        payInfo.PieiYearNo = QSSHPNET.HPStrToVBStr(sHPInt.PieiYearNo)
                        payInfo.PieiDiNo2 = QSSHPNET.HPStrToVBStr(sHPInt.PieiDiNo2)
                        payInfo.PieiYrNo2 = QSSHPNET.HPStrToVBStr(sHPInt.PieiYrNo2)
                        payInfo.PieiId2 = QSSHPNET.HPStrToVBStr(sHPInt.PieiId2)
                        payInfo.PieiDiNo = QSSHPNET.HPStrToVBStr(sHPInt.PieiDiNo)
                        payInfo.PieiYrNo = QSSHPNET.HPStrToVBStr(sHPInt.PieiYrNo)
                        payInfo.PieiId = QSSHPNET.HPStrToVBStr(sHPInt.PieiId)
                        payInfo.PieiSsn02 = QSSHPNET.HPStrToVBStr(sHPInt.PieiSsn02)
                        payInfo.PieiSsn2 = QSSHPNET.HPStrToVBStr(sHPInt.PieiSsn2)
                        payInfo.PieiSeq = QSSHPNET.HPStrToVBStr(sHPInt.PieiSeq)
                        ' Amounts are COMP-3 packed decimals, and COMP3ToVar receives 5 and 2 for
                        ' most of them.
                        payInfo.PieiGross = QSSHPNET.COMP3ToVar(sHPInt.PieiGross, 5, 2)
                        payInfo.PieiFedTax = QSSHPNET.COMP3ToVar(sHPInt.PieiFedTax, 5, 2)
                        payInfo.PieiStateTax = QSSHPNET.COMP3ToVar(sHPInt.PieiStateTax, 5, 2)
                        payInfo.PieiOasdi = QSSHPNET.COMP3ToVar(sHPInt.PieiOasdi, 5, 2)
                        payInfo.PieiOasdiGross = QSSHPNET.COMP3ToVar(sHPInt.PieiOasdiGross, 5, 2)
                        payInfo.PieiMedicareCode = QSSHPNET.HPStrToVBStr(sHPInt.PieiMedicareCode)
                        payInfo.PieiMedicare = QSSHPNET.COMP3ToVar(sHPInt.PieiMedicare, 5, 2)
                        payInfo.PieiMedicareGross = QSSHPNET.COMP3ToVar(sHPInt.PieiMedicareGross, 5, 2)
                        payInfo.PieiRetCode = QSSHPNET.HPStrToVBStr(sHPInt.PieiRetCode)
                        payInfo.PieiRetire = QSSHPNET.COMP3ToVar(sHPInt.PieiRetire, 5, 2)
                        payInfo.PieiRetireGross = QSSHPNET.COMP3ToVar(sHPInt.PieiRetireGross, 5, 2)
                        payInfo.PieiRetDef = QSSHPNET.COMP3ToVar(sHPInt.PieiRetDef, 5, 2)
                        payInfo.PieiRetAdjCode1 = QSSHPNET.HPStrToVBStr(sHPInt.PieiRetAdjCode1)
                        payInfo.PieiRetAdjCode2 = QSSHPNET.HPStrToVBStr(sHPInt.PieiRetAdjCode2)
                        payInfo.PieiRetAdj = QSSHPNET.COMP3ToVar(sHPInt.PieiRetAdj, 5, 2)
                        payInfo.PieiRetRedepCode = QSSHPNET.HPStrToVBStr(sHPInt.PieiRetRedepCode)
                        payInfo.PieiRetRedep = QSSHPNET.COMP3ToVar(sHPInt.PieiRetRedep, 5, 2)
                        payInfo.PieiSdi = QSSHPNET.COMP3ToVar(sHPInt.PieiSdi, 5, 2)
                        payInfo.PieiSdiGross = QSSHPNET.COMP3ToVar(sHPInt.PieiSdiGross, 5, 2)
                        payInfo.PieiEic = QSSHPNET.COMP3ToVar(sHPInt.PieiEic, 5, 2)
                        payInfo.PieiEmpcCode = QSSHPNET.HPStrToVBStr(sHPInt.PieiEmpcCode)
                        payInfo.PieiEsa = QSSHPNET.COMP3ToVar(sHPInt.PieiEsa, 5, 2)
                        payInfo.PieiDd = QSSHPNET.COMP3ToVar(sHPInt.PieiDd, 5, 2)
                        payInfo.PieiSummerDef = QSSHPNET.COMP3ToVar(sHPInt.PieiSummerDef, 5, 2)
                        payInfo.PieiSurvBen = QSSHPNET.COMP3ToVar(sHPInt.PieiSurvBen, 5, 2)
                        payInfo.PieiNetPay = QSSHPNET.COMP3ToVar(sHPInt.PieiNetPay, 5, 2)
                        payInfo.PieiWrNo = QSSHPNET.HPStrToVBStr(sHPInt.PieiWrNo)
                        payInfo.PieiRetDedEmpr = QSSHPNET.COMP3ToVar(sHPInt.PieiRetDedEmpr, 5, 2)
                        payInfo.PieiRetAdjEmpr = QSSHPNET.COMP3ToVar(sHPInt.PieiRetAdjEmpr, 5, 2)
                        ' The five cumulative gross fields (PieiCtdGross, PieiCtdOasdiGross,
                        ' PieiCtdMedicareGross, PieiCtdSdiGross and PieiCtdRetireGross) pass 9
                        ' instead of 5, and every other Ctd amount keeps 5. A change to the record
                        ' layout must keep these two groups apart.
                        payInfo.PieiCtdGross = QSSHPNET.COMP3ToVar(sHPInt.PieiCtdGross, 9, 2)
                        payInfo.PieiCtdFedTax = QSSHPNET.COMP3ToVar(sHPInt.PieiCtdFedTax, 5, 2)
                        payInfo.PieiCtdStateTax = QSSHPNET.COMP3ToVar(sHPInt.PieiCtdStateTax, 5, 2)
                        payInfo.PieiCtdOasdi = QSSHPNET.COMP3ToVar(sHPInt.PieiCtdOasdi, 5, 2)
                        payInfo.PieiCtdOasdiGross = QSSHPNET.COMP3ToVar(sHPInt.PieiCtdOasdiGross, 9, 2)
                        payInfo.PieiCtdMedicare = QSSHPNET.COMP3ToVar(sHPInt.PieiCtdMedicare, 5, 2)
                        payInfo.PieiCtdMedicareGross = QSSHPNET.COMP3ToVar(sHPInt.PieiCtdMedicareGross, 9, 2)
                        payInfo.PieiCtdSdi = QSSHPNET.COMP3ToVar(sHPInt.PieiCtdSdi, 5, 2)
                        payInfo.PieiCtdSdiGross = QSSHPNET.COMP3ToVar(sHPInt.PieiCtdSdiGross, 9, 2)
                        payInfo.PieiCtdRetire = QSSHPNET.COMP3ToVar(sHPInt.PieiCtdRetire, 5, 2)
                        payInfo.PieiCtdRetireGross = QSSHPNET.COMP3ToVar(sHPInt.PieiCtdRetireGross, 9, 2)
                        payInfo.PieiCtdDeferred = QSSHPNET.COMP3ToVar(sHPInt.PieiCtdDeferred, 5, 2)
                        payInfo.PieiCtdEic = QSSHPNET.COMP3ToVar(sHPInt.PieiCtdEic, 5, 2)
                        payInfo.PieiCtdEsa = QSSHPNET.COMP3ToVar(sHPInt.PieiCtdEsa, 5, 2)
                        payInfo.PieiCtdSurvBen = QSSHPNET.COMP3ToVar(sHPInt.PieiCtdSurvBen, 5, 2)
                        ' HP dates are COMP fields decoded by COMPToVBDate, which is also used for
                        ' PieiAuditDate.
                        payInfo.PieiDatePerEnd = QSSHPNET.COMPToVBDate(sHPInt.PieiDatePerEnd)
                        payInfo.PieiLastName = QSSHPNET.HPStrToVBStr(sHPInt.PieiLastName)
                        payInfo.PieiFirstName = QSSHPNET.HPStrToVBStr(sHPInt.PieiFirstName)
                        payInfo.PieiMidInit = QSSHPNET.HPStrToVBStr(sHPInt.PieiMidInit)
                        payInfo.PieiStreet = QSSHPNET.HPStrToVBStr(sHPInt.PieiStreet)
                        payInfo.PieiCity = QSSHPNET.HPStrToVBStr(sHPInt.PieiCity)
                        payInfo.PieiState = QSSHPNET.HPStrToVBStr(sHPInt.PieiState)
                        payInfo.PieiZipCode = QSSHPNET.HPStrToVBStr(sHPInt.PieiZipCode)
                        payInfo.PieiAuditDate = QSSHPNET.COMPToVBDate(sHPInt.PieiAuditDate)
                        ' Audit time goes through COMPToVar with 0 as the second argument, the HP
                        ' counterpart of HPUnsignedNumToVar in the QDBI branch.
                        payInfo.PieiAuditTime = QSSHPNET.COMPToVar(sHPInt.PieiAuditTime, 0)
                        payInfo.PieiAuditId = QSSHPNET.HPStrToVBStr(sHPInt.PieiAuditId)
                End Select
                ' Reached only when every conversion in the chosen branch succeeded.
                Return payInfo
            Catch ex As Exception
                ' MsgBox is modal, so the rethrow below happens only after the user closes the
                ' box.
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>XPI_D_EMP_PAY_INFO.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                ' The new ApplicationException carries the original message and stack trace only
                ' as text. The original exception is not attached as InnerException, so callers
                ' cannot catch the failure by its original type.
                Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>XPI_D_EMP_PAY_INFO.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' The obj argument is ignored, and the result is always this instance encoded by AsString
        ''' in the given format. Callers must therefore invoke this on the value they want to
        ''' serialize.
        ''' </summary>
        Public Function ObjectToString(obj As TELTANORNetBase.IMasterfileRetriever, DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return Me.AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Decodes str with FromString, so the data comes only from str and not from the instance
        ''' this is called on. The returned structure is boxed into the interface type.
        ''' </summary>
        Public Function StringToObject(str As String, DataFormatString As String) As TELTANORNetBase.IMasterfileRetriever Implements TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return Me.FromString(str, DataFormatString)
        End Function

#End Region

#Region " Private Variables "

#End Region

    End Structure

End Class
