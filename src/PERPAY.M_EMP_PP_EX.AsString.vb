' Turns the structure's fields into a fixed-width record string, in one of two layouts chosen by a
' format name. The name "QDBI" fills the sQDBIInt work struct, and any other name fills sHPInt.
' Each field is padded to its width and passed through a QSSHPNET converter. The filled work
' struct's own AsString then produces the returned text. A failure shows a message box and is
' rethrown as an ApplicationException that carries the original message and stack trace text.
Imports System
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetShared

Partial Public Class PERPAY

    Partial Public Structure M_EMP_PP_EX
        Implements TELTANORNetBase.IMasterfileRetriever
#Region "Master File Variables"
#End Region
        'Copies local instance into the module work struct and returns it as a string
        Public Function AsString(ByVal DataFormatString As String) As String Implements IMasterfileRetriever.AsString
            ' The name is upper-cased and trimmed before the match, so " qdbi " also selects the
            ' QDBI layout. Any other text, including an empty string, falls to Case Else.
            Select Case Trim(UCase(DataFormatString))
                Case "QDBI"
                    Try
                        ' Every field of sQDBIInt is assigned in this block before its AsString is
                        ' read at the end, so a changed field width here changes the record
                        ' length.
                        With sQDBIInt
                            ' In this layout DiSsn is three wide and goes through InflateString
                            ' with fill argument "0", not VBStrToHPStr. For example, "AB" is
                            ' padded to "AB " before the call. A null value passes three spaces to
                            ' the same call.
                            If Me.DiSsn IsNot Nothing Then .DiSsn = QSSHPNET.InflateString(Me.DiSsn.PadRight(3), 3, "0", False) Else .DiSsn = QSSHPNET.InflateString(Space(3), 3, "0", False)
                            ' Numeric fields take no null check here; the value goes straight to
                            ' VarToHPUnsignedNum with a width of 9 digits.
                            .Ssn = QSSHPNET.VarToHPUnsignedNum(Me.Ssn, 9)
                            ' PadRight only lengthens. A 10-character street becomes 30 by adding
                            ' 20 spaces, but a 35-character street reaches the converter
                            ' unshortened.
                            If Me.Street IsNot Nothing Then .Street = QSSHPNET.VBStrToHPStr(Me.Street.PadRight(30), 30) Else .Street = QSSHPNET.VBStrToHPStr(Space(30), 30)
                            If Me.StreetX IsNot Nothing Then .StreetX = QSSHPNET.VBStrToHPStr(Me.StreetX.PadRight(10), 10) Else .StreetX = QSSHPNET.VBStrToHPStr(Space(10), 10)
                            If Me.City IsNot Nothing Then .City = QSSHPNET.VBStrToHPStr(Me.City.PadRight(18), 18) Else .City = QSSHPNET.VBStrToHPStr(Space(18), 18)
                            If Me.State IsNot Nothing Then .State = QSSHPNET.VBStrToHPStr(Me.State.PadRight(2), 2) Else .State = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If Me.ZipCode IsNot Nothing Then .ZipCode = QSSHPNET.VBStrToHPStr(Me.ZipCode.PadRight(10), 10) Else .ZipCode = QSSHPNET.VBStrToHPStr(Space(10), 10)
                            If Me.CitCountry IsNot Nothing Then .CitCountry = QSSHPNET.VBStrToHPStr(Me.CitCountry.PadRight(2), 2) Else .CitCountry = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            ' LcLangCode elements 0 to 2 map to _1 to _3. An array shorter than
                            ' three, or a null array, throws inside the Try and ends in the
                            ' handler below.
                            If Me.LcLangCode(0) IsNot Nothing Then .LcLangCode_1 = QSSHPNET.VBStrToHPStr(Me.LcLangCode(0).PadRight(2), 2) Else .LcLangCode_1 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If Me.LcLangCode(1) IsNot Nothing Then .LcLangCode_2 = QSSHPNET.VBStrToHPStr(Me.LcLangCode(1).PadRight(2), 2) Else .LcLangCode_2 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If Me.LcLangCode(2) IsNot Nothing Then .LcLangCode_3 = QSSHPNET.VBStrToHPStr(Me.LcLangCode(2).PadRight(2), 2) Else .LcLangCode_3 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If Me.RetMemberNo IsNot Nothing Then .RetMemberNo = QSSHPNET.VBStrToHPStr(Me.RetMemberNo.PadRight(10), 10) Else .RetMemberNo = QSSHPNET.VBStrToHPStr(Space(10), 10)
                            If Me.BtpAcpFlag IsNot Nothing Then .BtpAcpFlag = QSSHPNET.VBStrToHPStr(Me.BtpAcpFlag.PadRight(1), 1) Else .BtpAcpFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Me.BtpCStatus IsNot Nothing Then .BtpCStatus = QSSHPNET.VBStrToHPStr(Me.BtpCStatus.PadRight(1), 1) Else .BtpCStatus = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            ' In this layout dates go through VBDateToHPUnsignedNum, while the
                            ' other layout uses VBDateToCOMP for the same fields.
                            .BtpEntryDate = QSSHPNET.VBDateToHPUnsignedNum(Me.BtpEntryDate)
                            .BtpExitDate = QSSHPNET.VBDateToHPUnsignedNum(Me.BtpExitDate)
                            If Me.BtpExpYears IsNot Nothing Then .BtpExpYears = QSSHPNET.VBStrToHPStr(Me.BtpExpYears.PadRight(2), 2) Else .BtpExpYears = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If Me.BtpEvalScore IsNot Nothing Then .BtpEvalScore = QSSHPNET.VBStrToHPStr(Me.BtpEvalScore.PadRight(2), 2) Else .BtpEvalScore = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If Me.MdFlag IsNot Nothing Then .MdFlag = QSSHPNET.VBStrToHPStr(Me.MdFlag.PadRight(1), 1) Else .MdFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Me.Rffu IsNot Nothing Then .Rffu = QSSHPNET.VBStrToHPStr(Me.Rffu.PadRight(1), 1) Else .Rffu = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            ' The four MdDi elements, indexes 0 to 3, are three wide and inflated
                            ' like DiSsn. The other layout writes them as plain two-wide strings.
                            If Me.MdDi(0) IsNot Nothing Then .MdDi_1 = QSSHPNET.InflateString(Me.MdDi(0).PadRight(3), 3, "0", False) Else .MdDi_1 = QSSHPNET.InflateString(Space(3), 3, "0", False)
                            If Me.MdDi(1) IsNot Nothing Then .MdDi_2 = QSSHPNET.InflateString(Me.MdDi(1).PadRight(3), 3, "0", False) Else .MdDi_2 = QSSHPNET.InflateString(Space(3), 3, "0", False)
                            If Me.MdDi(2) IsNot Nothing Then .MdDi_3 = QSSHPNET.InflateString(Me.MdDi(2).PadRight(3), 3, "0", False) Else .MdDi_3 = QSSHPNET.InflateString(Space(3), 3, "0", False)
                            If Me.MdDi(3) IsNot Nothing Then .MdDi_4 = QSSHPNET.InflateString(Me.MdDi(3).PadRight(3), 3, "0", False) Else .MdDi_4 = QSSHPNET.InflateString(Space(3), 3, "0", False)
                            ' AuditId is eight wide here but four wide in the other layout.
                            If Me.AuditId IsNot Nothing Then .AuditId = QSSHPNET.VBStrToHPStr(Me.AuditId.PadRight(8), 8) Else .AuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                            .AuditDate = QSSHPNET.VBDateToHPUnsignedNum(Me.AuditDate)
                            ' AuditTime is written as an 8-digit unsigned number here, and through
                            ' VarToCOMP in the other layout.
                            .AuditTime = QSSHPNET.VarToHPUnsignedNum(Me.AuditTime, 8)
                            ' AddtlAreaCode (3 digits) and AddtlPhoneNo (7 digits) are written
                            ' only in this layout; sHPInt gets no phone fields.
                            .AddtlAreaCode = QSSHPNET.VarToHPUnsignedNum(Me.AddtlAreaCode, 3)
                            .AddtlPhoneNo = QSSHPNET.VarToHPUnsignedNum(Me.AddtlPhoneNo, 7)
                            ' The Return leaves the function from inside the With and Try blocks,
                            ' so nothing after this line runs on success.
                            Return sQDBIInt.AsString
                        End With
                    Catch ex As Exception
                        ' MsgBox blocks until the user closes it, and only then is the exception
                        ' rethrown. The new exception keeps the original message and stack trace
                        ' as text only, not as an inner exception.
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>M_EMP_PP_EX.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>M_EMP_PP_EX.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try

                ' This is the default layout for every format name other than "QDBI".
                Case Else
                    Try
                        With sHPInt
                            ' Here DiSsn is two wide and converted as an ordinary string with no
                            ' inflation.
                            If Me.DiSsn IsNot Nothing Then .DiSsn = QSSHPNET.VBStrToHPStr(Me.DiSsn.PadRight(2), 2) Else .DiSsn = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            ' Ssn0 is a one-digit number that exists only in this layout, written
                            ' ahead of the 9-digit Ssn.
                            .Ssn0 = QSSHPNET.VarToHPUnsignedNum(Me.Ssn0, 1)
                            .Ssn = QSSHPNET.VarToHPUnsignedNum(Me.Ssn, 9)
                            If Me.Street IsNot Nothing Then .Street = QSSHPNET.VBStrToHPStr(Me.Street.PadRight(30), 30) Else .Street = QSSHPNET.VBStrToHPStr(Space(30), 30)
                            If Me.StreetX IsNot Nothing Then .StreetX = QSSHPNET.VBStrToHPStr(Me.StreetX.PadRight(10), 10) Else .StreetX = QSSHPNET.VBStrToHPStr(Space(10), 10)
                            If Me.City IsNot Nothing Then .City = QSSHPNET.VBStrToHPStr(Me.City.PadRight(18), 18) Else .City = QSSHPNET.VBStrToHPStr(Space(18), 18)
                            If Me.State IsNot Nothing Then .State = QSSHPNET.VBStrToHPStr(Me.State.PadRight(2), 2) Else .State = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If Me.ZipCode IsNot Nothing Then .ZipCode = QSSHPNET.VBStrToHPStr(Me.ZipCode.PadRight(10), 10) Else .ZipCode = QSSHPNET.VBStrToHPStr(Space(10), 10)
                            If Me.CitCountry IsNot Nothing Then .CitCountry = QSSHPNET.VBStrToHPStr(Me.CitCountry.PadRight(2), 2) Else .CitCountry = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If Me.LcLangCode(0) IsNot Nothing Then .LcLangCode_1 = QSSHPNET.VBStrToHPStr(Me.LcLangCode(0).PadRight(2), 2) Else .LcLangCode_1 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If Me.LcLangCode(1) IsNot Nothing Then .LcLangCode_2 = QSSHPNET.VBStrToHPStr(Me.LcLangCode(1).PadRight(2), 2) Else .LcLangCode_2 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If Me.LcLangCode(2) IsNot Nothing Then .LcLangCode_3 = QSSHPNET.VBStrToHPStr(Me.LcLangCode(2).PadRight(2), 2) Else .LcLangCode_3 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If Me.RetMemberNo IsNot Nothing Then .RetMemberNo = QSSHPNET.VBStrToHPStr(Me.RetMemberNo.PadRight(10), 10) Else .RetMemberNo = QSSHPNET.VBStrToHPStr(Space(10), 10)
                            If Me.BtpAcpFlag IsNot Nothing Then .BtpAcpFlag = QSSHPNET.VBStrToHPStr(Me.BtpAcpFlag.PadRight(1), 1) Else .BtpAcpFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Me.BtpCStatus IsNot Nothing Then .BtpCStatus = QSSHPNET.VBStrToHPStr(Me.BtpCStatus.PadRight(1), 1) Else .BtpCStatus = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            ' Entry and exit dates are converted with VBDateToCOMP, and AuditDate
                            ' below is converted the same way.
                            .BtpEntryDate = QSSHPNET.VBDateToCOMP(Me.BtpEntryDate)
                            .BtpExitDate = QSSHPNET.VBDateToCOMP(Me.BtpExitDate)
                            If Me.BtpExpYears IsNot Nothing Then .BtpExpYears = QSSHPNET.VBStrToHPStr(Me.BtpExpYears.PadRight(2), 2) Else .BtpExpYears = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If Me.BtpEvalScore IsNot Nothing Then .BtpEvalScore = QSSHPNET.VBStrToHPStr(Me.BtpEvalScore.PadRight(2), 2) Else .BtpEvalScore = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If Me.MdFlag IsNot Nothing Then .MdFlag = QSSHPNET.VBStrToHPStr(Me.MdFlag.PadRight(1), 1) Else .MdFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Me.Rffu IsNot Nothing Then .Rffu = QSSHPNET.VBStrToHPStr(Me.Rffu.PadRight(1), 1) Else .Rffu = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            ' In this layout each MdDi element is padded to two and converted as
                            ' text. A null element becomes two spaces.
                            If Me.MdDi(0) IsNot Nothing Then .MdDi_1 = QSSHPNET.VBStrToHPStr(Me.MdDi(0).PadRight(2), 2) Else .MdDi_1 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If Me.MdDi(1) IsNot Nothing Then .MdDi_2 = QSSHPNET.VBStrToHPStr(Me.MdDi(1).PadRight(2), 2) Else .MdDi_2 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If Me.MdDi(2) IsNot Nothing Then .MdDi_3 = QSSHPNET.VBStrToHPStr(Me.MdDi(2).PadRight(2), 2) Else .MdDi_3 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If Me.MdDi(3) IsNot Nothing Then .MdDi_4 = QSSHPNET.VBStrToHPStr(Me.MdDi(3).PadRight(2), 2) Else .MdDi_4 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            ' AuditId takes four positions here. A longer value is not cut by
                            ' PadRight, so its final width is up to VBStrToHPStr.
                            If Me.AuditId IsNot Nothing Then .AuditId = QSSHPNET.VBStrToHPStr(Me.AuditId.PadRight(4), 4) Else .AuditId = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            .AuditDate = QSSHPNET.VBDateToCOMP(Me.AuditDate)
                            ' AuditTime uses VarToCOMP with width 8, unlike the unsigned-number
                            ' conversion in the QDBI layout.
                            .AuditTime = QSSHPNET.VarToCOMP(Me.AuditTime, 8)
                            ' This returns the text form of sHPInt after all of its fields have
                            ' been assigned above.
                            Return sHPInt.AsString
                        End With
                    Catch ex As Exception
                        ' Errors in the default layout get the same message box and rethrow as the
                        ' QDBI branch, with the same message text.
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>M_EMP_PP_EX.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>M_EMP_PP_EX.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
            End Select
        End Function
    End Structure
End Class
