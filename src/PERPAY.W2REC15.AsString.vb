Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY


    Partial Public Structure W2REC15
        Implements IMasterfileRetriever

#Region "AsString - Returns Record Contents"
        ''' <summary>
        ''' Builds one W2REC15 record as fixed-width text. DataFormatString picks the layout:
        ''' sQDBIInt for "QDBI", sHPInt for anything else. The caller gets the finished record or an
        ''' ApplicationException, never a partial record.
        ''' </summary>
        Public Function AsString(DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            ' ReturnString starts as Nothing. It is assigned only by the serialization call at the
            ' end of whichever branch runs, and it is the only value handed back to the caller.
            Dim ReturnString As String
            ' Matching ignores letter case and surrounding spaces, so " qdbi " also selects the
            ' QDBI layout. Every other name, including a misspelled one, goes to Case Else and
            ' gets the HP layout without any error.
            Select Case Trim(UCase(DataFormatString))
                ' Trim and UCase both run before the comparison, so a Nothing DataFormatString
                ' cannot equal "QDBI" and falls through to the HP branch. Only this exact
                ' four-letter name, in any letter case and with any surrounding spaces, selects
                ' sQDBIInt.
                Case "QDBI"
                    ' Each branch has its own Try, so an exception from any QDBI conversion is
                    ' caught here and never reaches the HP code below.
                    Try
                        ' Inside this With, names with a leading dot are the target record's
                        ' character-array fields, and names without one are this W2REC15's own
                        ' values. Every assignment converts a value of the second kind and stores
                        ' it in the first, with ToCharArray turning each converter's result into
                        ' the array that the fixed-width field holds.
                        With sQDBIInt
                            ' In the QDBI layout the division number is one three-position field
                            ' built by InflateString. The HP branch writes it as a two-digit
                            ' unsigned number followed by a one-position Filler, so both layouts
                            ' give it three positions before Ssn.
                            .DiNo = QSSHPNet.InflateString(DiNo, 3, "0").ToCharArray
                            ' Ssn, ExtrefNo and ControlDi go through the unsigned numeric
                            ' converter, not the text path, so they get no null test here. What a
                            ' Nothing value becomes is decided by VarToHPUnsignedNum.
                            .Ssn = QSSHPNet.VarToHPUnsignedNum(Ssn, 9).ToCharArray
                            ' The null test must come first because PadRight on Nothing raises
                            ' NullReferenceException; a missing text field is written as blanks of
                            ' the field width instead. PadRight only lengthens, so a value longer
                            ' than the width reaches VBStrToHPStr at its full length. The same
                            ' pattern repeats for every text field below.
                            If EmpType IsNot Nothing Then .EmpType = QSSHPNet.VBStrToHPStr(EmpType.PadRight(1), 1).ToCharArray Else .EmpType = QSSHPNet.VBStrToHPStr(Space(1), 1).ToCharArray
                            ' ExtrefNo gets six positions from the unsigned numeric converter,
                            ' like Ssn above it, so it is not padded with PadRight the way the
                            ' text fields are.
                            .ExtrefNo = QSSHPNet.VarToHPUnsignedNum(ExtrefNo, 6).ToCharArray
                            ' TaxYear is handled as text, not as a number or a date. A
                            ' two-character value such as "23" becomes "23" plus two spaces before
                            ' VBStrToHPStr is called with width 4.
                            If TaxYear IsNot Nothing Then .TaxYear = QSSHPNet.VBStrToHPStr(TaxYear.PadRight(4), 4).ToCharArray Else .TaxYear = QSSHPNet.VBStrToHPStr(Space(4), 4).ToCharArray
                            ' DateChanged passes no width argument; its field width comes entirely
                            ' from VBDateToHPUnsignedNum.
                            .DateChanged = QSSHPNet.VBDateToHPUnsignedNum(DateChanged).ToCharArray
                            ' Worked example: LastName "SMITH" has five characters, so
                            ' PadRight(20) appends 15 spaces and VBStrToHPStr receives a
                            ' 20-character string with width 20. A Nothing LastName sends 20
                            ' spaces instead.
                            If LastName IsNot Nothing Then .LastName = QSSHPNet.VBStrToHPStr(LastName.PadRight(20), 20).ToCharArray Else .LastName = QSSHPNet.VBStrToHPStr(Space(20), 20).ToCharArray
                            ' FirstName uses 12 positions, fewer than LastName's 20. On this line
                            ' the PadRight length and the width passed to VBStrToHPStr are the
                            ' same number, so changing one means changing the other.
                            If FirstName IsNot Nothing Then .FirstName = QSSHPNet.VBStrToHPStr(FirstName.PadRight(12), 12).ToCharArray Else .FirstName = QSSHPNet.VBStrToHPStr(Space(12), 12).ToCharArray
                            ' Mi gets two positions, so a one-letter initial such as "J" is sent
                            ' as "J" followed by one space.
                            If Mi IsNot Nothing Then .Mi = QSSHPNet.VBStrToHPStr(Mi.PadRight(2), 2).ToCharArray Else .Mi = QSSHPNet.VBStrToHPStr(Space(2), 2).ToCharArray
                            ' An empty Suffix is padded to four spaces, which is the same text a
                            ' Nothing Suffix produces, so the two cases cannot be told apart in
                            ' the output.
                            If Suffix IsNot Nothing Then .Suffix = QSSHPNet.VBStrToHPStr(Suffix.PadRight(4), 4).ToCharArray Else .Suffix = QSSHPNet.VBStrToHPStr(Space(4), 4).ToCharArray
                            ' Street is the widest address field at 30 positions. City follows
                            ' with 18 and State with 2, each padded and converted on its own.
                            If Street IsNot Nothing Then .Street = QSSHPNet.VBStrToHPStr(Street.PadRight(30), 30).ToCharArray Else .Street = QSSHPNet.VBStrToHPStr(Space(30), 30).ToCharArray
                            If City IsNot Nothing Then .City = QSSHPNet.VBStrToHPStr(City.PadRight(18), 18).ToCharArray Else .City = QSSHPNet.VBStrToHPStr(Space(18), 18).ToCharArray
                            If State IsNot Nothing Then .State = QSSHPNet.VBStrToHPStr(State.PadRight(2), 2).ToCharArray Else .State = QSSHPNet.VBStrToHPStr(Space(2), 2).ToCharArray
                            ' The postal code is split across three separate text fields of 5 + 1
                            ' + 4 = 10 positions, and each is padded on its own. A Nothing ZipDash
                            ' therefore yields a blank in that position, because this code
                            ' supplies no dash.
                            If ZipCode IsNot Nothing Then .ZipCode = QSSHPNet.VBStrToHPStr(ZipCode.PadRight(5), 5).ToCharArray Else .ZipCode = QSSHPNet.VBStrToHPStr(Space(5), 5).ToCharArray
                            If ZipDash IsNot Nothing Then .ZipDash = QSSHPNet.VBStrToHPStr(ZipDash.PadRight(1), 1).ToCharArray Else .ZipDash = QSSHPNet.VBStrToHPStr(Space(1), 1).ToCharArray
                            If ZipExt IsNot Nothing Then .ZipExt = QSSHPNet.VBStrToHPStr(ZipExt.PadRight(4), 4).ToCharArray Else .ZipExt = QSSHPNet.VBStrToHPStr(Space(4), 4).ToCharArray
                            ' PcNo, RetSystem, PayLoc and PayLoc2 go through the text converter
                            ' rather than a numeric one. Whatever characters the caller supplies
                            ' reach VBStrToHPStr unchanged apart from right padding.
                            If PcNo IsNot Nothing Then .PcNo = QSSHPNet.VBStrToHPStr(PcNo.PadRight(2), 2).ToCharArray Else .PcNo = QSSHPNet.VBStrToHPStr(Space(2), 2).ToCharArray
                            If RetSystem IsNot Nothing Then .RetSystem = QSSHPNet.VBStrToHPStr(RetSystem.PadRight(2), 2).ToCharArray Else .RetSystem = QSSHPNet.VBStrToHPStr(Space(2), 2).ToCharArray
                            If PayLoc IsNot Nothing Then .PayLoc = QSSHPNet.VBStrToHPStr(PayLoc.PadRight(4), 4).ToCharArray Else .PayLoc = QSSHPNet.VBStrToHPStr(Space(4), 4).ToCharArray
                            If PayLoc2 IsNot Nothing Then .PayLoc2 = QSSHPNet.VBStrToHPStr(PayLoc2.PadRight(4), 4).ToCharArray Else .PayLoc2 = QSSHPNet.VBStrToHPStr(Space(4), 4).ToCharArray
                            ' BirthYear, like TaxYear, is a four-position text field and gets no
                            ' numeric or date conversion here.
                            If BirthYear IsNot Nothing Then .BirthYear = QSSHPNet.VBStrToHPStr(BirthYear.PadRight(4), 4).ToCharArray Else .BirthYear = QSSHPNet.VBStrToHPStr(Space(4), 4).ToCharArray
                            If ExemSit IsNot Nothing Then .ExemSit = QSSHPNet.VBStrToHPStr(ExemSit.PadRight(2), 2).ToCharArray Else .ExemSit = QSSHPNet.VBStrToHPStr(Space(2), 2).ToCharArray
                            ' EmpInfoRfu is carried as 36 positions of text, and a Nothing value
                            ' writes 36 spaces.
                            If EmpInfoRfu IsNot Nothing Then .EmpInfoRfu = QSSHPNet.VBStrToHPStr(EmpInfoRfu.PadRight(36), 36).ToCharArray Else .EmpInfoRfu = QSSHPNet.VBStrToHPStr(Space(36), 36).ToCharArray
                            ' ControlDi is converted as a three-position unsigned number. The
                            ' ControlSeq that follows is five positions of text, so the two parts
                            ' pass through different converters.
                            .ControlDi = QSSHPNet.VarToHPUnsignedNum(ControlDi, 3).ToCharArray
                            If ControlSeq IsNot Nothing Then .ControlSeq = QSSHPNet.VBStrToHPStr(ControlSeq.PadRight(5), 5).ToCharArray Else .ControlSeq = QSSHPNet.VBStrToHPStr(Space(5), 5).ToCharArray
                            ' StateCode is a separate two-position text field from State above.
                            ' Each is filled from its own member, and nothing here checks that
                            ' they agree.
                            If StateCode IsNot Nothing Then .StateCode = QSSHPNet.VBStrToHPStr(StateCode.PadRight(2), 2).ToCharArray Else .StateCode = QSSHPNet.VBStrToHPStr(Space(2), 2).ToCharArray
                            ' The one-position flags from here through SuppressW2Print share one
                            ' pattern. PadRight(1) changes only an empty string, turning "" into "
                            ' ", and a Nothing flag also becomes one space, so empty and missing
                            ' flags are written identically.
                            If HandEnteredFlag IsNot Nothing Then .HandEnteredFlag = QSSHPNet.VBStrToHPStr(HandEnteredFlag.PadRight(1), 1).ToCharArray Else .HandEnteredFlag = QSSHPNet.VBStrToHPStr(Space(1), 1).ToCharArray
                            If RetFlag IsNot Nothing Then .RetFlag = QSSHPNet.VBStrToHPStr(RetFlag.PadRight(1), 1).ToCharArray Else .RetFlag = QSSHPNet.VBStrToHPStr(Space(1), 1).ToCharArray
                            If SsnFlag IsNot Nothing Then .SsnFlag = QSSHPNet.VBStrToHPStr(SsnFlag.PadRight(1), 1).ToCharArray Else .SsnFlag = QSSHPNet.VBStrToHPStr(Space(1), 1).ToCharArray
                            If W23pSlFlag IsNot Nothing Then .W23pSlFlag = QSSHPNet.VBStrToHPStr(W23pSlFlag.PadRight(1), 1).ToCharArray Else .W23pSlFlag = QSSHPNet.VBStrToHPStr(Space(1), 1).ToCharArray
                            If RetplanFlag IsNot Nothing Then .RetplanFlag = QSSHPNet.VBStrToHPStr(RetplanFlag.PadRight(1), 1).ToCharArray Else .RetplanFlag = QSSHPNet.VBStrToHPStr(Space(1), 1).ToCharArray
                            If StatEmployee IsNot Nothing Then .StatEmployee = QSSHPNet.VBStrToHPStr(StatEmployee.PadRight(1), 1).ToCharArray Else .StatEmployee = QSSHPNet.VBStrToHPStr(Space(1), 1).ToCharArray
                            If RecordSource IsNot Nothing Then .RecordSource = QSSHPNet.VBStrToHPStr(RecordSource.PadRight(1), 1).ToCharArray Else .RecordSource = QSSHPNet.VBStrToHPStr(Space(1), 1).ToCharArray
                            If StateGrossIsValid IsNot Nothing Then .StateGrossIsValid = QSSHPNet.VBStrToHPStr(StateGrossIsValid.PadRight(1), 1).ToCharArray Else .StateGrossIsValid = QSSHPNet.VBStrToHPStr(Space(1), 1).ToCharArray
                            If SuffixIsValid IsNot Nothing Then .SuffixIsValid = QSSHPNet.VBStrToHPStr(SuffixIsValid.PadRight(1), 1).ToCharArray Else .SuffixIsValid = QSSHPNet.VBStrToHPStr(Space(1), 1).ToCharArray
                            If SuppressW2Print IsNot Nothing Then .SuppressW2Print = QSSHPNet.VBStrToHPStr(SuppressW2Print.PadRight(1), 1).ToCharArray Else .SuppressW2Print = QSSHPNet.VBStrToHPStr(Space(1), 1).ToCharArray
                            ' FlagRfu closes the flag block with ten text positions, and the lines
                            ' after it switch to signed amounts.
                            If FlagRfu IsNot Nothing Then .FlagRfu = QSSHPNet.VBStrToHPStr(FlagRfu.PadRight(10), 10).ToCharArray Else .FlagRfu = QSSHPNet.VBStrToHPStr(Space(10), 10).ToCharArray
                            ' Amounts use VarToQDBISignedNum with the arguments 7, 2 in both
                            ' layouts, so an amount encodes the same way in QDBI and HP output. A
                            ' change to one branch's amount handling must be made in the other
                            ' branch too, or the two layouts will disagree.
                            .FedGross = QSSHPNet.VarToQDBISignedNum(FedGross, 7, 2).ToCharArray
                            ' Each amount is converted on its own. Nothing in this method sums
                            ' amounts or compares a gross with its tax, so FicaGross and Fica, for
                            ' example, are written independently of each other.
                            .FicaGross = QSSHPNet.VarToQDBISignedNum(FicaGross, 7, 2).ToCharArray
                            .Fica = QSSHPNet.VarToQDBISignedNum(Fica, 7, 2).ToCharArray
                            .MedicareGross = QSSHPNet.VarToQDBISignedNum(MedicareGross, 7, 2).ToCharArray
                            .Medicare = QSSHPNet.VarToQDBISignedNum(Medicare, 7, 2).ToCharArray
                            .Fit = QSSHPNet.VarToQDBISignedNum(Fit, 7, 2).ToCharArray
                            .Sit = QSSHPNet.VarToQDBISignedNum(Sit, 7, 2).ToCharArray
                            .Sdi = QSSHPNet.VarToQDBISignedNum(Sdi, 7, 2).ToCharArray
                            .Eic = QSSHPNet.VarToQDBISignedNum(Eic, 7, 2).ToCharArray
                            .CarAmount = QSSHPNet.VarToQDBISignedNum(CarAmount, 7, 2).ToCharArray
                            .FringeOther = QSSHPNet.VarToQDBISignedNum(FringeOther, 7, 2).ToCharArray
                            .NtxGross = QSSHPNet.VarToQDBISignedNum(NtxGross, 7, 2).ToCharArray
                            .Gli = QSSHPNet.VarToQDBISignedNum(Gli, 7, 2).ToCharArray
                            .Sui = QSSHPNet.VarToQDBISignedNum(Sui, 7, 2).ToCharArray
                            .NqpNon457 = QSSHPNet.VarToQDBISignedNum(NqpNon457, 7, 2).ToCharArray
                            .Nqp457 = QSSHPNet.VarToQDBISignedNum(Nqp457, 7, 2).ToCharArray
                            .Eme = QSSHPNet.VarToQDBISignedNum(Eme, 7, 2).ToCharArray
                            .StateGross = QSSHPNet.VarToQDBISignedNum(StateGross, 7, 2).ToCharArray
                            .RetAddBack = QSSHPNet.VarToQDBISignedNum(RetAddBack, 7, 2).ToCharArray
                            .DepCare = QSSHPNet.VarToQDBISignedNum(DepCare, 7, 2).ToCharArray
                            ' LocalGross1 and LocalTax1, then LocalGross2 and LocalTax2, form two
                            ' gross-and-tax pairs. Their codes come after them, at LocalCode1 and
                            ' LocalCode2, rather than beside each amount.
                            .LocalGross1 = QSSHPNet.VarToQDBISignedNum(LocalGross1, 7, 2).ToCharArray
                            .LocalTax1 = QSSHPNet.VarToQDBISignedNum(LocalTax1, 7, 2).ToCharArray
                            .LocalGross2 = QSSHPNet.VarToQDBISignedNum(LocalGross2, 7, 2).ToCharArray
                            .LocalTax2 = QSSHPNet.VarToQDBISignedNum(LocalTax2, 7, 2).ToCharArray
                            ' Text fields resume in the middle of the amounts here, so the
                            ' converter changes from line to line. Moving a member to the other
                            ' converter changes how its positions are encoded.
                            If LocalCode1 IsNot Nothing Then .LocalCode1 = QSSHPNet.VBStrToHPStr(LocalCode1.PadRight(2), 2).ToCharArray Else .LocalCode1 = QSSHPNet.VBStrToHPStr(Space(2), 2).ToCharArray
                            If LocalCode2 IsNot Nothing Then .LocalCode2 = QSSHPNet.VBStrToHPStr(LocalCode2.PadRight(2), 2).ToCharArray Else .LocalCode2 = QSSHPNet.VBStrToHPStr(Space(2), 2).ToCharArray
                            ' DcCode is a one-position text code followed by two amounts, DcEmpe
                            ' and DcEmpr. The three AddDc groups below repeat that
                            ' code-then-two-amounts shape with the suffixes 1 to 3.
                            If DcCode IsNot Nothing Then .DcCode = QSSHPNet.VBStrToHPStr(DcCode.PadRight(1), 1).ToCharArray Else .DcCode = QSSHPNet.VBStrToHPStr(Space(1), 1).ToCharArray
                            .DcEmpe = QSSHPNet.VarToQDBISignedNum(DcEmpe, 7, 2).ToCharArray
                            .DcEmpr = QSSHPNet.VarToQDBISignedNum(DcEmpr, 7, 2).ToCharArray
                            ' The first additional group. Its code is text padded to one position,
                            ' while its two amounts use the same signed converter as every other
                            ' amount.
                            If AddDcCode1 IsNot Nothing Then .AddDcCode1 = QSSHPNet.VBStrToHPStr(AddDcCode1.PadRight(1), 1).ToCharArray Else .AddDcCode1 = QSSHPNet.VBStrToHPStr(Space(1), 1).ToCharArray
                            .AddDcEmpe1 = QSSHPNet.VarToQDBISignedNum(AddDcEmpe1, 7, 2).ToCharArray
                            .AddDcEmpr1 = QSSHPNet.VarToQDBISignedNum(AddDcEmpr1, 7, 2).ToCharArray
                            If AddDcCode2 IsNot Nothing Then .AddDcCode2 = QSSHPNet.VBStrToHPStr(AddDcCode2.PadRight(1), 1).ToCharArray Else .AddDcCode2 = QSSHPNet.VBStrToHPStr(Space(1), 1).ToCharArray
                            .AddDcEmpe2 = QSSHPNet.VarToQDBISignedNum(AddDcEmpe2, 7, 2).ToCharArray
                            .AddDcEmpr2 = QSSHPNet.VarToQDBISignedNum(AddDcEmpr2, 7, 2).ToCharArray
                            If AddDcCode3 IsNot Nothing Then .AddDcCode3 = QSSHPNet.VBStrToHPStr(AddDcCode3.PadRight(1), 1).ToCharArray Else .AddDcCode3 = QSSHPNet.VBStrToHPStr(Space(1), 1).ToCharArray
                            .AddDcEmpe3 = QSSHPNet.VarToQDBISignedNum(AddDcEmpe3, 7, 2).ToCharArray
                            .AddDcEmpr3 = QSSHPNet.VarToQDBISignedNum(AddDcEmpr3, 7, 2).ToCharArray
                            ' SickPay through UncollMedi are eight consecutive amounts, with no
                            ' text fields between them.
                            .SickPay = QSSHPNet.VarToQDBISignedNum(SickPay, 7, 2).ToCharArray
                            .Ret1Ts = QSSHPNet.VarToQDBISignedNum(Ret1Ts, 7, 2).ToCharArray
                            .Ret2Ts = QSSHPNet.VarToQDBISignedNum(Ret2Ts, 7, 2).ToCharArray
                            .Ret3Ts = QSSHPNet.VarToQDBISignedNum(Ret3Ts, 7, 2).ToCharArray
                            .Section125 = QSSHPNet.VarToQDBISignedNum(Section125, 7, 2).ToCharArray
                            .OtherNtx = QSSHPNet.VarToQDBISignedNum(OtherNtx, 7, 2).ToCharArray
                            .UncollOasdi = QSSHPNet.VarToQDBISignedNum(UncollOasdi, 7, 2).ToCharArray
                            .UncollMedi = QSSHPNet.VarToQDBISignedNum(UncollMedi, 7, 2).ToCharArray
                            ' CityCode1 and CityCode2 come before their amounts, the reverse of
                            ' the local fields above, where the amounts come first and the codes
                            ' follow.
                            If CityCode1 IsNot Nothing Then .CityCode1 = QSSHPNet.VBStrToHPStr(CityCode1.PadRight(2), 2).ToCharArray Else .CityCode1 = QSSHPNet.VBStrToHPStr(Space(2), 2).ToCharArray
                            If CityCode2 IsNot Nothing Then .CityCode2 = QSSHPNet.VBStrToHPStr(CityCode2.PadRight(2), 2).ToCharArray Else .CityCode2 = QSSHPNet.VBStrToHPStr(Space(2), 2).ToCharArray
                            .CityGross1 = QSSHPNet.VarToQDBISignedNum(CityGross1, 7, 2).ToCharArray
                            .CityTax1 = QSSHPNet.VarToQDBISignedNum(CityTax1, 7, 2).ToCharArray
                            .CityGross2 = QSSHPNet.VarToQDBISignedNum(CityGross2, 7, 2).ToCharArray
                            .CityTax2 = QSSHPNet.VarToQDBISignedNum(CityTax2, 7, 2).ToCharArray
                            ' FitAddbackGross through EmployerHealthAdj are twelve more amounts in
                            ' the same form, each taken straight from the member of the same name.
                            .FitAddbackGross = QSSHPNet.VarToQDBISignedNum(FitAddbackGross, 7, 2).ToCharArray
                            .EmployerHsa = QSSHPNet.VarToQDBISignedNum(EmployerHsa, 7, 2).ToCharArray
                            .SitAddbackGross = QSSHPNet.VarToQDBISignedNum(SitAddbackGross, 7, 2).ToCharArray
                            .Roth401k = QSSHPNet.VarToQDBISignedNum(Roth401k, 7, 2).ToCharArray
                            .Roth403b = QSSHPNet.VarToQDBISignedNum(Roth403b, 7, 2).ToCharArray
                            .EmployerMsa = QSSHPNet.VarToQDBISignedNum(EmployerMsa, 7, 2).ToCharArray
                            .Seber = QSSHPNet.VarToQDBISignedNum(Seber, 7, 2).ToCharArray
                            .AdoptionBen = QSSHPNet.VarToQDBISignedNum(AdoptionBen, 7, 2).ToCharArray
                            .HireExemWages = QSSHPNet.VarToQDBISignedNum(HireExemWages, 7, 2).ToCharArray
                            .EmployerHealth = QSSHPNet.VarToQDBISignedNum(EmployerHealth, 7, 2).ToCharArray
                            .Roth457b = QSSHPNet.VarToQDBISignedNum(Roth457b, 7, 2).ToCharArray
                            .EmployerHealthAdj = QSSHPNet.VarToQDBISignedNum(EmployerHealthAdj, 7, 2).ToCharArray
                            ' RfuAmt must hold at least six elements. If it is Nothing or shorter,
                            ' this raises an exception that lands in the Catch, and no record is
                            ' returned.
                            .RfuAmt_1 = QSSHPNet.VarToQDBISignedNum(RfuAmt(0), 7, 2).ToCharArray
                            ' Each index i of RfuAmt fills RfuAmt_(i+1), so RfuAmt(1) goes to
                            ' RfuAmt_2. Elements past index 5 are never read.
                            .RfuAmt_2 = QSSHPNet.VarToQDBISignedNum(RfuAmt(1), 7, 2).ToCharArray
                            .RfuAmt_3 = QSSHPNet.VarToQDBISignedNum(RfuAmt(2), 7, 2).ToCharArray
                            .RfuAmt_4 = QSSHPNet.VarToQDBISignedNum(RfuAmt(3), 7, 2).ToCharArray
                            .RfuAmt_5 = QSSHPNet.VarToQDBISignedNum(RfuAmt(4), 7, 2).ToCharArray
                            .RfuAmt_6 = QSSHPNet.VarToQDBISignedNum(RfuAmt(5), 7, 2).ToCharArray
                            If Rfu IsNot Nothing Then .Rfu = QSSHPNet.VBStrToHPStr(Rfu.PadRight(36), 179).ToCharArray Else .Rfu = QSSHPNet.VBStrToHPStr(Space(36), 179).ToCharArray
                            ' ReturnString is set only after every field has converted; a failure
                            ' in any field above skips this line and goes to the Catch.
                            ReturnString = sQDBIInt.AsString()
                        End With
                    Catch ex As Exception
                        ' The message box blocks until it is dismissed, and then the error is
                        ' rethrown. Only the message and stack trace text are copied into the new
                        ' ApplicationException. The original exception is not passed as
                        ' InnerException, so callers cannot see its type.
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>W2REC15.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString)
                        ' Throwing here means the caller never gets ReturnString from a failed
                        ' conversion. It gets an ApplicationException whose text names this
                        ' structure.
                        Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>W2REC15.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
                ' This is the default layout: any format name other than QDBI ends up here, so a
                ' caller that passes an unexpected name gets an HP record rather than an
                ' exception.
                Case Else
                    ' The HP branch has its own Try, so a failure here runs no QDBI conversion.
                    ' Its message text is identical to the QDBI branch's, so only the embedded
                    ' stack trace shows which branch failed.
                    Try
                        ' sHPInt is filled with the same dot and no-dot convention as the QDBI
                        ' branch, and its own AsString at the end produces the returned text.
                        With sHPInt
                            ' In the HP layout the division number is a two-digit unsigned number,
                            ' unlike the three-position InflateString field in the QDBI branch.
                            .DiNo = QSSHPNet.VarToHPUnsignedNum(DiNo, 2).ToCharArray
                            ' Filler gets its own one-position unsigned number, so the HP record
                            ' keeps the same three positions ahead of Ssn.
                            .Filler = QSSHPNet.VarToHPUnsignedNum(Filler, 1).ToCharArray
                            ' Ssn is identical to its QDBI line: nine positions from the unsigned
                            ' numeric converter.
                            .Ssn = QSSHPNet.VarToHPUnsignedNum(Ssn, 9).ToCharArray
                            ' From EmpType through RfuAmt_6, every line matches its QDBI
                            ' counterpart in member, width and converter. A change to one of these
                            ' fields normally needs the same edit in both branches.
                            If EmpType IsNot Nothing Then .EmpType = QSSHPNet.VBStrToHPStr(EmpType.PadRight(1), 1).ToCharArray Else .EmpType = QSSHPNet.VBStrToHPStr(Space(1), 1).ToCharArray
                            .ExtrefNo = QSSHPNet.VarToHPUnsignedNum(ExtrefNo, 6).ToCharArray
                            If TaxYear IsNot Nothing Then .TaxYear = QSSHPNet.VBStrToHPStr(TaxYear.PadRight(4), 4).ToCharArray Else .TaxYear = QSSHPNet.VBStrToHPStr(Space(4), 4).ToCharArray
                            ' DateChanged again passes only the value, so both layouts get
                            ' whatever width VBDateToHPUnsignedNum produces.
                            .DateChanged = QSSHPNet.VBDateToHPUnsignedNum(DateChanged).ToCharArray
                            If LastName IsNot Nothing Then .LastName = QSSHPNet.VBStrToHPStr(LastName.PadRight(20), 20).ToCharArray Else .LastName = QSSHPNet.VBStrToHPStr(Space(20), 20).ToCharArray
                            If FirstName IsNot Nothing Then .FirstName = QSSHPNet.VBStrToHPStr(FirstName.PadRight(12), 12).ToCharArray Else .FirstName = QSSHPNet.VBStrToHPStr(Space(12), 12).ToCharArray
                            If Mi IsNot Nothing Then .Mi = QSSHPNet.VBStrToHPStr(Mi.PadRight(2), 2).ToCharArray Else .Mi = QSSHPNet.VBStrToHPStr(Space(2), 2).ToCharArray
                            If Suffix IsNot Nothing Then .Suffix = QSSHPNet.VBStrToHPStr(Suffix.PadRight(4), 4).ToCharArray Else .Suffix = QSSHPNet.VBStrToHPStr(Space(4), 4).ToCharArray
                            If Street IsNot Nothing Then .Street = QSSHPNet.VBStrToHPStr(Street.PadRight(30), 30).ToCharArray Else .Street = QSSHPNet.VBStrToHPStr(Space(30), 30).ToCharArray
                            If City IsNot Nothing Then .City = QSSHPNet.VBStrToHPStr(City.PadRight(18), 18).ToCharArray Else .City = QSSHPNet.VBStrToHPStr(Space(18), 18).ToCharArray
                            If State IsNot Nothing Then .State = QSSHPNet.VBStrToHPStr(State.PadRight(2), 2).ToCharArray Else .State = QSSHPNet.VBStrToHPStr(Space(2), 2).ToCharArray
                            ' As in the QDBI branch, the postal code is three independent text
                            ' fields of 5, 1 and 4 positions.
                            If ZipCode IsNot Nothing Then .ZipCode = QSSHPNet.VBStrToHPStr(ZipCode.PadRight(5), 5).ToCharArray Else .ZipCode = QSSHPNet.VBStrToHPStr(Space(5), 5).ToCharArray
                            If ZipDash IsNot Nothing Then .ZipDash = QSSHPNet.VBStrToHPStr(ZipDash.PadRight(1), 1).ToCharArray Else .ZipDash = QSSHPNet.VBStrToHPStr(Space(1), 1).ToCharArray
                            If ZipExt IsNot Nothing Then .ZipExt = QSSHPNet.VBStrToHPStr(ZipExt.PadRight(4), 4).ToCharArray Else .ZipExt = QSSHPNet.VBStrToHPStr(Space(4), 4).ToCharArray
                            If PcNo IsNot Nothing Then .PcNo = QSSHPNet.VBStrToHPStr(PcNo.PadRight(2), 2).ToCharArray Else .PcNo = QSSHPNet.VBStrToHPStr(Space(2), 2).ToCharArray
                            If RetSystem IsNot Nothing Then .RetSystem = QSSHPNet.VBStrToHPStr(RetSystem.PadRight(2), 2).ToCharArray Else .RetSystem = QSSHPNet.VBStrToHPStr(Space(2), 2).ToCharArray
                            If PayLoc IsNot Nothing Then .PayLoc = QSSHPNet.VBStrToHPStr(PayLoc.PadRight(4), 4).ToCharArray Else .PayLoc = QSSHPNet.VBStrToHPStr(Space(4), 4).ToCharArray
                            If PayLoc2 IsNot Nothing Then .PayLoc2 = QSSHPNet.VBStrToHPStr(PayLoc2.PadRight(4), 4).ToCharArray Else .PayLoc2 = QSSHPNet.VBStrToHPStr(Space(4), 4).ToCharArray
                            If BirthYear IsNot Nothing Then .BirthYear = QSSHPNet.VBStrToHPStr(BirthYear.PadRight(4), 4).ToCharArray Else .BirthYear = QSSHPNet.VBStrToHPStr(Space(4), 4).ToCharArray
                            If ExemSit IsNot Nothing Then .ExemSit = QSSHPNet.VBStrToHPStr(ExemSit.PadRight(2), 2).ToCharArray Else .ExemSit = QSSHPNet.VBStrToHPStr(Space(2), 2).ToCharArray
                            ' EmpInfoRfu keeps its 36 text positions in this layout too.
                            If EmpInfoRfu IsNot Nothing Then .EmpInfoRfu = QSSHPNet.VBStrToHPStr(EmpInfoRfu.PadRight(36), 36).ToCharArray Else .EmpInfoRfu = QSSHPNet.VBStrToHPStr(Space(36), 36).ToCharArray
                            ' ControlDi is numeric, while ControlSeq on the next line is text
                            ' padded to five positions; they pass through different converters.
                            .ControlDi = QSSHPNet.VarToHPUnsignedNum(ControlDi, 3).ToCharArray
                            ' ControlSeq is five positions of text, padded with spaces exactly as
                            ' in the QDBI branch.
                            If ControlSeq IsNot Nothing Then .ControlSeq = QSSHPNet.VBStrToHPStr(ControlSeq.PadRight(5), 5).ToCharArray Else .ControlSeq = QSSHPNet.VBStrToHPStr(Space(5), 5).ToCharArray
                            If StateCode IsNot Nothing Then .StateCode = QSSHPNet.VBStrToHPStr(StateCode.PadRight(2), 2).ToCharArray Else .StateCode = QSSHPNet.VBStrToHPStr(Space(2), 2).ToCharArray
                            ' The single-position flags from here through SuppressW2Print write "
                            ' " for both an empty and a Nothing value, as they do in the QDBI
                            ' layout.
                            If HandEnteredFlag IsNot Nothing Then .HandEnteredFlag = QSSHPNet.VBStrToHPStr(HandEnteredFlag.PadRight(1), 1).ToCharArray Else .HandEnteredFlag = QSSHPNet.VBStrToHPStr(Space(1), 1).ToCharArray
                            If RetFlag IsNot Nothing Then .RetFlag = QSSHPNet.VBStrToHPStr(RetFlag.PadRight(1), 1).ToCharArray Else .RetFlag = QSSHPNet.VBStrToHPStr(Space(1), 1).ToCharArray
                            If SsnFlag IsNot Nothing Then .SsnFlag = QSSHPNet.VBStrToHPStr(SsnFlag.PadRight(1), 1).ToCharArray Else .SsnFlag = QSSHPNet.VBStrToHPStr(Space(1), 1).ToCharArray
                            If W23pSlFlag IsNot Nothing Then .W23pSlFlag = QSSHPNet.VBStrToHPStr(W23pSlFlag.PadRight(1), 1).ToCharArray Else .W23pSlFlag = QSSHPNet.VBStrToHPStr(Space(1), 1).ToCharArray
                            If RetplanFlag IsNot Nothing Then .RetplanFlag = QSSHPNet.VBStrToHPStr(RetplanFlag.PadRight(1), 1).ToCharArray Else .RetplanFlag = QSSHPNet.VBStrToHPStr(Space(1), 1).ToCharArray
                            If StatEmployee IsNot Nothing Then .StatEmployee = QSSHPNet.VBStrToHPStr(StatEmployee.PadRight(1), 1).ToCharArray Else .StatEmployee = QSSHPNet.VBStrToHPStr(Space(1), 1).ToCharArray
                            If RecordSource IsNot Nothing Then .RecordSource = QSSHPNet.VBStrToHPStr(RecordSource.PadRight(1), 1).ToCharArray Else .RecordSource = QSSHPNet.VBStrToHPStr(Space(1), 1).ToCharArray
                            If StateGrossIsValid IsNot Nothing Then .StateGrossIsValid = QSSHPNet.VBStrToHPStr(StateGrossIsValid.PadRight(1), 1).ToCharArray Else .StateGrossIsValid = QSSHPNet.VBStrToHPStr(Space(1), 1).ToCharArray
                            If SuffixIsValid IsNot Nothing Then .SuffixIsValid = QSSHPNet.VBStrToHPStr(SuffixIsValid.PadRight(1), 1).ToCharArray Else .SuffixIsValid = QSSHPNet.VBStrToHPStr(Space(1), 1).ToCharArray
                            If SuppressW2Print IsNot Nothing Then .SuppressW2Print = QSSHPNet.VBStrToHPStr(SuppressW2Print.PadRight(1), 1).ToCharArray Else .SuppressW2Print = QSSHPNet.VBStrToHPStr(Space(1), 1).ToCharArray
                            ' FlagRfu gives ten text positions, and the signed amounts start on
                            ' the next line.
                            If FlagRfu IsNot Nothing Then .FlagRfu = QSSHPNet.VBStrToHPStr(FlagRfu.PadRight(10), 10).ToCharArray Else .FlagRfu = QSSHPNet.VBStrToHPStr(Space(10), 10).ToCharArray
                            ' Amounts in the HP layout also go through VarToQDBISignedNum with 7,
                            ' 2, not through an HP-specific converter.
                            .FedGross = QSSHPNet.VarToQDBISignedNum(FedGross, 7, 2).ToCharArray
                            .FicaGross = QSSHPNet.VarToQDBISignedNum(FicaGross, 7, 2).ToCharArray
                            .Fica = QSSHPNet.VarToQDBISignedNum(Fica, 7, 2).ToCharArray
                            .MedicareGross = QSSHPNet.VarToQDBISignedNum(MedicareGross, 7, 2).ToCharArray
                            .Medicare = QSSHPNet.VarToQDBISignedNum(Medicare, 7, 2).ToCharArray
                            .Fit = QSSHPNet.VarToQDBISignedNum(Fit, 7, 2).ToCharArray
                            .Sit = QSSHPNet.VarToQDBISignedNum(Sit, 7, 2).ToCharArray
                            .Sdi = QSSHPNet.VarToQDBISignedNum(Sdi, 7, 2).ToCharArray
                            .Eic = QSSHPNet.VarToQDBISignedNum(Eic, 7, 2).ToCharArray
                            .CarAmount = QSSHPNet.VarToQDBISignedNum(CarAmount, 7, 2).ToCharArray
                            .FringeOther = QSSHPNet.VarToQDBISignedNum(FringeOther, 7, 2).ToCharArray
                            .NtxGross = QSSHPNet.VarToQDBISignedNum(NtxGross, 7, 2).ToCharArray
                            .Gli = QSSHPNet.VarToQDBISignedNum(Gli, 7, 2).ToCharArray
                            .Sui = QSSHPNet.VarToQDBISignedNum(Sui, 7, 2).ToCharArray
                            .NqpNon457 = QSSHPNet.VarToQDBISignedNum(NqpNon457, 7, 2).ToCharArray
                            .Nqp457 = QSSHPNet.VarToQDBISignedNum(Nqp457, 7, 2).ToCharArray
                            .Eme = QSSHPNet.VarToQDBISignedNum(Eme, 7, 2).ToCharArray
                            .StateGross = QSSHPNet.VarToQDBISignedNum(StateGross, 7, 2).ToCharArray
                            .RetAddBack = QSSHPNet.VarToQDBISignedNum(RetAddBack, 7, 2).ToCharArray
                            .DepCare = QSSHPNet.VarToQDBISignedNum(DepCare, 7, 2).ToCharArray
                            ' Two gross-and-tax pairs, with their codes LocalCode1 and LocalCode2
                            ' written after them, in the same order as the QDBI branch.
                            .LocalGross1 = QSSHPNet.VarToQDBISignedNum(LocalGross1, 7, 2).ToCharArray
                            .LocalTax1 = QSSHPNet.VarToQDBISignedNum(LocalTax1, 7, 2).ToCharArray
                            .LocalGross2 = QSSHPNet.VarToQDBISignedNum(LocalGross2, 7, 2).ToCharArray
                            .LocalTax2 = QSSHPNet.VarToQDBISignedNum(LocalTax2, 7, 2).ToCharArray
                            If LocalCode1 IsNot Nothing Then .LocalCode1 = QSSHPNet.VBStrToHPStr(LocalCode1.PadRight(2), 2).ToCharArray Else .LocalCode1 = QSSHPNet.VBStrToHPStr(Space(2), 2).ToCharArray
                            If LocalCode2 IsNot Nothing Then .LocalCode2 = QSSHPNet.VBStrToHPStr(LocalCode2.PadRight(2), 2).ToCharArray Else .LocalCode2 = QSSHPNet.VBStrToHPStr(Space(2), 2).ToCharArray
                            ' DcCode and the three AddDc groups keep the code-then-two-amounts
                            ' shape: one text position, then two signed amounts.
                            If DcCode IsNot Nothing Then .DcCode = QSSHPNet.VBStrToHPStr(DcCode.PadRight(1), 1).ToCharArray Else .DcCode = QSSHPNet.VBStrToHPStr(Space(1), 1).ToCharArray
                            .DcEmpe = QSSHPNet.VarToQDBISignedNum(DcEmpe, 7, 2).ToCharArray
                            .DcEmpr = QSSHPNet.VarToQDBISignedNum(DcEmpr, 7, 2).ToCharArray
                            If AddDcCode1 IsNot Nothing Then .AddDcCode1 = QSSHPNet.VBStrToHPStr(AddDcCode1.PadRight(1), 1).ToCharArray Else .AddDcCode1 = QSSHPNet.VBStrToHPStr(Space(1), 1).ToCharArray
                            .AddDcEmpe1 = QSSHPNet.VarToQDBISignedNum(AddDcEmpe1, 7, 2).ToCharArray
                            .AddDcEmpr1 = QSSHPNet.VarToQDBISignedNum(AddDcEmpr1, 7, 2).ToCharArray
                            If AddDcCode2 IsNot Nothing Then .AddDcCode2 = QSSHPNet.VBStrToHPStr(AddDcCode2.PadRight(1), 1).ToCharArray Else .AddDcCode2 = QSSHPNet.VBStrToHPStr(Space(1), 1).ToCharArray
                            .AddDcEmpe2 = QSSHPNet.VarToQDBISignedNum(AddDcEmpe2, 7, 2).ToCharArray
                            .AddDcEmpr2 = QSSHPNet.VarToQDBISignedNum(AddDcEmpr2, 7, 2).ToCharArray
                            If AddDcCode3 IsNot Nothing Then .AddDcCode3 = QSSHPNet.VBStrToHPStr(AddDcCode3.PadRight(1), 1).ToCharArray Else .AddDcCode3 = QSSHPNet.VBStrToHPStr(Space(1), 1).ToCharArray
                            .AddDcEmpe3 = QSSHPNet.VarToQDBISignedNum(AddDcEmpe3, 7, 2).ToCharArray
                            .AddDcEmpr3 = QSSHPNet.VarToQDBISignedNum(AddDcEmpr3, 7, 2).ToCharArray
                            ' The eight consecutive amounts from SickPay through UncollMedi, in
                            ' the same order as the QDBI branch.
                            .SickPay = QSSHPNet.VarToQDBISignedNum(SickPay, 7, 2).ToCharArray
                            .Ret1Ts = QSSHPNet.VarToQDBISignedNum(Ret1Ts, 7, 2).ToCharArray
                            .Ret2Ts = QSSHPNet.VarToQDBISignedNum(Ret2Ts, 7, 2).ToCharArray
                            .Ret3Ts = QSSHPNet.VarToQDBISignedNum(Ret3Ts, 7, 2).ToCharArray
                            .Section125 = QSSHPNet.VarToQDBISignedNum(Section125, 7, 2).ToCharArray
                            .OtherNtx = QSSHPNet.VarToQDBISignedNum(OtherNtx, 7, 2).ToCharArray
                            .UncollOasdi = QSSHPNet.VarToQDBISignedNum(UncollOasdi, 7, 2).ToCharArray
                            .UncollMedi = QSSHPNet.VarToQDBISignedNum(UncollMedi, 7, 2).ToCharArray
                            ' City codes come before the four city amounts here as well.
                            If CityCode1 IsNot Nothing Then .CityCode1 = QSSHPNet.VBStrToHPStr(CityCode1.PadRight(2), 2).ToCharArray Else .CityCode1 = QSSHPNet.VBStrToHPStr(Space(2), 2).ToCharArray
                            If CityCode2 IsNot Nothing Then .CityCode2 = QSSHPNet.VBStrToHPStr(CityCode2.PadRight(2), 2).ToCharArray Else .CityCode2 = QSSHPNet.VBStrToHPStr(Space(2), 2).ToCharArray
                            .CityGross1 = QSSHPNet.VarToQDBISignedNum(CityGross1, 7, 2).ToCharArray
                            .CityTax1 = QSSHPNet.VarToQDBISignedNum(CityTax1, 7, 2).ToCharArray
                            .CityGross2 = QSSHPNet.VarToQDBISignedNum(CityGross2, 7, 2).ToCharArray
                            .CityTax2 = QSSHPNet.VarToQDBISignedNum(CityTax2, 7, 2).ToCharArray
                            ' The twelve amounts from FitAddbackGross through EmployerHealthAdj,
                            ' each converted independently.
                            .FitAddbackGross = QSSHPNet.VarToQDBISignedNum(FitAddbackGross, 7, 2).ToCharArray
                            .EmployerHsa = QSSHPNet.VarToQDBISignedNum(EmployerHsa, 7, 2).ToCharArray
                            .SitAddbackGross = QSSHPNet.VarToQDBISignedNum(SitAddbackGross, 7, 2).ToCharArray
                            .Roth401k = QSSHPNet.VarToQDBISignedNum(Roth401k, 7, 2).ToCharArray
                            .Roth403b = QSSHPNet.VarToQDBISignedNum(Roth403b, 7, 2).ToCharArray
                            .EmployerMsa = QSSHPNet.VarToQDBISignedNum(EmployerMsa, 7, 2).ToCharArray
                            .Seber = QSSHPNet.VarToQDBISignedNum(Seber, 7, 2).ToCharArray
                            .AdoptionBen = QSSHPNet.VarToQDBISignedNum(AdoptionBen, 7, 2).ToCharArray
                            .HireExemWages = QSSHPNet.VarToQDBISignedNum(HireExemWages, 7, 2).ToCharArray
                            .EmployerHealth = QSSHPNet.VarToQDBISignedNum(EmployerHealth, 7, 2).ToCharArray
                            .Roth457b = QSSHPNet.VarToQDBISignedNum(Roth457b, 7, 2).ToCharArray
                            .EmployerHealthAdj = QSSHPNet.VarToQDBISignedNum(EmployerHealthAdj, 7, 2).ToCharArray
                            ' RfuAmt must again hold at least six elements. If it is Nothing or
                            ' shorter, these lines throw into the Catch below, and no HP record is
                            ' returned.
                            .RfuAmt_1 = QSSHPNet.VarToQDBISignedNum(RfuAmt(0), 7, 2).ToCharArray
                            .RfuAmt_2 = QSSHPNet.VarToQDBISignedNum(RfuAmt(1), 7, 2).ToCharArray
                            .RfuAmt_3 = QSSHPNet.VarToQDBISignedNum(RfuAmt(2), 7, 2).ToCharArray
                            .RfuAmt_4 = QSSHPNet.VarToQDBISignedNum(RfuAmt(3), 7, 2).ToCharArray
                            .RfuAmt_5 = QSSHPNet.VarToQDBISignedNum(RfuAmt(4), 7, 2).ToCharArray
                            .RfuAmt_6 = QSSHPNet.VarToQDBISignedNum(RfuAmt(5), 7, 2).ToCharArray
                            ' Rfu takes 179 positions in this layout and is written as blanks when
                            ' it is Nothing.
                            If Rfu IsNot Nothing Then .Rfu = QSSHPNet.VBStrToHPStr(Rfu.PadRight(179), 179).ToCharArray Else .Rfu = QSSHPNet.VBStrToHPStr(Space(179), 179).ToCharArray
                            ' As in the QDBI branch, the record text is produced only after every
                            ' field of sHPInt has been filled.
                            ReturnString = sHPInt.AsString()
                        End With
                    Catch ex As Exception
                        ' The error handling matches the QDBI branch: a modal message, then an
                        ' ApplicationException carrying only the message and stack trace text.
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>W2REC15.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString)
                        ' The new exception's own StackTrace starts at this Throw. The place where
                        ' the failure happened survives only as text inside the message.
                        Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>W2REC15.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
            End Select
            ' Each branch either assigns ReturnString or throws, so the function never reaches
            ' this line with ReturnString unset.
            Return ReturnString
        End Function
#End Region


    End Structure

End Class
