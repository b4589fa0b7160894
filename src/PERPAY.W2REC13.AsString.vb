' Builds the fixed-width text image of one W2REC13 record in one of two layouts, chosen by the
' format name passed to AsString. The name "QDBI" fills the sQDBIInt buffer, and any other name
' fills sHPInt. In both branches each member is converted into its slot by shared helpers: text
' members are padded on the right and Nothing becomes spaces, while amounts are encoded by
' VarToQDBISignedNum. The filled buffer's own AsString then produces the returned string. The
' layouts differ in DiNo, ControlDi, a Filler digit and the width given for Rfu, and any
' conversion error is shown in a message box and rethrown as an ApplicationException.
Imports TELTANOR.NetShared
Imports LorroZo.TELTANORNetBase.QSSHPNET

Partial Public Class PERPAY
#Region "Structs"


Partial Public Structure W2REC13
    Implements TELTANORNetBase.IMasterfileRetriever

#Region "Getters and Setters"


    ''' <summary>
    ''' Callers that hold only an IMasterfileRetriever reach this code through the interface. The
    ''' format name picks the layout, but both branches read the record's members the same way. Each
    ''' call assigns the buffer fields before serializing them, so the result reflects the record's
    ''' values at the moment of the call.
    ''' </summary>
    Public Function AsString(ByVal DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.AsString
        ' Matching ignores case and surrounding spaces, so " qdbi " becomes "QDBI" after UCase and
        ' Trim and takes the first branch. Any other text, including the empty string, falls to
        ' Case Else and yields the second layout rather than an error.
        Select Case Trim(UCase(DataFormatString))
            Case Is = "QDBI"
                Try
                    ' The With block writes straight into the sQDBIInt buffer, so every assignment
                    ' below lands in the same instance that the Return at the end of this block
                    ' serializes.
                    With sQDBIInt
                        ' DiNo is handled differently from the other text members. It is padded to
                        ' 3 characters and passed to QSSHPNET.InflateString with width 3, fill "0"
                        ' and False, instead of going through VBStrToHPStr. For example, "7"
                        ' becomes "7" plus two spaces before the call, and Nothing becomes three
                        ' spaces. The other layout gives DiNo only 2 characters.
                        If DiNo IsNot Nothing Then .DiNo = QSSHPNET.InflateString(DiNo.PadRight(3), 3, "0", False) Else .DiNo = QSSHPNET.InflateString(Space(3), 3, "0", False)
                        ' Ssn goes through the unsigned numeric converter with 9 and 0, the same
                        ' arguments the other layout uses. Unlike text members it has no Nothing
                        ' check here, so the encoding of a missing value is left to
                        ' VarToHPUnsignedNum.
                        .Ssn = VarToHPUnsignedNum(Ssn, 9, 0)
                        ' This is the pattern for every text member. The Nothing test is needed
                        ' because calling PadRight on Nothing would throw, and the Space branch
                        ' gives the converter a blank of the same width instead. PadRight only
                        ' lengthens, so a value longer than the width reaches VBStrToHPStr
                        ' unshortened and its handling is up to that helper.
                        If EmpType IsNot Nothing Then .EmpType = VBStrToHPStr(EmpType.PadRight(1), 1) Else .EmpType = VBStrToHPStr(Space(1), 1)
                        .ExtrefNo = VarToHPUnsignedNum(ExtrefNo, 6, 0)
                        If TaxYear IsNot Nothing Then .TaxYear = VBStrToHPStr(TaxYear.PadRight(4), 4) Else .TaxYear = VBStrToHPStr(Space(4), 4)
                        ' The change date has its own converter with no width argument, so its
                        ' slot size is decided inside VBDateToHPUnsignedNum rather than here.
                        .DateChanged = VBDateToHPUnsignedNum(DateChanged)
                        ' Worked example of the padding: LastName "Smith" becomes "Smith" followed
                        ' by 15 spaces, a 20-character value handed to VBStrToHPStr with width 20.
                        ' A missing last name yields 20 spaces in the same slot.
                        If LastName IsNot Nothing Then .LastName = VBStrToHPStr(LastName.PadRight(20), 20) Else .LastName = VBStrToHPStr(Space(20), 20)
                        If FirstName IsNot Nothing Then .FirstName = VBStrToHPStr(FirstName.PadRight(12), 12) Else .FirstName = VBStrToHPStr(Space(12), 12)
                        If Mi IsNot Nothing Then .Mi = VBStrToHPStr(Mi.PadRight(2), 2) Else .Mi = VBStrToHPStr(Space(2), 2)
                        If Suffix IsNot Nothing Then .Suffix = VBStrToHPStr(Suffix.PadRight(4), 4) Else .Suffix = VBStrToHPStr(Space(4), 4)
                        If Street IsNot Nothing Then .Street = VBStrToHPStr(Street.PadRight(30), 30) Else .Street = VBStrToHPStr(Space(30), 30)
                        If City IsNot Nothing Then .City = VBStrToHPStr(City.PadRight(18), 18) Else .City = VBStrToHPStr(Space(18), 18)
                        If State IsNot Nothing Then .State = VBStrToHPStr(State.PadRight(2), 2) Else .State = VBStrToHPStr(Space(2), 2)
                        If ZipCode IsNot Nothing Then .ZipCode = VBStrToHPStr(ZipCode.PadRight(5), 5) Else .ZipCode = VBStrToHPStr(Space(5), 5)
                        If ZipDash IsNot Nothing Then .ZipDash = VBStrToHPStr(ZipDash.PadRight(1), 1) Else .ZipDash = VBStrToHPStr(Space(1), 1)
                        If ZipExt IsNot Nothing Then .ZipExt = VBStrToHPStr(ZipExt.PadRight(4), 4) Else .ZipExt = VBStrToHPStr(Space(4), 4)
                        If PcNo IsNot Nothing Then .PcNo = VBStrToHPStr(PcNo.PadRight(2), 2) Else .PcNo = VBStrToHPStr(Space(2), 2)
                        If RetSystem IsNot Nothing Then .RetSystem = VBStrToHPStr(RetSystem.PadRight(2), 2) Else .RetSystem = VBStrToHPStr(Space(2), 2)
                        If PayLoc IsNot Nothing Then .PayLoc = VBStrToHPStr(PayLoc.PadRight(4), 4) Else .PayLoc = VBStrToHPStr(Space(4), 4)
                        If PayLoc2 IsNot Nothing Then .PayLoc2 = VBStrToHPStr(PayLoc2.PadRight(4), 4) Else .PayLoc2 = VBStrToHPStr(Space(4), 4)
                        If BirthYear IsNot Nothing Then .BirthYear = VBStrToHPStr(BirthYear.PadRight(4), 4) Else .BirthYear = VBStrToHPStr(Space(4), 4)
                        If ExemSit IsNot Nothing Then .ExemSit = VBStrToHPStr(ExemSit.PadRight(2), 2) Else .ExemSit = VBStrToHPStr(Space(2), 2)
                        ' EmpInfoRfu is carried through as 36 characters of text, so whatever a
                        ' caller stored there is kept in the image rather than blanked.
                        If EmpInfoRfu IsNot Nothing Then .EmpInfoRfu = VBStrToHPStr(EmpInfoRfu.PadRight(36), 36) Else .EmpInfoRfu = VBStrToHPStr(Space(36), 36)
                        ' In this layout ControlDi gets the same 3-character InflateString
                        ' treatment as DiNo. The other layout stores it as 2 characters of plain
                        ' text.
                        If ControlDi IsNot Nothing Then .ControlDi = QSSHPNET.InflateString(ControlDi.PadRight(3), 3, "0", False) Else .ControlDi = QSSHPNET.InflateString(Space(3), 3, "0", False)
                        If ControlSeq IsNot Nothing Then .ControlSeq = VBStrToHPStr(ControlSeq.PadRight(5), 5) Else .ControlSeq = VBStrToHPStr(Space(5), 5)
                        If StateCode IsNot Nothing Then .StateCode = VBStrToHPStr(StateCode.PadRight(2), 2) Else .StateCode = VBStrToHPStr(Space(2), 2)
                        If HandEnteredFlag IsNot Nothing Then .HandEnteredFlag = VBStrToHPStr(HandEnteredFlag.PadRight(1), 1) Else .HandEnteredFlag = VBStrToHPStr(Space(1), 1)
                        If RetFlag IsNot Nothing Then .RetFlag = VBStrToHPStr(RetFlag.PadRight(1), 1) Else .RetFlag = VBStrToHPStr(Space(1), 1)
                        If SsnFlag IsNot Nothing Then .SsnFlag = VBStrToHPStr(SsnFlag.PadRight(1), 1) Else .SsnFlag = VBStrToHPStr(Space(1), 1)
                        If W23pSlFlag IsNot Nothing Then .W23pSlFlag = VBStrToHPStr(W23pSlFlag.PadRight(1), 1) Else .W23pSlFlag = VBStrToHPStr(Space(1), 1)
                        If RetplanFlag IsNot Nothing Then .RetplanFlag = VBStrToHPStr(RetplanFlag.PadRight(1), 1) Else .RetplanFlag = VBStrToHPStr(Space(1), 1)
                        If StatEmployee IsNot Nothing Then .StatEmployee = VBStrToHPStr(StatEmployee.PadRight(1), 1) Else .StatEmployee = VBStrToHPStr(Space(1), 1)
                        If RecordSource IsNot Nothing Then .RecordSource = VBStrToHPStr(RecordSource.PadRight(1), 1) Else .RecordSource = VBStrToHPStr(Space(1), 1)
                        If StateGrossIsValid IsNot Nothing Then .StateGrossIsValid = VBStrToHPStr(StateGrossIsValid.PadRight(1), 1) Else .StateGrossIsValid = VBStrToHPStr(Space(1), 1)
                        If SuffixIsValid IsNot Nothing Then .SuffixIsValid = VBStrToHPStr(SuffixIsValid.PadRight(1), 1) Else .SuffixIsValid = VBStrToHPStr(Space(1), 1)
                        If SuppressW2Print IsNot Nothing Then .SuppressW2Print = VBStrToHPStr(SuppressW2Print.PadRight(1), 1) Else .SuppressW2Print = VBStrToHPStr(Space(1), 1)
                        ' The one-character flags above and this 10-character FlagRfu are all
                        ' stored as text. A flag is whatever character the caller placed in the
                        ' member, and an empty string pads to a single space, the same result as
                        ' Nothing.
                        If FlagRfu IsNot Nothing Then .FlagRfu = VBStrToHPStr(FlagRfu.PadRight(10), 10) Else .FlagRfu = VBStrToHPStr(Space(10), 10)
                        ' From here on, the amounts all go through VarToQDBISignedNum with the
                        ' same 7 and 2 arguments, so every amount slot in this layout shares one
                        ' encoding. Like Ssn, these numeric members are converted without a
                        ' Nothing check.
                        .FedGross = VarToQDBISignedNum(FedGross, 7, 2)
                        .FicaGross = VarToQDBISignedNum(FicaGross, 7, 2)
                        .Fica = VarToQDBISignedNum(Fica, 7, 2)
                        .MedicareGross = VarToQDBISignedNum(MedicareGross, 7, 2)
                        .Medicare = VarToQDBISignedNum(Medicare, 7, 2)
                        .Fit = VarToQDBISignedNum(Fit, 7, 2)
                        .Sit = VarToQDBISignedNum(Sit, 7, 2)
                        .Sdi = VarToQDBISignedNum(Sdi, 7, 2)
                        .Eic = VarToQDBISignedNum(Eic, 7, 2)
                        .CarAmount = VarToQDBISignedNum(CarAmount, 7, 2)
                        .FringeOther = VarToQDBISignedNum(FringeOther, 7, 2)
                        .NtxGross = VarToQDBISignedNum(NtxGross, 7, 2)
                        .Gli = VarToQDBISignedNum(Gli, 7, 2)
                        .Sui = VarToQDBISignedNum(Sui, 7, 2)
                        .NqpNon457 = VarToQDBISignedNum(NqpNon457, 7, 2)
                        .Nqp457 = VarToQDBISignedNum(Nqp457, 7, 2)
                        .Eme = VarToQDBISignedNum(Eme, 7, 2)
                        .StateGross = VarToQDBISignedNum(StateGross, 7, 2)
                        .RetAddBack = VarToQDBISignedNum(RetAddBack, 7, 2)
                        .DepCare = VarToQDBISignedNum(DepCare, 7, 2)
                        .LocalGross1 = VarToQDBISignedNum(LocalGross1, 7, 2)
                        .LocalTax1 = VarToQDBISignedNum(LocalTax1, 7, 2)
                        .LocalGross2 = VarToQDBISignedNum(LocalGross2, 7, 2)
                        .LocalTax2 = VarToQDBISignedNum(LocalTax2, 7, 2)
                        ' LocalCode1 and LocalCode2 sit among the amounts but are text, so they
                        ' keep the pad-or-blank handling even in this numeric stretch.
                        If LocalCode1 IsNot Nothing Then .LocalCode1 = VBStrToHPStr(LocalCode1.PadRight(2), 2) Else .LocalCode1 = VBStrToHPStr(Space(2), 2)
                        If LocalCode2 IsNot Nothing Then .LocalCode2 = VBStrToHPStr(LocalCode2.PadRight(2), 2) Else .LocalCode2 = VBStrToHPStr(Space(2), 2)
                        If DcCode IsNot Nothing Then .DcCode = VBStrToHPStr(DcCode.PadRight(1), 1) Else .DcCode = VBStrToHPStr(Space(1), 1)
                        ' DcCode is followed by the two amounts DcEmpe and DcEmpr. The three AddDc
                        ' groups below repeat the same shape: one code, then two amounts.
                        .DcEmpe = VarToQDBISignedNum(DcEmpe, 7, 2)
                        .DcEmpr = VarToQDBISignedNum(DcEmpr, 7, 2)
                        If AddDcCode1 IsNot Nothing Then .AddDcCode1 = VBStrToHPStr(AddDcCode1.PadRight(1), 1) Else .AddDcCode1 = VBStrToHPStr(Space(1), 1)
                        .AddDcEmpe1 = VarToQDBISignedNum(AddDcEmpe1, 7, 2)
                        .AddDcEmpr1 = VarToQDBISignedNum(AddDcEmpr1, 7, 2)
                        If AddDcCode2 IsNot Nothing Then .AddDcCode2 = VBStrToHPStr(AddDcCode2.PadRight(1), 1) Else .AddDcCode2 = VBStrToHPStr(Space(1), 1)
                        .AddDcEmpe2 = VarToQDBISignedNum(AddDcEmpe2, 7, 2)
                        .AddDcEmpr2 = VarToQDBISignedNum(AddDcEmpr2, 7, 2)
                        If AddDcCode3 IsNot Nothing Then .AddDcCode3 = VBStrToHPStr(AddDcCode3.PadRight(1), 1) Else .AddDcCode3 = VBStrToHPStr(Space(1), 1)
                        .AddDcEmpe3 = VarToQDBISignedNum(AddDcEmpe3, 7, 2)
                        .AddDcEmpr3 = VarToQDBISignedNum(AddDcEmpr3, 7, 2)
                        .SickPay = VarToQDBISignedNum(SickPay, 7, 2)
                        .Ret1Ts = VarToQDBISignedNum(Ret1Ts, 7, 2)
                        .Ret2Ts = VarToQDBISignedNum(Ret2Ts, 7, 2)
                        .Ret3Ts = VarToQDBISignedNum(Ret3Ts, 7, 2)
                        .Section125 = VarToQDBISignedNum(Section125, 7, 2)
                        .OtherNtx = VarToQDBISignedNum(OtherNtx, 7, 2)
                        .UncollOasdi = VarToQDBISignedNum(UncollOasdi, 7, 2)
                        .UncollMedi = VarToQDBISignedNum(UncollMedi, 7, 2)
                        If CityCode1 IsNot Nothing Then .CityCode1 = VBStrToHPStr(CityCode1.PadRight(2), 2) Else .CityCode1 = VBStrToHPStr(Space(2), 2)
                        If CityCode2 IsNot Nothing Then .CityCode2 = VBStrToHPStr(CityCode2.PadRight(2), 2) Else .CityCode2 = VBStrToHPStr(Space(2), 2)
                        .CityGross1 = VarToQDBISignedNum(CityGross1, 7, 2)
                        .CityTax1 = VarToQDBISignedNum(CityTax1, 7, 2)
                        .CityGross2 = VarToQDBISignedNum(CityGross2, 7, 2)
                        .CityTax2 = VarToQDBISignedNum(CityTax2, 7, 2)
                        .FitAddbackGross = VarToQDBISignedNum(FitAddbackGross, 7, 2)
                        .EmployerHsa = VarToQDBISignedNum(EmployerHsa, 7, 2)
                        .SitAddbackGross = VarToQDBISignedNum(SitAddbackGross, 7, 2)
                        .Roth401k = VarToQDBISignedNum(Roth401k, 7, 2)
                        .Roth403b = VarToQDBISignedNum(Roth403b, 7, 2)
                        .EmployerMsa = VarToQDBISignedNum(EmployerMsa, 7, 2)
                        .Seber = VarToQDBISignedNum(Seber, 7, 2)
                        .AdoptionBen = VarToQDBISignedNum(AdoptionBen, 7, 2)
                        .HireExemWages = VarToQDBISignedNum(HireExemWages, 7, 2)
                        .EmployerHealth = VarToQDBISignedNum(EmployerHealth, 7, 2)
                        .Roth457b = VarToQDBISignedNum(Roth457b, 7, 2)
                        .EmployerHealthAdj = VarToQDBISignedNum(EmployerHealthAdj, 7, 2)
                        ' RfuAmt is read as an array at indexes 0 to 5 and mapped to RfuAmt_1
                        ' through RfuAmt_6. If the array is Nothing or has fewer than six
                        ' elements, the indexing throws, control goes to the Catch below, and no
                        ' string is returned.
                        .RfuAmt_1 = VarToQDBISignedNum(RfuAmt(0), 7, 2)
                        .RfuAmt_2 = VarToQDBISignedNum(RfuAmt(1), 7, 2)
                        .RfuAmt_3 = VarToQDBISignedNum(RfuAmt(2), 7, 2)
                        .RfuAmt_4 = VarToQDBISignedNum(RfuAmt(3), 7, 2)
                        .RfuAmt_5 = VarToQDBISignedNum(RfuAmt(4), 7, 2)
                        .RfuAmt_6 = VarToQDBISignedNum(RfuAmt(5), 7, 2)
                        ' Here Rfu is padded to 36 characters but passed with a width of 179,
                        ' while the other layout pads and passes 180. A missing Rfu is likewise 36
                        ' spaces passed with 179.
                        If Rfu IsNot Nothing Then .Rfu = VBStrToHPStr(Rfu.PadRight(36), 179) Else .Rfu = VBStrToHPStr(Space(36), 179)
                        ' The text comes from the buffer's own AsString, so the final field order
                        ' and total length are defined by the sQDBIInt type, not by this method.
                        Return sQDBIInt.AsString
                    End With
                Catch ex As Exception
                    ' The message box appears before the rethrow, so in an interactive session the
                    ' call does not return or throw until the user dismisses the dialog.
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>W2REC13.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    ' The new ApplicationException carries the original message and stack trace
                    ' only as text and sets no InnerException. Callers therefore see one exception
                    ' type, whichever conversion failed.
                    Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>W2REC13.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try                               'Catch
            ' Any format name other than "QDBI" lands here, so this layout is the default.
            Case Else
                Try
                    ' This branch does the same member-by-member conversion as the QDBI branch but
                    ' writes into the separate sHPInt buffer. A call in one format leaves the
                    ' other buffer untouched.
                    With sHPInt
                        ' Here DiNo is 2 characters of padded text through VBStrToHPStr with no
                        ' zero fill, one character narrower than in the QDBI layout.
                        If DiNo IsNot Nothing Then .DiNo = VBStrToHPStr(DiNo.PadRight(2), 2) Else .DiNo = VBStrToHPStr(Space(2), 2)
                        ' Filler exists only in this layout. It is converted as an unsigned number
                        ' with arguments 1 and 0 and placed between DiNo and Ssn.
                        .Filler = VarToHPUnsignedNum(Filler, 1, 0)
                        .Ssn = VarToHPUnsignedNum(Ssn, 9, 0)
                        If EmpType IsNot Nothing Then .EmpType = VBStrToHPStr(EmpType.PadRight(1), 1) Else .EmpType = VBStrToHPStr(Space(1), 1)
                        .ExtrefNo = VarToHPUnsignedNum(ExtrefNo, 6, 0)
                        If TaxYear IsNot Nothing Then .TaxYear = VBStrToHPStr(TaxYear.PadRight(4), 4) Else .TaxYear = VBStrToHPStr(Space(4), 4)
                        .DateChanged = VBDateToHPUnsignedNum(DateChanged)
                        ' From LastName through FlagRfu, the text members use the same widths and
                        ' null handling as the QDBI branch, so a width change made in one branch
                        ' needs the same change in the other to keep the two layouts in step.
                        If LastName IsNot Nothing Then .LastName = VBStrToHPStr(LastName.PadRight(20), 20) Else .LastName = VBStrToHPStr(Space(20), 20)
                        If FirstName IsNot Nothing Then .FirstName = VBStrToHPStr(FirstName.PadRight(12), 12) Else .FirstName = VBStrToHPStr(Space(12), 12)
                        If Mi IsNot Nothing Then .Mi = VBStrToHPStr(Mi.PadRight(2), 2) Else .Mi = VBStrToHPStr(Space(2), 2)
                        If Suffix IsNot Nothing Then .Suffix = VBStrToHPStr(Suffix.PadRight(4), 4) Else .Suffix = VBStrToHPStr(Space(4), 4)
                        If Street IsNot Nothing Then .Street = VBStrToHPStr(Street.PadRight(30), 30) Else .Street = VBStrToHPStr(Space(30), 30)
                        If City IsNot Nothing Then .City = VBStrToHPStr(City.PadRight(18), 18) Else .City = VBStrToHPStr(Space(18), 18)
                        If State IsNot Nothing Then .State = VBStrToHPStr(State.PadRight(2), 2) Else .State = VBStrToHPStr(Space(2), 2)
                        If ZipCode IsNot Nothing Then .ZipCode = VBStrToHPStr(ZipCode.PadRight(5), 5) Else .ZipCode = VBStrToHPStr(Space(5), 5)
                        If ZipDash IsNot Nothing Then .ZipDash = VBStrToHPStr(ZipDash.PadRight(1), 1) Else .ZipDash = VBStrToHPStr(Space(1), 1)
                        If ZipExt IsNot Nothing Then .ZipExt = VBStrToHPStr(ZipExt.PadRight(4), 4) Else .ZipExt = VBStrToHPStr(Space(4), 4)
                        If PcNo IsNot Nothing Then .PcNo = VBStrToHPStr(PcNo.PadRight(2), 2) Else .PcNo = VBStrToHPStr(Space(2), 2)
                        If RetSystem IsNot Nothing Then .RetSystem = VBStrToHPStr(RetSystem.PadRight(2), 2) Else .RetSystem = VBStrToHPStr(Space(2), 2)
                        If PayLoc IsNot Nothing Then .PayLoc = VBStrToHPStr(PayLoc.PadRight(4), 4) Else .PayLoc = VBStrToHPStr(Space(4), 4)
                        If PayLoc2 IsNot Nothing Then .PayLoc2 = VBStrToHPStr(PayLoc2.PadRight(4), 4) Else .PayLoc2 = VBStrToHPStr(Space(4), 4)
                        If BirthYear IsNot Nothing Then .BirthYear = VBStrToHPStr(BirthYear.PadRight(4), 4) Else .BirthYear = VBStrToHPStr(Space(4), 4)
                        If ExemSit IsNot Nothing Then .ExemSit = VBStrToHPStr(ExemSit.PadRight(2), 2) Else .ExemSit = VBStrToHPStr(Space(2), 2)
                        If EmpInfoRfu IsNot Nothing Then .EmpInfoRfu = VBStrToHPStr(EmpInfoRfu.PadRight(36), 36) Else .EmpInfoRfu = VBStrToHPStr(Space(36), 36)
                        ' ControlDi mirrors DiNo in this layout: 2 characters of padded text,
                        ' compared with 3 characters through InflateString in the QDBI layout.
                        If ControlDi IsNot Nothing Then .ControlDi = VBStrToHPStr(ControlDi.PadRight(2), 2) Else .ControlDi = VBStrToHPStr(Space(2), 2)
                        If ControlSeq IsNot Nothing Then .ControlSeq = VBStrToHPStr(ControlSeq.PadRight(5), 5) Else .ControlSeq = VBStrToHPStr(Space(5), 5)
                        If StateCode IsNot Nothing Then .StateCode = VBStrToHPStr(StateCode.PadRight(2), 2) Else .StateCode = VBStrToHPStr(Space(2), 2)
                        If HandEnteredFlag IsNot Nothing Then .HandEnteredFlag = VBStrToHPStr(HandEnteredFlag.PadRight(1), 1) Else .HandEnteredFlag = VBStrToHPStr(Space(1), 1)
                        If RetFlag IsNot Nothing Then .RetFlag = VBStrToHPStr(RetFlag.PadRight(1), 1) Else .RetFlag = VBStrToHPStr(Space(1), 1)
                        If SsnFlag IsNot Nothing Then .SsnFlag = VBStrToHPStr(SsnFlag.PadRight(1), 1) Else .SsnFlag = VBStrToHPStr(Space(1), 1)
                        If W23pSlFlag IsNot Nothing Then .W23pSlFlag = VBStrToHPStr(W23pSlFlag.PadRight(1), 1) Else .W23pSlFlag = VBStrToHPStr(Space(1), 1)
                        If RetplanFlag IsNot Nothing Then .RetplanFlag = VBStrToHPStr(RetplanFlag.PadRight(1), 1) Else .RetplanFlag = VBStrToHPStr(Space(1), 1)
                        If StatEmployee IsNot Nothing Then .StatEmployee = VBStrToHPStr(StatEmployee.PadRight(1), 1) Else .StatEmployee = VBStrToHPStr(Space(1), 1)
                        If RecordSource IsNot Nothing Then .RecordSource = VBStrToHPStr(RecordSource.PadRight(1), 1) Else .RecordSource = VBStrToHPStr(Space(1), 1)
                        If StateGrossIsValid IsNot Nothing Then .StateGrossIsValid = VBStrToHPStr(StateGrossIsValid.PadRight(1), 1) Else .StateGrossIsValid = VBStrToHPStr(Space(1), 1)
                        If SuffixIsValid IsNot Nothing Then .SuffixIsValid = VBStrToHPStr(SuffixIsValid.PadRight(1), 1) Else .SuffixIsValid = VBStrToHPStr(Space(1), 1)
                        If SuppressW2Print IsNot Nothing Then .SuppressW2Print = VBStrToHPStr(SuppressW2Print.PadRight(1), 1) Else .SuppressW2Print = VBStrToHPStr(Space(1), 1)
                        If FlagRfu IsNot Nothing Then .FlagRfu = VBStrToHPStr(FlagRfu.PadRight(10), 10) Else .FlagRfu = VBStrToHPStr(Space(10), 10)
                        ' This layout also encodes amounts with VarToQDBISignedNum and the same 7
                        ' and 2 arguments, so the amount encoding matches across both formats even
                        ' though some text fields differ.
                        .FedGross = VarToQDBISignedNum(FedGross, 7, 2)
                        .FicaGross = VarToQDBISignedNum(FicaGross, 7, 2)
                        .Fica = VarToQDBISignedNum(Fica, 7, 2)
                        .MedicareGross = VarToQDBISignedNum(MedicareGross, 7, 2)
                        .Medicare = VarToQDBISignedNum(Medicare, 7, 2)
                        .Fit = VarToQDBISignedNum(Fit, 7, 2)
                        .Sit = VarToQDBISignedNum(Sit, 7, 2)
                        .Sdi = VarToQDBISignedNum(Sdi, 7, 2)
                        .Eic = VarToQDBISignedNum(Eic, 7, 2)
                        .CarAmount = VarToQDBISignedNum(CarAmount, 7, 2)
                        .FringeOther = VarToQDBISignedNum(FringeOther, 7, 2)
                        .NtxGross = VarToQDBISignedNum(NtxGross, 7, 2)
                        .Gli = VarToQDBISignedNum(Gli, 7, 2)
                        .Sui = VarToQDBISignedNum(Sui, 7, 2)
                        .NqpNon457 = VarToQDBISignedNum(NqpNon457, 7, 2)
                        .Nqp457 = VarToQDBISignedNum(Nqp457, 7, 2)
                        .Eme = VarToQDBISignedNum(Eme, 7, 2)
                        .StateGross = VarToQDBISignedNum(StateGross, 7, 2)
                        .RetAddBack = VarToQDBISignedNum(RetAddBack, 7, 2)
                        .DepCare = VarToQDBISignedNum(DepCare, 7, 2)
                        .LocalGross1 = VarToQDBISignedNum(LocalGross1, 7, 2)
                        .LocalTax1 = VarToQDBISignedNum(LocalTax1, 7, 2)
                        .LocalGross2 = VarToQDBISignedNum(LocalGross2, 7, 2)
                        .LocalTax2 = VarToQDBISignedNum(LocalTax2, 7, 2)
                        If LocalCode1 IsNot Nothing Then .LocalCode1 = VBStrToHPStr(LocalCode1.PadRight(2), 2) Else .LocalCode1 = VBStrToHPStr(Space(2), 2)
                        If LocalCode2 IsNot Nothing Then .LocalCode2 = VBStrToHPStr(LocalCode2.PadRight(2), 2) Else .LocalCode2 = VBStrToHPStr(Space(2), 2)
                        If DcCode IsNot Nothing Then .DcCode = VBStrToHPStr(DcCode.PadRight(1), 1) Else .DcCode = VBStrToHPStr(Space(1), 1)
                        .DcEmpe = VarToQDBISignedNum(DcEmpe, 7, 2)
                        .DcEmpr = VarToQDBISignedNum(DcEmpr, 7, 2)
                        If AddDcCode1 IsNot Nothing Then .AddDcCode1 = VBStrToHPStr(AddDcCode1.PadRight(1), 1) Else .AddDcCode1 = VBStrToHPStr(Space(1), 1)
                        .AddDcEmpe1 = VarToQDBISignedNum(AddDcEmpe1, 7, 2)
                        .AddDcEmpr1 = VarToQDBISignedNum(AddDcEmpr1, 7, 2)
                        If AddDcCode2 IsNot Nothing Then .AddDcCode2 = VBStrToHPStr(AddDcCode2.PadRight(1), 1) Else .AddDcCode2 = VBStrToHPStr(Space(1), 1)
                        .AddDcEmpe2 = VarToQDBISignedNum(AddDcEmpe2, 7, 2)
                        .AddDcEmpr2 = VarToQDBISignedNum(AddDcEmpr2, 7, 2)
                        If AddDcCode3 IsNot Nothing Then .AddDcCode3 = VBStrToHPStr(AddDcCode3.PadRight(1), 1) Else .AddDcCode3 = VBStrToHPStr(Space(1), 1)
                        .AddDcEmpe3 = VarToQDBISignedNum(AddDcEmpe3, 7, 2)
                        .AddDcEmpr3 = VarToQDBISignedNum(AddDcEmpr3, 7, 2)
                        .SickPay = VarToQDBISignedNum(SickPay, 7, 2)
                        .Ret1Ts = VarToQDBISignedNum(Ret1Ts, 7, 2)
                        .Ret2Ts = VarToQDBISignedNum(Ret2Ts, 7, 2)
                        .Ret3Ts = VarToQDBISignedNum(Ret3Ts, 7, 2)
                        .Section125 = VarToQDBISignedNum(Section125, 7, 2)
                        .OtherNtx = VarToQDBISignedNum(OtherNtx, 7, 2)
                        .UncollOasdi = VarToQDBISignedNum(UncollOasdi, 7, 2)
                        .UncollMedi = VarToQDBISignedNum(UncollMedi, 7, 2)
                        If CityCode1 IsNot Nothing Then .CityCode1 = VBStrToHPStr(CityCode1.PadRight(2), 2) Else .CityCode1 = VBStrToHPStr(Space(2), 2)
                        If CityCode2 IsNot Nothing Then .CityCode2 = VBStrToHPStr(CityCode2.PadRight(2), 2) Else .CityCode2 = VBStrToHPStr(Space(2), 2)
                        .CityGross1 = VarToQDBISignedNum(CityGross1, 7, 2)
                        .CityTax1 = VarToQDBISignedNum(CityTax1, 7, 2)
                        .CityGross2 = VarToQDBISignedNum(CityGross2, 7, 2)
                        .CityTax2 = VarToQDBISignedNum(CityTax2, 7, 2)
                        .FitAddbackGross = VarToQDBISignedNum(FitAddbackGross, 7, 2)
                        .EmployerHsa = VarToQDBISignedNum(EmployerHsa, 7, 2)
                        .SitAddbackGross = VarToQDBISignedNum(SitAddbackGross, 7, 2)
                        .Roth401k = VarToQDBISignedNum(Roth401k, 7, 2)
                        .Roth403b = VarToQDBISignedNum(Roth403b, 7, 2)
                        .EmployerMsa = VarToQDBISignedNum(EmployerMsa, 7, 2)
                        .Seber = VarToQDBISignedNum(Seber, 7, 2)
                        .AdoptionBen = VarToQDBISignedNum(AdoptionBen, 7, 2)
                        .HireExemWages = VarToQDBISignedNum(HireExemWages, 7, 2)
                        .EmployerHealth = VarToQDBISignedNum(EmployerHealth, 7, 2)
                        .Roth457b = VarToQDBISignedNum(Roth457b, 7, 2)
                        .EmployerHealthAdj = VarToQDBISignedNum(EmployerHealthAdj, 7, 2)
                        ' This is the same six-element read of RfuAmt as in the QDBI branch. A
                        ' shorter or missing array throws into this branch's Catch.
                        .RfuAmt_1 = VarToQDBISignedNum(RfuAmt(0), 7, 2)
                        .RfuAmt_2 = VarToQDBISignedNum(RfuAmt(1), 7, 2)
                        .RfuAmt_3 = VarToQDBISignedNum(RfuAmt(2), 7, 2)
                        .RfuAmt_4 = VarToQDBISignedNum(RfuAmt(3), 7, 2)
                        .RfuAmt_5 = VarToQDBISignedNum(RfuAmt(4), 7, 2)
                        .RfuAmt_6 = VarToQDBISignedNum(RfuAmt(5), 7, 2)
                        ' In this layout Rfu is padded and passed as 180 characters. For example,
                        ' a 10-character value gains 170 trailing spaces, and Nothing becomes 180
                        ' spaces.
                        If Rfu IsNot Nothing Then .Rfu = VBStrToHPStr(Rfu.PadRight(180), 180) Else .Rfu = VBStrToHPStr(Space(180), 180)
                        ' The returned text is produced by sHPInt's own AsString, so that type
                        ' fixes this layout's field order and total length.
                        Return sHPInt.AsString
                    End With
                Catch ex As Exception
                    ' The reporting matches the QDBI branch. The message names the class and
                    ' structure but not the format or the member being converted, so the stack
                    ' trace text is the only pointer to where the failure happened.
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>W2REC13.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    ' Because the exception is rethrown and no partial string is returned, the
                    ' caller of AsString must handle the ApplicationException for either format.
                    Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>W2REC13.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try                               'Catch
        End Select
    End Function
#End Region
End Structure

#End Region


End Class
