' Builds a fixed-layout text record from one W2REC14 value, using one of two layouts chosen by the
' format argument of AsString. A format of "QDBI" fills the sQDBIInt member, and any other value
' fills sHPInt. Both branches pass every member through QSSHPNET converters: text is padded to a
' fixed width, whole numbers and the date become unsigned fields, and amounts become signed
' fields. Each branch then returns the filled member's own AsString. The branches differ at the
' start, in how DiNo is converted and whether Filler is written. A failure in either branch is
' shown in a message box and then rethrown as an ApplicationException.
Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetShared

Partial Public Class PERPAY

    Partial Public Structure W2REC14
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

#Region "query database operations"

        ''' <summary>
        ''' AsString implements IMasterfileRetriever.AsString, so callers holding the interface
        ''' reach this method. It returns the serialized record. As a side effect, it leaves
        ''' sQDBIInt or sHPInt holding the values written by the latest call for that format.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            ' Starts empty. On success both Case branches overwrite it, and on failure the Throw
            ' leaves before the Return, so the shown paths never return this empty value.
            Dim OutputString As String = ""
            ' The match ignores case and surrounding spaces. " qdbi " becomes "QDBI" and takes the
            ' first branch, while "HP", "" or a near miss such as "QDB" falls through to Case
            ' Else.
            Select Case Trim(UCase(DataFormatString))
                Case "QDBI"
                    ' The Try covers every field conversion and the final AsString call. A failure
                    ' in any single field therefore aborts the whole record, and no partly built
                    ' string is returned.
                    Try
                        ' Each leading-dot assignment below writes into sQDBIInt, field by field,
                        ' before that member is serialized at the end.
                        With sQDBIInt
                            ' DiNo takes a different route here than in Case Else. InflateString
                            ' is given width 3 and fill "0", while the other layout converts DiNo
                            ' as a 2-wide unsigned number followed by a separate 1-wide Filler.
                            .DiNo = QSSHPNET.InflateString(DiNo, 3, "0")
                            ' Whole-number identifiers go through VarToHPUnsignedNum with a fixed
                            ' width per field: 9 for Ssn, 6 for ExtrefNo and 3 for ControlDi. Both
                            ' layouts use the same widths.
                            .Ssn = QSSHPNET.VarToHPUnsignedNum(Ssn, 9)
                            ' Every text field follows this pattern. A non-Nothing value is
                            ' right-padded with spaces to the field width, and VBStrToHPStr then
                            ' receives that same width. Nothing becomes that many spaces, so a
                            ' Nothing member and an empty string yield the same field. PadRight
                            ' never shortens a string, so VBStrToHPStr decides what happens to a
                            ' value longer than the width.
                            If Not EmpType Is Nothing Then .EmpType = QSSHPNET.VBStrToHPStr(EmpType.PadRight(1), 1) Else .EmpType = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            .ExtrefNo = QSSHPNET.VarToHPUnsignedNum(ExtrefNo, 6)
                            ' TaxYear is handled as 4-wide text rather than as a number. A value
                            ' of "24" therefore reaches VBStrToHPStr as "24" followed by two
                            ' spaces, not as a zero-filled number.
                            If Not TaxYear Is Nothing Then .TaxYear = QSSHPNET.VBStrToHPStr(TaxYear.PadRight(4), 4) Else .TaxYear = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            ' The date is the only field converted without an explicit width
                            ' argument; its width comes from VBDateToHPUnsignedNum itself.
                            .DateChanged = QSSHPNET.VBDateToHPUnsignedNum(DateChanged)
                            ' For example, LastName "SMITH" (5 characters) is padded with 15
                            ' spaces to 20 characters before conversion. FirstName, Mi and Suffix
                            ' below work the same way with widths 12, 2 and 4.
                            If Not LastName Is Nothing Then .LastName = QSSHPNET.VBStrToHPStr(LastName.PadRight(20), 20) Else .LastName = QSSHPNET.VBStrToHPStr(Space(20), 20)
                            If Not FirstName Is Nothing Then .FirstName = QSSHPNET.VBStrToHPStr(FirstName.PadRight(12), 12) Else .FirstName = QSSHPNET.VBStrToHPStr(Space(12), 12)
                            If Not Mi Is Nothing Then .Mi = QSSHPNET.VBStrToHPStr(Mi.PadRight(2), 2) Else .Mi = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If Not Suffix Is Nothing Then .Suffix = QSSHPNET.VBStrToHPStr(Suffix.PadRight(4), 4) Else .Suffix = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            ' Street, City, State, ZipCode, ZipDash and ZipExt use widths 30, 18,
                            ' 2, 5, 1 and 4. ZipDash is its own one-character field, not part of
                            ' ZipCode or ZipExt.
                            If Not Street Is Nothing Then .Street = QSSHPNET.VBStrToHPStr(Street.PadRight(30), 30) Else .Street = QSSHPNET.VBStrToHPStr(Space(30), 30)
                            If Not City Is Nothing Then .City = QSSHPNET.VBStrToHPStr(City.PadRight(18), 18) Else .City = QSSHPNET.VBStrToHPStr(Space(18), 18)
                            If Not State Is Nothing Then .State = QSSHPNET.VBStrToHPStr(State.PadRight(2), 2) Else .State = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If Not ZipCode Is Nothing Then .ZipCode = QSSHPNET.VBStrToHPStr(ZipCode.PadRight(5), 5) Else .ZipCode = QSSHPNET.VBStrToHPStr(Space(5), 5)
                            If Not ZipDash Is Nothing Then .ZipDash = QSSHPNET.VBStrToHPStr(ZipDash.PadRight(1), 1) Else .ZipDash = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Not ZipExt Is Nothing Then .ZipExt = QSSHPNET.VBStrToHPStr(ZipExt.PadRight(4), 4) Else .ZipExt = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            ' PcNo and RetSystem are 2 wide, PayLoc, PayLoc2 and BirthYear are 4
                            ' wide, and ExemSit is 2 wide. BirthYear, like TaxYear, is text padded
                            ' with spaces rather than a number.
                            If Not PcNo Is Nothing Then .PcNo = QSSHPNET.VBStrToHPStr(PcNo.PadRight(2), 2) Else .PcNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If Not RetSystem Is Nothing Then .RetSystem = QSSHPNET.VBStrToHPStr(RetSystem.PadRight(2), 2) Else .RetSystem = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If Not PayLoc Is Nothing Then .PayLoc = QSSHPNET.VBStrToHPStr(PayLoc.PadRight(4), 4) Else .PayLoc = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            If Not PayLoc2 Is Nothing Then .PayLoc2 = QSSHPNET.VBStrToHPStr(PayLoc2.PadRight(4), 4) Else .PayLoc2 = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            If Not BirthYear Is Nothing Then .BirthYear = QSSHPNET.VBStrToHPStr(BirthYear.PadRight(4), 4) Else .BirthYear = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            If Not ExemSit Is Nothing Then .ExemSit = QSSHPNET.VBStrToHPStr(ExemSit.PadRight(2), 2) Else .ExemSit = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            ' At 36 characters, EmpInfoRfu is the widest text field before the
                            ' amounts, and Nothing gives 36 spaces.
                            If Not EmpInfoRfu Is Nothing Then .EmpInfoRfu = QSSHPNET.VBStrToHPStr(EmpInfoRfu.PadRight(36), 36) Else .EmpInfoRfu = QSSHPNET.VBStrToHPStr(Space(36), 36)
                            ' ControlDi is numeric with width 3, while ControlSeq right after it
                            ' is 5-wide text. A sequence such as "12" is therefore padded to "12"
                            ' plus three spaces rather than being zero-filled.
                            .ControlDi = QSSHPNET.VarToHPUnsignedNum(ControlDi, 3)
                            If Not ControlSeq Is Nothing Then .ControlSeq = QSSHPNET.VBStrToHPStr(ControlSeq.PadRight(5), 5) Else .ControlSeq = QSSHPNET.VBStrToHPStr(Space(5), 5)
                            If Not StateCode Is Nothing Then .StateCode = QSSHPNET.VBStrToHPStr(StateCode.PadRight(2), 2) Else .StateCode = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            ' The flags from HandEnteredFlag through SuppressW2Print are each one
                            ' character wide. A Nothing flag is written as a single space, the
                            ' same as a flag explicitly set to " ".
                            If Not HandEnteredFlag Is Nothing Then .HandEnteredFlag = QSSHPNET.VBStrToHPStr(HandEnteredFlag.PadRight(1), 1) Else .HandEnteredFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Not RetFlag Is Nothing Then .RetFlag = QSSHPNET.VBStrToHPStr(RetFlag.PadRight(1), 1) Else .RetFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Not SsnFlag Is Nothing Then .SsnFlag = QSSHPNET.VBStrToHPStr(SsnFlag.PadRight(1), 1) Else .SsnFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Not W23pSlFlag Is Nothing Then .W23pSlFlag = QSSHPNET.VBStrToHPStr(W23pSlFlag.PadRight(1), 1) Else .W23pSlFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Not RetplanFlag Is Nothing Then .RetplanFlag = QSSHPNET.VBStrToHPStr(RetplanFlag.PadRight(1), 1) Else .RetplanFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Not StatEmployee Is Nothing Then .StatEmployee = QSSHPNET.VBStrToHPStr(StatEmployee.PadRight(1), 1) Else .StatEmployee = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Not RecordSource Is Nothing Then .RecordSource = QSSHPNET.VBStrToHPStr(RecordSource.PadRight(1), 1) Else .RecordSource = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Not StateGrossIsValid Is Nothing Then .StateGrossIsValid = QSSHPNET.VBStrToHPStr(StateGrossIsValid.PadRight(1), 1) Else .StateGrossIsValid = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Not SuffixIsValid Is Nothing Then .SuffixIsValid = QSSHPNET.VBStrToHPStr(SuffixIsValid.PadRight(1), 1) Else .SuffixIsValid = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Not SuppressW2Print Is Nothing Then .SuppressW2Print = QSSHPNET.VBStrToHPStr(SuppressW2Print.PadRight(1), 1) Else .SuppressW2Print = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            ' FlagRfu closes the flag group with a 10-character text field.
                            If Not FlagRfu Is Nothing Then .FlagRfu = QSSHPNET.VBStrToHPStr(FlagRfu.PadRight(10), 10) Else .FlagRfu = QSSHPNET.VBStrToHPStr(Space(10), 10)
                            ' From here on, every amount field in both layouts uses
                            ' VarToQDBISignedNum with the same arguments, 7 and 2. The branches
                            ' share no table of these arguments, so a change to one field's
                            ' conversion must be made in both branches.
                            .FedGross = QSSHPNET.VarToQDBISignedNum(FedGross, 7, 2)
                            .FicaGross = QSSHPNET.VarToQDBISignedNum(FicaGross, 7, 2)
                            .Fica = QSSHPNET.VarToQDBISignedNum(Fica, 7, 2)
                            .MedicareGross = QSSHPNET.VarToQDBISignedNum(MedicareGross, 7, 2)
                            .Medicare = QSSHPNET.VarToQDBISignedNum(Medicare, 7, 2)
                            .Fit = QSSHPNET.VarToQDBISignedNum(Fit, 7, 2)
                            .Sit = QSSHPNET.VarToQDBISignedNum(Sit, 7, 2)
                            .Sdi = QSSHPNET.VarToQDBISignedNum(Sdi, 7, 2)
                            .Eic = QSSHPNET.VarToQDBISignedNum(Eic, 7, 2)
                            .CarAmount = QSSHPNET.VarToQDBISignedNum(CarAmount, 7, 2)
                            .FringeOther = QSSHPNET.VarToQDBISignedNum(FringeOther, 7, 2)
                            .NtxGross = QSSHPNET.VarToQDBISignedNum(NtxGross, 7, 2)
                            .Gli = QSSHPNET.VarToQDBISignedNum(Gli, 7, 2)
                            .Sui = QSSHPNET.VarToQDBISignedNum(Sui, 7, 2)
                            .NqpNon457 = QSSHPNET.VarToQDBISignedNum(NqpNon457, 7, 2)
                            .Nqp457 = QSSHPNET.VarToQDBISignedNum(Nqp457, 7, 2)
                            .Eme = QSSHPNET.VarToQDBISignedNum(Eme, 7, 2)
                            .StateGross = QSSHPNET.VarToQDBISignedNum(StateGross, 7, 2)
                            .RetAddBack = QSSHPNET.VarToQDBISignedNum(RetAddBack, 7, 2)
                            .DepCare = QSSHPNET.VarToQDBISignedNum(DepCare, 7, 2)
                            .LocalGross1 = QSSHPNET.VarToQDBISignedNum(LocalGross1, 7, 2)
                            .LocalTax1 = QSSHPNET.VarToQDBISignedNum(LocalTax1, 7, 2)
                            .LocalGross2 = QSSHPNET.VarToQDBISignedNum(LocalGross2, 7, 2)
                            .LocalTax2 = QSSHPNET.VarToQDBISignedNum(LocalTax2, 7, 2)
                            ' Each local and city code is 2-wide text, while its matching gross
                            ' and tax amounts are signed numbers. Each code therefore sits in a
                            ' different kind of field from the amounts that go with it.
                            If Not LocalCode1 Is Nothing Then .LocalCode1 = QSSHPNET.VBStrToHPStr(LocalCode1.PadRight(2), 2) Else .LocalCode1 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If Not LocalCode2 Is Nothing Then .LocalCode2 = QSSHPNET.VBStrToHPStr(LocalCode2.PadRight(2), 2) Else .LocalCode2 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If Not DcCode Is Nothing Then .DcCode = QSSHPNET.VBStrToHPStr(DcCode.PadRight(1), 1) Else .DcCode = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            ' Each deduction code (DcCode and AddDcCode1 to AddDcCode3) is 1-wide
                            ' text, followed by its Empe amount and then its Empr amount, in that
                            ' order.
                            .DcEmpe = QSSHPNET.VarToQDBISignedNum(DcEmpe, 7, 2)
                            .DcEmpr = QSSHPNET.VarToQDBISignedNum(DcEmpr, 7, 2)
                            If Not AddDcCode1 Is Nothing Then .AddDcCode1 = QSSHPNET.VBStrToHPStr(AddDcCode1.PadRight(1), 1) Else .AddDcCode1 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            .AddDcEmpe1 = QSSHPNET.VarToQDBISignedNum(AddDcEmpe1, 7, 2)
                            .AddDcEmpr1 = QSSHPNET.VarToQDBISignedNum(AddDcEmpr1, 7, 2)
                            If Not AddDcCode2 Is Nothing Then .AddDcCode2 = QSSHPNET.VBStrToHPStr(AddDcCode2.PadRight(1), 1) Else .AddDcCode2 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            .AddDcEmpe2 = QSSHPNET.VarToQDBISignedNum(AddDcEmpe2, 7, 2)
                            .AddDcEmpr2 = QSSHPNET.VarToQDBISignedNum(AddDcEmpr2, 7, 2)
                            If Not AddDcCode3 Is Nothing Then .AddDcCode3 = QSSHPNET.VBStrToHPStr(AddDcCode3.PadRight(1), 1) Else .AddDcCode3 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            .AddDcEmpe3 = QSSHPNET.VarToQDBISignedNum(AddDcEmpe3, 7, 2)
                            .AddDcEmpr3 = QSSHPNET.VarToQDBISignedNum(AddDcEmpr3, 7, 2)
                            .SickPay = QSSHPNET.VarToQDBISignedNum(SickPay, 7, 2)
                            .Ret1Ts = QSSHPNET.VarToQDBISignedNum(Ret1Ts, 7, 2)
                            .Ret2Ts = QSSHPNET.VarToQDBISignedNum(Ret2Ts, 7, 2)
                            .Ret3Ts = QSSHPNET.VarToQDBISignedNum(Ret3Ts, 7, 2)
                            .Section125 = QSSHPNET.VarToQDBISignedNum(Section125, 7, 2)
                            .OtherNtx = QSSHPNET.VarToQDBISignedNum(OtherNtx, 7, 2)
                            .UncollOasdi = QSSHPNET.VarToQDBISignedNum(UncollOasdi, 7, 2)
                            .UncollMedi = QSSHPNET.VarToQDBISignedNum(UncollMedi, 7, 2)
                            ' CityCode1 and CityCode2 are written together ahead of their four
                            ' amounts, unlike the local codes, which come after their amounts.
                            If Not CityCode1 Is Nothing Then .CityCode1 = QSSHPNET.VBStrToHPStr(CityCode1.PadRight(2), 2) Else .CityCode1 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If Not CityCode2 Is Nothing Then .CityCode2 = QSSHPNET.VBStrToHPStr(CityCode2.PadRight(2), 2) Else .CityCode2 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            .CityGross1 = QSSHPNET.VarToQDBISignedNum(CityGross1, 7, 2)
                            .CityTax1 = QSSHPNET.VarToQDBISignedNum(CityTax1, 7, 2)
                            .CityGross2 = QSSHPNET.VarToQDBISignedNum(CityGross2, 7, 2)
                            .CityTax2 = QSSHPNET.VarToQDBISignedNum(CityTax2, 7, 2)
                            .FitAddbackGross = QSSHPNET.VarToQDBISignedNum(FitAddbackGross, 7, 2)
                            .EmployerHsa = QSSHPNET.VarToQDBISignedNum(EmployerHsa, 7, 2)
                            .SitAddbackGross = QSSHPNET.VarToQDBISignedNum(SitAddbackGross, 7, 2)
                            .Roth401k = QSSHPNET.VarToQDBISignedNum(Roth401k, 7, 2)
                            .Roth403b = QSSHPNET.VarToQDBISignedNum(Roth403b, 7, 2)
                            .EmployerMsa = QSSHPNET.VarToQDBISignedNum(EmployerMsa, 7, 2)
                            .Seber = QSSHPNET.VarToQDBISignedNum(Seber, 7, 2)
                            .AdoptionBen = QSSHPNET.VarToQDBISignedNum(AdoptionBen, 7, 2)
                            .HireExemWages = QSSHPNET.VarToQDBISignedNum(HireExemWages, 7, 2)
                            .EmployerHealth = QSSHPNET.VarToQDBISignedNum(EmployerHealth, 7, 2)
                            .Roth457b = QSSHPNET.VarToQDBISignedNum(Roth457b, 7, 2)
                            .EmployerHealthAdj = QSSHPNET.VarToQDBISignedNum(EmployerHealthAdj, 7, 2)
                            ' RfuAmt is read at indexes 0 to 5 into RfuAmt_1 to RfuAmt_6. If
                            ' RfuAmt is Nothing or has fewer than six elements, the indexing
                            ' throws, and the Catch below turns that into an ApplicationException.
                            .RfuAmt_1 = QSSHPNET.VarToQDBISignedNum(RfuAmt(0), 7, 2)
                            .RfuAmt_2 = QSSHPNET.VarToQDBISignedNum(RfuAmt(1), 7, 2)
                            .RfuAmt_3 = QSSHPNET.VarToQDBISignedNum(RfuAmt(2), 7, 2)
                            .RfuAmt_4 = QSSHPNET.VarToQDBISignedNum(RfuAmt(3), 7, 2)
                            .RfuAmt_5 = QSSHPNET.VarToQDBISignedNum(RfuAmt(4), 7, 2)
                            .RfuAmt_6 = QSSHPNET.VarToQDBISignedNum(RfuAmt(5), 7, 2)
                            ' Rfu is the last field assigned in this branch, and as with the other
                            ' text fields, Nothing becomes spaces.
                            If Not Rfu Is Nothing Then .Rfu = QSSHPNET.VBStrToHPStr(Rfu.PadRight(36), 179) Else .Rfu = QSSHPNET.VBStrToHPStr(Space(36), 179)
                            ' The filled record's own AsString does the serializing, so the field
                            ' order and output length come from that record type, not from the
                            ' order of the assignments above.
                            OutputString = sQDBIInt.AsString
                        End With
                    Catch ex As Exception
                        ' MsgBox is modal, so the rethrow below runs only after someone dismisses
                        ' the box. Both the box and the exception carry the class and structure
                        ' names, the message and the stack trace text.
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>W2REC14.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        ' The original exception is not attached as InnerException. Only its
                        ' Message and StackTrace survive, as text inside the new message.
                        Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>W2REC14.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
                ' Every format other than "QDBI", including an empty string, builds the sHPInt
                ' layout.
                Case Else
                    Try
                        ' From here the assignments write into sHPInt instead of sQDBIInt, and
                        ' sHPInt is serialized at the end.
                        With sHPInt
                            ' Here DiNo is a 2-wide unsigned number and Filler is a separate
                            ' 1-wide unsigned number. Together they replace the single 3-wide
                            ' zero-filled DiNo of the QDBI branch. The assignments after them
                            ' repeat the QDBI branch field for field.
                            .DiNo = QSSHPNET.VarToHPUnsignedNum(DiNo, 2)
                            .Filler = QSSHPNET.VarToHPUnsignedNum(Filler, 1)
                            ' Ssn uses the same 9-wide unsigned conversion as the QDBI branch.
                            ' Nothing shared ties the two branches together, so when a field's
                            ' width changes, both must be edited.
                            .Ssn = QSSHPNET.VarToHPUnsignedNum(Ssn, 9)
                            If Not EmpType Is Nothing Then .EmpType = QSSHPNET.VBStrToHPStr(EmpType.PadRight(1), 1) Else .EmpType = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            .ExtrefNo = QSSHPNET.VarToHPUnsignedNum(ExtrefNo, 6)
                            If Not TaxYear Is Nothing Then .TaxYear = QSSHPNET.VBStrToHPStr(TaxYear.PadRight(4), 4) Else .TaxYear = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            ' Same width-less date conversion as in the QDBI branch.
                            .DateChanged = QSSHPNET.VBDateToHPUnsignedNum(DateChanged)
                            If Not LastName Is Nothing Then .LastName = QSSHPNET.VBStrToHPStr(LastName.PadRight(20), 20) Else .LastName = QSSHPNET.VBStrToHPStr(Space(20), 20)
                            If Not FirstName Is Nothing Then .FirstName = QSSHPNET.VBStrToHPStr(FirstName.PadRight(12), 12) Else .FirstName = QSSHPNET.VBStrToHPStr(Space(12), 12)
                            If Not Mi Is Nothing Then .Mi = QSSHPNET.VBStrToHPStr(Mi.PadRight(2), 2) Else .Mi = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If Not Suffix Is Nothing Then .Suffix = QSSHPNET.VBStrToHPStr(Suffix.PadRight(4), 4) Else .Suffix = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            If Not Street Is Nothing Then .Street = QSSHPNET.VBStrToHPStr(Street.PadRight(30), 30) Else .Street = QSSHPNET.VBStrToHPStr(Space(30), 30)
                            If Not City Is Nothing Then .City = QSSHPNET.VBStrToHPStr(City.PadRight(18), 18) Else .City = QSSHPNET.VBStrToHPStr(Space(18), 18)
                            If Not State Is Nothing Then .State = QSSHPNET.VBStrToHPStr(State.PadRight(2), 2) Else .State = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If Not ZipCode Is Nothing Then .ZipCode = QSSHPNET.VBStrToHPStr(ZipCode.PadRight(5), 5) Else .ZipCode = QSSHPNET.VBStrToHPStr(Space(5), 5)
                            If Not ZipDash Is Nothing Then .ZipDash = QSSHPNET.VBStrToHPStr(ZipDash.PadRight(1), 1) Else .ZipDash = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Not ZipExt Is Nothing Then .ZipExt = QSSHPNET.VBStrToHPStr(ZipExt.PadRight(4), 4) Else .ZipExt = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            If Not PcNo Is Nothing Then .PcNo = QSSHPNET.VBStrToHPStr(PcNo.PadRight(2), 2) Else .PcNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If Not RetSystem Is Nothing Then .RetSystem = QSSHPNET.VBStrToHPStr(RetSystem.PadRight(2), 2) Else .RetSystem = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If Not PayLoc Is Nothing Then .PayLoc = QSSHPNET.VBStrToHPStr(PayLoc.PadRight(4), 4) Else .PayLoc = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            If Not PayLoc2 Is Nothing Then .PayLoc2 = QSSHPNET.VBStrToHPStr(PayLoc2.PadRight(4), 4) Else .PayLoc2 = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            If Not BirthYear Is Nothing Then .BirthYear = QSSHPNET.VBStrToHPStr(BirthYear.PadRight(4), 4) Else .BirthYear = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            If Not ExemSit Is Nothing Then .ExemSit = QSSHPNET.VBStrToHPStr(ExemSit.PadRight(2), 2) Else .ExemSit = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            ' EmpInfoRfu is again 36 characters, and Nothing becomes 36 spaces.
                            If Not EmpInfoRfu Is Nothing Then .EmpInfoRfu = QSSHPNET.VBStrToHPStr(EmpInfoRfu.PadRight(36), 36) Else .EmpInfoRfu = QSSHPNET.VBStrToHPStr(Space(36), 36)
                            .ControlDi = QSSHPNET.VarToHPUnsignedNum(ControlDi, 3)
                            If Not ControlSeq Is Nothing Then .ControlSeq = QSSHPNET.VBStrToHPStr(ControlSeq.PadRight(5), 5) Else .ControlSeq = QSSHPNET.VBStrToHPStr(Space(5), 5)
                            If Not StateCode Is Nothing Then .StateCode = QSSHPNET.VBStrToHPStr(StateCode.PadRight(2), 2) Else .StateCode = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If Not HandEnteredFlag Is Nothing Then .HandEnteredFlag = QSSHPNET.VBStrToHPStr(HandEnteredFlag.PadRight(1), 1) Else .HandEnteredFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Not RetFlag Is Nothing Then .RetFlag = QSSHPNET.VBStrToHPStr(RetFlag.PadRight(1), 1) Else .RetFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Not SsnFlag Is Nothing Then .SsnFlag = QSSHPNET.VBStrToHPStr(SsnFlag.PadRight(1), 1) Else .SsnFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Not W23pSlFlag Is Nothing Then .W23pSlFlag = QSSHPNET.VBStrToHPStr(W23pSlFlag.PadRight(1), 1) Else .W23pSlFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Not RetplanFlag Is Nothing Then .RetplanFlag = QSSHPNET.VBStrToHPStr(RetplanFlag.PadRight(1), 1) Else .RetplanFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Not StatEmployee Is Nothing Then .StatEmployee = QSSHPNET.VBStrToHPStr(StatEmployee.PadRight(1), 1) Else .StatEmployee = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Not RecordSource Is Nothing Then .RecordSource = QSSHPNET.VBStrToHPStr(RecordSource.PadRight(1), 1) Else .RecordSource = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Not StateGrossIsValid Is Nothing Then .StateGrossIsValid = QSSHPNET.VBStrToHPStr(StateGrossIsValid.PadRight(1), 1) Else .StateGrossIsValid = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Not SuffixIsValid Is Nothing Then .SuffixIsValid = QSSHPNET.VBStrToHPStr(SuffixIsValid.PadRight(1), 1) Else .SuffixIsValid = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Not SuppressW2Print Is Nothing Then .SuppressW2Print = QSSHPNET.VBStrToHPStr(SuppressW2Print.PadRight(1), 1) Else .SuppressW2Print = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Not FlagRfu Is Nothing Then .FlagRfu = QSSHPNET.VBStrToHPStr(FlagRfu.PadRight(10), 10) Else .FlagRfu = QSSHPNET.VBStrToHPStr(Space(10), 10)
                            ' Amounts in this layout also go through VarToQDBISignedNum with 7 and
                            ' 2, not through a separate converter, so both layouts encode amounts
                            ' with the same helper and arguments.
                            .FedGross = QSSHPNET.VarToQDBISignedNum(FedGross, 7, 2)
                            .FicaGross = QSSHPNET.VarToQDBISignedNum(FicaGross, 7, 2)
                            .Fica = QSSHPNET.VarToQDBISignedNum(Fica, 7, 2)
                            .MedicareGross = QSSHPNET.VarToQDBISignedNum(MedicareGross, 7, 2)
                            .Medicare = QSSHPNET.VarToQDBISignedNum(Medicare, 7, 2)
                            .Fit = QSSHPNET.VarToQDBISignedNum(Fit, 7, 2)
                            .Sit = QSSHPNET.VarToQDBISignedNum(Sit, 7, 2)
                            .Sdi = QSSHPNET.VarToQDBISignedNum(Sdi, 7, 2)
                            .Eic = QSSHPNET.VarToQDBISignedNum(Eic, 7, 2)
                            .CarAmount = QSSHPNET.VarToQDBISignedNum(CarAmount, 7, 2)
                            .FringeOther = QSSHPNET.VarToQDBISignedNum(FringeOther, 7, 2)
                            .NtxGross = QSSHPNET.VarToQDBISignedNum(NtxGross, 7, 2)
                            .Gli = QSSHPNET.VarToQDBISignedNum(Gli, 7, 2)
                            .Sui = QSSHPNET.VarToQDBISignedNum(Sui, 7, 2)
                            .NqpNon457 = QSSHPNET.VarToQDBISignedNum(NqpNon457, 7, 2)
                            .Nqp457 = QSSHPNET.VarToQDBISignedNum(Nqp457, 7, 2)
                            .Eme = QSSHPNET.VarToQDBISignedNum(Eme, 7, 2)
                            .StateGross = QSSHPNET.VarToQDBISignedNum(StateGross, 7, 2)
                            .RetAddBack = QSSHPNET.VarToQDBISignedNum(RetAddBack, 7, 2)
                            .DepCare = QSSHPNET.VarToQDBISignedNum(DepCare, 7, 2)
                            .LocalGross1 = QSSHPNET.VarToQDBISignedNum(LocalGross1, 7, 2)
                            .LocalTax1 = QSSHPNET.VarToQDBISignedNum(LocalTax1, 7, 2)
                            .LocalGross2 = QSSHPNET.VarToQDBISignedNum(LocalGross2, 7, 2)
                            .LocalTax2 = QSSHPNET.VarToQDBISignedNum(LocalTax2, 7, 2)
                            If Not LocalCode1 Is Nothing Then .LocalCode1 = QSSHPNET.VBStrToHPStr(LocalCode1.PadRight(2), 2) Else .LocalCode1 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If Not LocalCode2 Is Nothing Then .LocalCode2 = QSSHPNET.VBStrToHPStr(LocalCode2.PadRight(2), 2) Else .LocalCode2 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If Not DcCode Is Nothing Then .DcCode = QSSHPNET.VBStrToHPStr(DcCode.PadRight(1), 1) Else .DcCode = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            .DcEmpe = QSSHPNET.VarToQDBISignedNum(DcEmpe, 7, 2)
                            .DcEmpr = QSSHPNET.VarToQDBISignedNum(DcEmpr, 7, 2)
                            If Not AddDcCode1 Is Nothing Then .AddDcCode1 = QSSHPNET.VBStrToHPStr(AddDcCode1.PadRight(1), 1) Else .AddDcCode1 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            .AddDcEmpe1 = QSSHPNET.VarToQDBISignedNum(AddDcEmpe1, 7, 2)
                            .AddDcEmpr1 = QSSHPNET.VarToQDBISignedNum(AddDcEmpr1, 7, 2)
                            If Not AddDcCode2 Is Nothing Then .AddDcCode2 = QSSHPNET.VBStrToHPStr(AddDcCode2.PadRight(1), 1) Else .AddDcCode2 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            .AddDcEmpe2 = QSSHPNET.VarToQDBISignedNum(AddDcEmpe2, 7, 2)
                            .AddDcEmpr2 = QSSHPNET.VarToQDBISignedNum(AddDcEmpr2, 7, 2)
                            If Not AddDcCode3 Is Nothing Then .AddDcCode3 = QSSHPNET.VBStrToHPStr(AddDcCode3.PadRight(1), 1) Else .AddDcCode3 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            .AddDcEmpe3 = QSSHPNET.VarToQDBISignedNum(AddDcEmpe3, 7, 2)
                            .AddDcEmpr3 = QSSHPNET.VarToQDBISignedNum(AddDcEmpr3, 7, 2)
                            .SickPay = QSSHPNET.VarToQDBISignedNum(SickPay, 7, 2)
                            .Ret1Ts = QSSHPNET.VarToQDBISignedNum(Ret1Ts, 7, 2)
                            .Ret2Ts = QSSHPNET.VarToQDBISignedNum(Ret2Ts, 7, 2)
                            .Ret3Ts = QSSHPNET.VarToQDBISignedNum(Ret3Ts, 7, 2)
                            .Section125 = QSSHPNET.VarToQDBISignedNum(Section125, 7, 2)
                            .OtherNtx = QSSHPNET.VarToQDBISignedNum(OtherNtx, 7, 2)
                            .UncollOasdi = QSSHPNET.VarToQDBISignedNum(UncollOasdi, 7, 2)
                            .UncollMedi = QSSHPNET.VarToQDBISignedNum(UncollMedi, 7, 2)
                            If Not CityCode1 Is Nothing Then .CityCode1 = QSSHPNET.VBStrToHPStr(CityCode1.PadRight(2), 2) Else .CityCode1 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If Not CityCode2 Is Nothing Then .CityCode2 = QSSHPNET.VBStrToHPStr(CityCode2.PadRight(2), 2) Else .CityCode2 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            .CityGross1 = QSSHPNET.VarToQDBISignedNum(CityGross1, 7, 2)
                            .CityTax1 = QSSHPNET.VarToQDBISignedNum(CityTax1, 7, 2)
                            .CityGross2 = QSSHPNET.VarToQDBISignedNum(CityGross2, 7, 2)
                            .CityTax2 = QSSHPNET.VarToQDBISignedNum(CityTax2, 7, 2)
                            .FitAddbackGross = QSSHPNET.VarToQDBISignedNum(FitAddbackGross, 7, 2)
                            .EmployerHsa = QSSHPNET.VarToQDBISignedNum(EmployerHsa, 7, 2)
                            .SitAddbackGross = QSSHPNET.VarToQDBISignedNum(SitAddbackGross, 7, 2)
                            .Roth401k = QSSHPNET.VarToQDBISignedNum(Roth401k, 7, 2)
                            .Roth403b = QSSHPNET.VarToQDBISignedNum(Roth403b, 7, 2)
                            .EmployerMsa = QSSHPNET.VarToQDBISignedNum(EmployerMsa, 7, 2)
                            .Seber = QSSHPNET.VarToQDBISignedNum(Seber, 7, 2)
                            .AdoptionBen = QSSHPNET.VarToQDBISignedNum(AdoptionBen, 7, 2)
                            .HireExemWages = QSSHPNET.VarToQDBISignedNum(HireExemWages, 7, 2)
                            .EmployerHealth = QSSHPNET.VarToQDBISignedNum(EmployerHealth, 7, 2)
                            .Roth457b = QSSHPNET.VarToQDBISignedNum(Roth457b, 7, 2)
                            .EmployerHealthAdj = QSSHPNET.VarToQDBISignedNum(EmployerHealthAdj, 7, 2)
                            ' The same indexing applies: if RfuAmt is Nothing or has fewer than
                            ' six elements, it throws and the Catch rethrows it.
                            .RfuAmt_1 = QSSHPNET.VarToQDBISignedNum(RfuAmt(0), 7, 2)
                            .RfuAmt_2 = QSSHPNET.VarToQDBISignedNum(RfuAmt(1), 7, 2)
                            .RfuAmt_3 = QSSHPNET.VarToQDBISignedNum(RfuAmt(2), 7, 2)
                            .RfuAmt_4 = QSSHPNET.VarToQDBISignedNum(RfuAmt(3), 7, 2)
                            .RfuAmt_5 = QSSHPNET.VarToQDBISignedNum(RfuAmt(4), 7, 2)
                            .RfuAmt_6 = QSSHPNET.VarToQDBISignedNum(RfuAmt(5), 7, 2)
                            ' Rfu is padded to 179 characters before conversion with width 179,
                            ' and Nothing gives 179 spaces.
                            If Not Rfu Is Nothing Then .Rfu = QSSHPNET.VBStrToHPStr(Rfu.PadRight(179), 179) Else .Rfu = QSSHPNET.VBStrToHPStr(Space(179), 179)
                            ' As in the QDBI branch, the output comes from the record's own
                            ' AsString, and sHPInt keeps these values after the call returns.
                            OutputString = sHPInt.AsString
                        End With
                    Catch ex As Exception
                        ' The message text matches the QDBI branch exactly, so it does not say
                        ' which layout was being built; only the stack trace shows where the
                        ' failure happened.
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>W2REC14.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        ' As in the QDBI branch, the new exception carries the old one only as
                        ' text, with no InnerException.
                        Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>W2REC14.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
            End Select
            ' Returns the string from whichever branch ran. Apart from this Return, the only ways
            ' out of the function are the two rethrows.
            Return OutputString
        End Function

#End Region

    End Structure

End Class
