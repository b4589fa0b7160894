' Builds one fixed-width text record from a W2REC10 value, in one of two layouts chosen by a
' format code. The code "QDBI" fills the sQDBIInt layout, and any other code fills the sHPInt
' layout. Each branch copies the record's members into the matching layout fields: text members
' are padded to a fixed width (blank when Nothing), and numbers and dates go through QSSHPNET
' helpers. It then returns that layout's own AsString output. The layouts differ in how DiNo,
' Filler, ControlDi and Rfu are written, and any failure shows a message box and is rethrown as an
' ApplicationException.
Option Strict Off
Imports System
Imports LorroZo.TELTANORNetBase
Imports System.Runtime.InteropServices


Partial Public Class PERPAY
 Partial Public Structure W2REC10 : Implements TELTANORNetBase.IMasterfileRetriever
  ''' <summary>
  ''' Implements IMasterfileRetriever.AsString, so callers holding the record through that interface
  ''' reach this method. It only chooses a layout and fills it; the text itself comes from that
  ''' layout's AsString. It never returns normally after an exception, because both Catch blocks
  ''' rethrow.
  ''' </summary>
  Public Function AsString(ByVal DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.AsString
   ' The format code is upper-cased and trimmed before matching, so "qdbi" or " QDBI " both select
   ' the QDBI branch. Any other text, including an empty string, falls to Case Else and produces
   ' the HP layout.
   Select Case Trim(UCase(DataFormatString))
    Case "QDBI"
     ' The Try covers the whole fill, so a failure in any single helper call ends the method with
     ' an exception instead of returning a string. Fields assigned before the failure keep their
     ' new values.
     Try
      ' With targets sQDBIInt in place, so each .Field assignment writes straight into that
      ' layout. Because the layout is not local to this method, its fields keep these values until
      ' the next QDBI call overwrites them.
      With sQDBIInt
       ' Text members follow one pattern throughout: a Nothing member is replaced by that many
       ' spaces, otherwise PadRight extends it to at least the field width. PadRight never
       ' shortens a string, so a longer value reaches the helper at full length, and what happens
       ' to the excess is up to the helper.
       If Not DiNo Is Nothing Then
        ' In this layout DiNo is three characters and goes through InflateString with "0" and
        ' False rather than VBStrToHPStr. The HP branch writes DiNo as two characters followed by
        ' a one-digit Filler, so the widths passed for this leading area total three in both
        ' layouts.
        .DiNo = QSSHPNET.InflateString(DiNo.PadRight(3), 3, "0", False).ToCharArray
       Else
        ' A missing DiNo becomes three spaces handed to the same InflateString call, so this field
        ' is produced by the same helper whether or not a value is present.
        .DiNo = QSSHPNET.InflateString(Space(3), 3, "0", False).ToCharArray
       End If
       ' Ssn is written as an unsigned number with arguments 9 and 0. The extra parentheses around
       ' the member make Visual Basic pass a copy, so even a ByRef helper parameter cannot change
       ' the structure's own Ssn. The same wrapping is used on every numeric and date argument
       ' below.
       .Ssn = QSSHPNET.VarToHPUnsignedNum((Ssn), 9, 0).ToCharArray
       If Not EmpType Is Nothing Then
        ' EmpType is a one-character field, so an empty string and Nothing both end up as a single
        ' space before conversion: "".PadRight(1) gives " ".
        .EmpType = QSSHPNET.VBStrToHPStr(EmpType.PadRight(1), 1).ToCharArray
       Else
        .EmpType = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
       End If
       ' ExtrefNo uses the same unsigned converter as Ssn, with 6 and 0 as its arguments. In this
       ' branch, these two are the only members sent to that converter.
       .ExtrefNo = QSSHPNET.VarToHPUnsignedNum((ExtrefNo), 6, 0).ToCharArray
       If Not TaxYear Is Nothing Then
        .TaxYear = QSSHPNET.VBStrToHPStr(TaxYear.PadRight(4), 4).ToCharArray
       Else
        .TaxYear = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
       End If
       ' DateChanged is the only member passed to VBDateToHPUnsignedNum, and that call takes no
       ' width, so the size of the date field is set by the helper alone.
       .DateChanged = QSSHPNET.VBDateToHPUnsignedNum((DateChanged)).ToCharArray
       ' LastName, FirstName, Mi and Suffix get 20, 12, 2 and 4 characters. For example, a
       ' five-letter last name is padded with 15 spaces to reach 20 before conversion.
       If Not LastName Is Nothing Then
        .LastName = QSSHPNET.VBStrToHPStr(LastName.PadRight(20), 20).ToCharArray
       Else
        .LastName = QSSHPNET.VBStrToHPStr(Space(20), 20).ToCharArray
       End If
       If Not FirstName Is Nothing Then
        .FirstName = QSSHPNET.VBStrToHPStr(FirstName.PadRight(12), 12).ToCharArray
       Else
        .FirstName = QSSHPNET.VBStrToHPStr(Space(12), 12).ToCharArray
       End If
       If Not Mi Is Nothing Then
        .Mi = QSSHPNET.VBStrToHPStr(Mi.PadRight(2), 2).ToCharArray
       Else
        .Mi = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
       End If
       If Not Suffix Is Nothing Then
        .Suffix = QSSHPNET.VBStrToHPStr(Suffix.PadRight(4), 4).ToCharArray
       Else
        .Suffix = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
       End If
       ' Street, City, State, ZipCode, ZipDash and ZipExt follow at 30, 18, 2, 5, 1 and 4
       ' characters. The three postal pieces are separate fields covering 10 positions in total.
       If Not Street Is Nothing Then
        .Street = QSSHPNET.VBStrToHPStr(Street.PadRight(30), 30).ToCharArray
       Else
        .Street = QSSHPNET.VBStrToHPStr(Space(30), 30).ToCharArray
       End If
       If Not City Is Nothing Then
        .City = QSSHPNET.VBStrToHPStr(City.PadRight(18), 18).ToCharArray
       Else
        .City = QSSHPNET.VBStrToHPStr(Space(18), 18).ToCharArray
       End If
       If Not State Is Nothing Then
        .State = QSSHPNET.VBStrToHPStr(State.PadRight(2), 2).ToCharArray
       Else
        .State = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
       End If
       If Not ZipCode Is Nothing Then
        .ZipCode = QSSHPNET.VBStrToHPStr(ZipCode.PadRight(5), 5).ToCharArray
       Else
        .ZipCode = QSSHPNET.VBStrToHPStr(Space(5), 5).ToCharArray
       End If
       If Not ZipDash Is Nothing Then
        .ZipDash = QSSHPNET.VBStrToHPStr(ZipDash.PadRight(1), 1).ToCharArray
       Else
        .ZipDash = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
       End If
       If Not ZipExt Is Nothing Then
        .ZipExt = QSSHPNET.VBStrToHPStr(ZipExt.PadRight(4), 4).ToCharArray
       Else
        .ZipExt = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
       End If
       If Not PcNo Is Nothing Then
        .PcNo = QSSHPNET.VBStrToHPStr(PcNo.PadRight(2), 2).ToCharArray
       Else
        .PcNo = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
       End If
       ' RetSystem, PayLoc, PayLoc2, BirthYear and ExemSit are 2, 4, 4, 4 and 2 characters.
       ' BirthYear is handled as text here, not through a numeric converter.
       If Not RetSystem Is Nothing Then
        .RetSystem = QSSHPNET.VBStrToHPStr(RetSystem.PadRight(2), 2).ToCharArray
       Else
        .RetSystem = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
       End If
       If Not PayLoc Is Nothing Then
        .PayLoc = QSSHPNET.VBStrToHPStr(PayLoc.PadRight(4), 4).ToCharArray
       Else
        .PayLoc = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
       End If
       If Not PayLoc2 Is Nothing Then
        .PayLoc2 = QSSHPNET.VBStrToHPStr(PayLoc2.PadRight(4), 4).ToCharArray
       Else
        .PayLoc2 = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
       End If
       If Not BirthYear Is Nothing Then
        .BirthYear = QSSHPNET.VBStrToHPStr(BirthYear.PadRight(4), 4).ToCharArray
       Else
        .BirthYear = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
       End If
       If Not ExemSit Is Nothing Then
        .ExemSit = QSSHPNET.VBStrToHPStr(ExemSit.PadRight(2), 2).ToCharArray
       Else
        .ExemSit = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
       End If
       ' EmpInfoRfu is padded to 36 characters, the same padding length used for Rfu later in this
       ' branch.
       If Not EmpInfoRfu Is Nothing Then
        .EmpInfoRfu = QSSHPNET.VBStrToHPStr(EmpInfoRfu.PadRight(36), 36).ToCharArray
       Else
        .EmpInfoRfu = QSSHPNET.VBStrToHPStr(Space(36), 36).ToCharArray
       End If
       If Not ControlDi Is Nothing Then
        ' ControlDi uses the same InflateString call and three-character width as DiNo here, while
        ' the HP branch writes it as two characters through VBStrToHPStr. The Rfu width, 179 here
        ' against 180 in the HP branch, balances that extra position.
        .ControlDi = QSSHPNET.InflateString(ControlDi.PadRight(3), 3, "0", False).ToCharArray
       Else
        .ControlDi = QSSHPNET.InflateString(Space(3), 3, "0", False).ToCharArray
       End If
       ' ControlSeq is a five-character text field, not a number, so this code adds no leading
       ' zeros to it.
       If Not ControlSeq Is Nothing Then
        .ControlSeq = QSSHPNET.VBStrToHPStr(ControlSeq.PadRight(5), 5).ToCharArray
       Else
        .ControlSeq = QSSHPNET.VBStrToHPStr(Space(5), 5).ToCharArray
       End If
       If Not StateCode Is Nothing Then
        .StateCode = QSSHPNET.VBStrToHPStr(StateCode.PadRight(2), 2).ToCharArray
       Else
        .StateCode = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
       End If
       ' HandEnteredFlag through SuffixIsValid are nine one-character flags, each a single space
       ' when Nothing; FlagRfu then takes 11 characters.
       If Not HandEnteredFlag Is Nothing Then
        .HandEnteredFlag = QSSHPNET.VBStrToHPStr(HandEnteredFlag.PadRight(1), 1).ToCharArray
       Else
        .HandEnteredFlag = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
       End If
       If Not RetFlag Is Nothing Then
        .RetFlag = QSSHPNET.VBStrToHPStr(RetFlag.PadRight(1), 1).ToCharArray
       Else
        .RetFlag = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
       End If
       If Not SsnFlag Is Nothing Then
        .SsnFlag = QSSHPNET.VBStrToHPStr(SsnFlag.PadRight(1), 1).ToCharArray
       Else
        .SsnFlag = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
       End If
       If Not W23pSlFlag Is Nothing Then
        .W23pSlFlag = QSSHPNET.VBStrToHPStr(W23pSlFlag.PadRight(1), 1).ToCharArray
       Else
        .W23pSlFlag = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
       End If
       If Not RetplanFlag Is Nothing Then
        .RetplanFlag = QSSHPNET.VBStrToHPStr(RetplanFlag.PadRight(1), 1).ToCharArray
       Else
        .RetplanFlag = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
       End If
       If Not StatEmployee Is Nothing Then
        .StatEmployee = QSSHPNET.VBStrToHPStr(StatEmployee.PadRight(1), 1).ToCharArray
       Else
        .StatEmployee = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
       End If
       If Not RecordSource Is Nothing Then
        .RecordSource = QSSHPNET.VBStrToHPStr(RecordSource.PadRight(1), 1).ToCharArray
       Else
        .RecordSource = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
       End If
       If Not StateGrossIsValid Is Nothing Then
        .StateGrossIsValid = QSSHPNET.VBStrToHPStr(StateGrossIsValid.PadRight(1), 1).ToCharArray
       Else
        .StateGrossIsValid = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
       End If
       If Not SuffixIsValid Is Nothing Then
        .SuffixIsValid = QSSHPNET.VBStrToHPStr(SuffixIsValid.PadRight(1), 1).ToCharArray
       Else
        .SuffixIsValid = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
       End If
       If Not FlagRfu Is Nothing Then
        .FlagRfu = QSSHPNET.VBStrToHPStr(FlagRfu.PadRight(11), 11).ToCharArray
       Else
        .FlagRfu = QSSHPNET.VBStrToHPStr(Space(11), 11).ToCharArray
       End If
       ' From here on, amounts are written as signed numbers through VarToQDBISignedNum with
       ' arguments 7 and 2. The HP branch calls the same helper with the same arguments, so these
       ' fields are encoded alike in both layouts. Amounts get no Nothing check: how an empty or
       ' non-numeric value is treated is up to the helper, and any exception it raises lands in
       ' the Catch block.
       .FedGross = QSSHPNET.VarToQDBISignedNum((FedGross), 7, 2).ToCharArray
       .FicaGross = QSSHPNET.VarToQDBISignedNum((FicaGross), 7, 2).ToCharArray
       .Fica = QSSHPNET.VarToQDBISignedNum((Fica), 7, 2).ToCharArray
       .MedicareGross = QSSHPNET.VarToQDBISignedNum((MedicareGross), 7, 2).ToCharArray
       .Medicare = QSSHPNET.VarToQDBISignedNum((Medicare), 7, 2).ToCharArray
       .Fit = QSSHPNET.VarToQDBISignedNum((Fit), 7, 2).ToCharArray
       .Sit = QSSHPNET.VarToQDBISignedNum((Sit), 7, 2).ToCharArray
       .Sdi = QSSHPNET.VarToQDBISignedNum((Sdi), 7, 2).ToCharArray
       .Eic = QSSHPNET.VarToQDBISignedNum((Eic), 7, 2).ToCharArray
       .CarAmount = QSSHPNET.VarToQDBISignedNum((CarAmount), 7, 2).ToCharArray
       .FringeOther = QSSHPNET.VarToQDBISignedNum((FringeOther), 7, 2).ToCharArray
       .NtxGross = QSSHPNET.VarToQDBISignedNum((NtxGross), 7, 2).ToCharArray
       .Gli = QSSHPNET.VarToQDBISignedNum((Gli), 7, 2).ToCharArray
       .Sui = QSSHPNET.VarToQDBISignedNum((Sui), 7, 2).ToCharArray
       .NqpNon457 = QSSHPNET.VarToQDBISignedNum((NqpNon457), 7, 2).ToCharArray
       .Nqp457 = QSSHPNET.VarToQDBISignedNum((Nqp457), 7, 2).ToCharArray
       .Eme = QSSHPNET.VarToQDBISignedNum((Eme), 7, 2).ToCharArray
       .StateGross = QSSHPNET.VarToQDBISignedNum((StateGross), 7, 2).ToCharArray
       .RetAddBack = QSSHPNET.VarToQDBISignedNum((RetAddBack), 7, 2).ToCharArray
       .DepCare = QSSHPNET.VarToQDBISignedNum((DepCare), 7, 2).ToCharArray
       .LocalGross1 = QSSHPNET.VarToQDBISignedNum((LocalGross1), 7, 2).ToCharArray
       .LocalTax1 = QSSHPNET.VarToQDBISignedNum((LocalTax1), 7, 2).ToCharArray
       .LocalGross2 = QSSHPNET.VarToQDBISignedNum((LocalGross2), 7, 2).ToCharArray
       .LocalTax2 = QSSHPNET.VarToQDBISignedNum((LocalTax2), 7, 2).ToCharArray
       ' The order of these assignments has no effect on the result, because the final field order
       ' comes from the layout's AsString. Moving a statement therefore changes nothing, while
       ' changing a width or helper changes the output.
       If Not LocalCode1 Is Nothing Then
        .LocalCode1 = QSSHPNET.VBStrToHPStr(LocalCode1.PadRight(2), 2).ToCharArray
       Else
        .LocalCode1 = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
       End If
       If Not LocalCode2 Is Nothing Then
        .LocalCode2 = QSSHPNET.VBStrToHPStr(LocalCode2.PadRight(2), 2).ToCharArray
       Else
        .LocalCode2 = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
       End If
       ' DcCode pairs with DcEmpe and DcEmpr. AddDcCode1 to AddDcCode3 repeat the same pattern of
       ' one one-character code plus two amounts three more times.
       If Not DcCode Is Nothing Then
        .DcCode = QSSHPNET.VBStrToHPStr(DcCode.PadRight(1), 1).ToCharArray
       Else
        .DcCode = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
       End If
       .DcEmpe = QSSHPNET.VarToQDBISignedNum((DcEmpe), 7, 2).ToCharArray
       .DcEmpr = QSSHPNET.VarToQDBISignedNum((DcEmpr), 7, 2).ToCharArray
       If Not AddDcCode1 Is Nothing Then
        .AddDcCode1 = QSSHPNET.VBStrToHPStr(AddDcCode1.PadRight(1), 1).ToCharArray
       Else
        .AddDcCode1 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
       End If
       .AddDcEmpe1 = QSSHPNET.VarToQDBISignedNum((AddDcEmpe1), 7, 2).ToCharArray
       .AddDcEmpr1 = QSSHPNET.VarToQDBISignedNum((AddDcEmpr1), 7, 2).ToCharArray
       If Not AddDcCode2 Is Nothing Then
        .AddDcCode2 = QSSHPNET.VBStrToHPStr(AddDcCode2.PadRight(1), 1).ToCharArray
       Else
        .AddDcCode2 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
       End If
       .AddDcEmpe2 = QSSHPNET.VarToQDBISignedNum((AddDcEmpe2), 7, 2).ToCharArray
       .AddDcEmpr2 = QSSHPNET.VarToQDBISignedNum((AddDcEmpr2), 7, 2).ToCharArray
       If Not AddDcCode3 Is Nothing Then
        .AddDcCode3 = QSSHPNET.VBStrToHPStr(AddDcCode3.PadRight(1), 1).ToCharArray
       Else
        .AddDcCode3 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
       End If
       .AddDcEmpe3 = QSSHPNET.VarToQDBISignedNum((AddDcEmpe3), 7, 2).ToCharArray
       .AddDcEmpr3 = QSSHPNET.VarToQDBISignedNum((AddDcEmpr3), 7, 2).ToCharArray
       .SickPay = QSSHPNET.VarToQDBISignedNum((SickPay), 7, 2).ToCharArray
       .Ret1Ts = QSSHPNET.VarToQDBISignedNum((Ret1Ts), 7, 2).ToCharArray
       .Ret2Ts = QSSHPNET.VarToQDBISignedNum((Ret2Ts), 7, 2).ToCharArray
       .Ret3Ts = QSSHPNET.VarToQDBISignedNum((Ret3Ts), 7, 2).ToCharArray
       .Section125 = QSSHPNET.VarToQDBISignedNum((Section125), 7, 2).ToCharArray
       .OtherNtx = QSSHPNET.VarToQDBISignedNum((OtherNtx), 7, 2).ToCharArray
       .UncollOasdi = QSSHPNET.VarToQDBISignedNum((UncollOasdi), 7, 2).ToCharArray
       .UncollMedi = QSSHPNET.VarToQDBISignedNum((UncollMedi), 7, 2).ToCharArray
       ' CityCode1 and CityCode2 are two-character codes, written before the four city amounts
       ' that follow.
       If Not CityCode1 Is Nothing Then
        .CityCode1 = QSSHPNET.VBStrToHPStr(CityCode1.PadRight(2), 2).ToCharArray
       Else
        .CityCode1 = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
       End If
       If Not CityCode2 Is Nothing Then
        .CityCode2 = QSSHPNET.VBStrToHPStr(CityCode2.PadRight(2), 2).ToCharArray
       Else
        .CityCode2 = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
       End If
       .CityGross1 = QSSHPNET.VarToQDBISignedNum((CityGross1), 7, 2).ToCharArray
       .CityTax1 = QSSHPNET.VarToQDBISignedNum((CityTax1), 7, 2).ToCharArray
       .CityGross2 = QSSHPNET.VarToQDBISignedNum((CityGross2), 7, 2).ToCharArray
       .CityTax2 = QSSHPNET.VarToQDBISignedNum((CityTax2), 7, 2).ToCharArray
       .FitAddbackGross = QSSHPNET.VarToQDBISignedNum((FitAddbackGross), 7, 2).ToCharArray
       .EmployerHsa = QSSHPNET.VarToQDBISignedNum((EmployerHsa), 7, 2).ToCharArray
       .SitAddbackGross = QSSHPNET.VarToQDBISignedNum((SitAddbackGross), 7, 2).ToCharArray
       .Roth401k = QSSHPNET.VarToQDBISignedNum((Roth401k), 7, 2).ToCharArray
       .Roth403b = QSSHPNET.VarToQDBISignedNum((Roth403b), 7, 2).ToCharArray
       .EmployerMsa = QSSHPNET.VarToQDBISignedNum((EmployerMsa), 7, 2).ToCharArray
       .Seber = QSSHPNET.VarToQDBISignedNum((Seber), 7, 2).ToCharArray
       .AdoptionBen = QSSHPNET.VarToQDBISignedNum((AdoptionBen), 7, 2).ToCharArray
       ' RfuAmt is read at indexes 0 through 9 into RfuAmt_1 through RfuAmt_10, so the array must
       ' exist and hold at least ten elements. A Nothing or shorter array raises an exception that
       ' is caught below and rethrown, and elements past index 9 are not written.
       .RfuAmt_1 = QSSHPNET.VarToQDBISignedNum((RfuAmt(0)), 7, 2).ToCharArray
       .RfuAmt_2 = QSSHPNET.VarToQDBISignedNum((RfuAmt(1)), 7, 2).ToCharArray
       .RfuAmt_3 = QSSHPNET.VarToQDBISignedNum((RfuAmt(2)), 7, 2).ToCharArray
       .RfuAmt_4 = QSSHPNET.VarToQDBISignedNum((RfuAmt(3)), 7, 2).ToCharArray
       .RfuAmt_5 = QSSHPNET.VarToQDBISignedNum((RfuAmt(4)), 7, 2).ToCharArray
       .RfuAmt_6 = QSSHPNET.VarToQDBISignedNum((RfuAmt(5)), 7, 2).ToCharArray
       .RfuAmt_7 = QSSHPNET.VarToQDBISignedNum((RfuAmt(6)), 7, 2).ToCharArray
       .RfuAmt_8 = QSSHPNET.VarToQDBISignedNum((RfuAmt(7)), 7, 2).ToCharArray
       .RfuAmt_9 = QSSHPNET.VarToQDBISignedNum((RfuAmt(8)), 7, 2).ToCharArray
       .RfuAmt_10 = QSSHPNET.VarToQDBISignedNum((RfuAmt(9)), 7, 2).ToCharArray
       If Not Rfu Is Nothing Then
        ' Rfu is padded to 36 characters but passed with a width of 179; the 179, not the 36, is
        ' the width handed to the helper. Together with the HP branch's 180, this offsets the
        ' one-character-wider ControlDi in this layout.
        .Rfu = QSSHPNET.VBStrToHPStr(Rfu.PadRight(36), 179).ToCharArray
       Else
        .Rfu = QSSHPNET.VBStrToHPStr(Space(36), 179).ToCharArray
       End If
       ' The return value is set by assigning to the function name. It is the filled layout's own
       ' AsString text, which decides the final field order and content.
       AsString = sQDBIInt.AsString()
      End With
     Catch Ex As Exception
      ' On any exception the user first sees a modal message box with the message and stack trace,
      ' and execution waits there until it is closed.
      MsgBox("Error in public AsString.  Class>PERPAY and structure>W2REC10.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString)
      ' The same text is rethrown as an ApplicationException. The original exception survives only
      ' as text, not as InnerException, so callers always see ApplicationException whatever the
      ' original type was.
      Throw New System.ApplicationException("Error in public AsString.  Class>PERPAY and structure>W2REC10.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString)
     End Try
    ' Case Else handles every other format code by filling sHPInt. It follows the QDBI branch
    ' field for field except at DiNo, Filler, ControlDi and Rfu.
    Case Else
     Try
      ' With writes into sHPInt in place, and this branch leaves sQDBIInt untouched, so each
      ' layout keeps whatever its own last call wrote.
      With sHPInt
       If Not DiNo Is Nothing Then
        ' Here DiNo is two characters through VBStrToHPStr, with no InflateString step, and a
        ' separate Filler field follows it.
        .DiNo = QSSHPNET.VBStrToHPStr(DiNo.PadRight(2), 2).ToCharArray
       Else
        .DiNo = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
       End If
       ' Filler is written only in this layout, as an unsigned number with arguments 1 and 0. It
       ' supplies the third leading position that the QDBI DiNo covers on its own.
       .Filler = QSSHPNET.VarToHPUnsignedNum((Filler), 1, 0).ToCharArray
       .Ssn = QSSHPNET.VarToHPUnsignedNum((Ssn), 9, 0).ToCharArray
       If Not EmpType Is Nothing Then
        .EmpType = QSSHPNET.VBStrToHPStr(EmpType.PadRight(1), 1).ToCharArray
       Else
        .EmpType = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
       End If
       .ExtrefNo = QSSHPNET.VarToHPUnsignedNum((ExtrefNo), 6, 0).ToCharArray
       If Not TaxYear Is Nothing Then
        .TaxYear = QSSHPNET.VBStrToHPStr(TaxYear.PadRight(4), 4).ToCharArray
       Else
        .TaxYear = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
       End If
       .DateChanged = QSSHPNET.VBDateToHPUnsignedNum((DateChanged)).ToCharArray
       If Not LastName Is Nothing Then
        .LastName = QSSHPNET.VBStrToHPStr(LastName.PadRight(20), 20).ToCharArray
       Else
        .LastName = QSSHPNET.VBStrToHPStr(Space(20), 20).ToCharArray
       End If
       If Not FirstName Is Nothing Then
        .FirstName = QSSHPNET.VBStrToHPStr(FirstName.PadRight(12), 12).ToCharArray
       Else
        .FirstName = QSSHPNET.VBStrToHPStr(Space(12), 12).ToCharArray
       End If
       If Not Mi Is Nothing Then
        .Mi = QSSHPNET.VBStrToHPStr(Mi.PadRight(2), 2).ToCharArray
       Else
        .Mi = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
       End If
       If Not Suffix Is Nothing Then
        .Suffix = QSSHPNET.VBStrToHPStr(Suffix.PadRight(4), 4).ToCharArray
       Else
        .Suffix = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
       End If
       If Not Street Is Nothing Then
        .Street = QSSHPNET.VBStrToHPStr(Street.PadRight(30), 30).ToCharArray
       Else
        .Street = QSSHPNET.VBStrToHPStr(Space(30), 30).ToCharArray
       End If
       If Not City Is Nothing Then
        .City = QSSHPNET.VBStrToHPStr(City.PadRight(18), 18).ToCharArray
       Else
        .City = QSSHPNET.VBStrToHPStr(Space(18), 18).ToCharArray
       End If
       If Not State Is Nothing Then
        .State = QSSHPNET.VBStrToHPStr(State.PadRight(2), 2).ToCharArray
       Else
        .State = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
       End If
       If Not ZipCode Is Nothing Then
        .ZipCode = QSSHPNET.VBStrToHPStr(ZipCode.PadRight(5), 5).ToCharArray
       Else
        .ZipCode = QSSHPNET.VBStrToHPStr(Space(5), 5).ToCharArray
       End If
       If Not ZipDash Is Nothing Then
        .ZipDash = QSSHPNET.VBStrToHPStr(ZipDash.PadRight(1), 1).ToCharArray
       Else
        .ZipDash = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
       End If
       If Not ZipExt Is Nothing Then
        .ZipExt = QSSHPNET.VBStrToHPStr(ZipExt.PadRight(4), 4).ToCharArray
       Else
        .ZipExt = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
       End If
       If Not PcNo Is Nothing Then
        .PcNo = QSSHPNET.VBStrToHPStr(PcNo.PadRight(2), 2).ToCharArray
       Else
        .PcNo = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
       End If
       If Not RetSystem Is Nothing Then
        .RetSystem = QSSHPNET.VBStrToHPStr(RetSystem.PadRight(2), 2).ToCharArray
       Else
        .RetSystem = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
       End If
       If Not PayLoc Is Nothing Then
        .PayLoc = QSSHPNET.VBStrToHPStr(PayLoc.PadRight(4), 4).ToCharArray
       Else
        .PayLoc = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
       End If
       If Not PayLoc2 Is Nothing Then
        .PayLoc2 = QSSHPNET.VBStrToHPStr(PayLoc2.PadRight(4), 4).ToCharArray
       Else
        .PayLoc2 = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
       End If
       If Not BirthYear Is Nothing Then
        .BirthYear = QSSHPNET.VBStrToHPStr(BirthYear.PadRight(4), 4).ToCharArray
       Else
        .BirthYear = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
       End If
       If Not ExemSit Is Nothing Then
        .ExemSit = QSSHPNET.VBStrToHPStr(ExemSit.PadRight(2), 2).ToCharArray
       Else
        .ExemSit = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
       End If
       If Not EmpInfoRfu Is Nothing Then
        .EmpInfoRfu = QSSHPNET.VBStrToHPStr(EmpInfoRfu.PadRight(36), 36).ToCharArray
       Else
        .EmpInfoRfu = QSSHPNET.VBStrToHPStr(Space(36), 36).ToCharArray
       End If
       If Not ControlDi Is Nothing Then
        ' ControlDi is two characters here, like DiNo, instead of the three-character
        ' InflateString form used in the QDBI branch.
        .ControlDi = QSSHPNET.VBStrToHPStr(ControlDi.PadRight(2), 2).ToCharArray
       Else
        .ControlDi = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
       End If
       If Not ControlSeq Is Nothing Then
        .ControlSeq = QSSHPNET.VBStrToHPStr(ControlSeq.PadRight(5), 5).ToCharArray
       Else
        .ControlSeq = QSSHPNET.VBStrToHPStr(Space(5), 5).ToCharArray
       End If
       If Not StateCode Is Nothing Then
        .StateCode = QSSHPNET.VBStrToHPStr(StateCode.PadRight(2), 2).ToCharArray
       Else
        .StateCode = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
       End If
       If Not HandEnteredFlag Is Nothing Then
        .HandEnteredFlag = QSSHPNET.VBStrToHPStr(HandEnteredFlag.PadRight(1), 1).ToCharArray
       Else
        .HandEnteredFlag = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
       End If
       If Not RetFlag Is Nothing Then
        .RetFlag = QSSHPNET.VBStrToHPStr(RetFlag.PadRight(1), 1).ToCharArray
       Else
        .RetFlag = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
       End If
       If Not SsnFlag Is Nothing Then
        .SsnFlag = QSSHPNET.VBStrToHPStr(SsnFlag.PadRight(1), 1).ToCharArray
       Else
        .SsnFlag = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
       End If
       If Not W23pSlFlag Is Nothing Then
        .W23pSlFlag = QSSHPNET.VBStrToHPStr(W23pSlFlag.PadRight(1), 1).ToCharArray
       Else
        .W23pSlFlag = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
       End If
       If Not RetplanFlag Is Nothing Then
        .RetplanFlag = QSSHPNET.VBStrToHPStr(RetplanFlag.PadRight(1), 1).ToCharArray
       Else
        .RetplanFlag = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
       End If
       If Not StatEmployee Is Nothing Then
        .StatEmployee = QSSHPNET.VBStrToHPStr(StatEmployee.PadRight(1), 1).ToCharArray
       Else
        .StatEmployee = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
       End If
       If Not RecordSource Is Nothing Then
        .RecordSource = QSSHPNET.VBStrToHPStr(RecordSource.PadRight(1), 1).ToCharArray
       Else
        .RecordSource = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
       End If
       If Not StateGrossIsValid Is Nothing Then
        .StateGrossIsValid = QSSHPNET.VBStrToHPStr(StateGrossIsValid.PadRight(1), 1).ToCharArray
       Else
        .StateGrossIsValid = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
       End If
       If Not SuffixIsValid Is Nothing Then
        .SuffixIsValid = QSSHPNET.VBStrToHPStr(SuffixIsValid.PadRight(1), 1).ToCharArray
       Else
        .SuffixIsValid = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
       End If
       If Not FlagRfu Is Nothing Then
        .FlagRfu = QSSHPNET.VBStrToHPStr(FlagRfu.PadRight(11), 11).ToCharArray
       Else
        .FlagRfu = QSSHPNET.VBStrToHPStr(Space(11), 11).ToCharArray
       End If
       ' Amounts from FedGross onward use VarToQDBISignedNum even in this HP branch, so both
       ' layouts share one numeric encoding for these fields.
       .FedGross = QSSHPNET.VarToQDBISignedNum((FedGross), 7, 2).ToCharArray
       .FicaGross = QSSHPNET.VarToQDBISignedNum((FicaGross), 7, 2).ToCharArray
       .Fica = QSSHPNET.VarToQDBISignedNum((Fica), 7, 2).ToCharArray
       .MedicareGross = QSSHPNET.VarToQDBISignedNum((MedicareGross), 7, 2).ToCharArray
       .Medicare = QSSHPNET.VarToQDBISignedNum((Medicare), 7, 2).ToCharArray
       .Fit = QSSHPNET.VarToQDBISignedNum((Fit), 7, 2).ToCharArray
       .Sit = QSSHPNET.VarToQDBISignedNum((Sit), 7, 2).ToCharArray
       .Sdi = QSSHPNET.VarToQDBISignedNum((Sdi), 7, 2).ToCharArray
       .Eic = QSSHPNET.VarToQDBISignedNum((Eic), 7, 2).ToCharArray
       .CarAmount = QSSHPNET.VarToQDBISignedNum((CarAmount), 7, 2).ToCharArray
       .FringeOther = QSSHPNET.VarToQDBISignedNum((FringeOther), 7, 2).ToCharArray
       .NtxGross = QSSHPNET.VarToQDBISignedNum((NtxGross), 7, 2).ToCharArray
       .Gli = QSSHPNET.VarToQDBISignedNum((Gli), 7, 2).ToCharArray
       .Sui = QSSHPNET.VarToQDBISignedNum((Sui), 7, 2).ToCharArray
       .NqpNon457 = QSSHPNET.VarToQDBISignedNum((NqpNon457), 7, 2).ToCharArray
       .Nqp457 = QSSHPNET.VarToQDBISignedNum((Nqp457), 7, 2).ToCharArray
       .Eme = QSSHPNET.VarToQDBISignedNum((Eme), 7, 2).ToCharArray
       .StateGross = QSSHPNET.VarToQDBISignedNum((StateGross), 7, 2).ToCharArray
       .RetAddBack = QSSHPNET.VarToQDBISignedNum((RetAddBack), 7, 2).ToCharArray
       .DepCare = QSSHPNET.VarToQDBISignedNum((DepCare), 7, 2).ToCharArray
       .LocalGross1 = QSSHPNET.VarToQDBISignedNum((LocalGross1), 7, 2).ToCharArray
       .LocalTax1 = QSSHPNET.VarToQDBISignedNum((LocalTax1), 7, 2).ToCharArray
       .LocalGross2 = QSSHPNET.VarToQDBISignedNum((LocalGross2), 7, 2).ToCharArray
       .LocalTax2 = QSSHPNET.VarToQDBISignedNum((LocalTax2), 7, 2).ToCharArray
       If Not LocalCode1 Is Nothing Then
        .LocalCode1 = QSSHPNET.VBStrToHPStr(LocalCode1.PadRight(2), 2).ToCharArray
       Else
        .LocalCode1 = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
       End If
       If Not LocalCode2 Is Nothing Then
        .LocalCode2 = QSSHPNET.VBStrToHPStr(LocalCode2.PadRight(2), 2).ToCharArray
       Else
        .LocalCode2 = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
       End If
       If Not DcCode Is Nothing Then
        .DcCode = QSSHPNET.VBStrToHPStr(DcCode.PadRight(1), 1).ToCharArray
       Else
        .DcCode = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
       End If
       .DcEmpe = QSSHPNET.VarToQDBISignedNum((DcEmpe), 7, 2).ToCharArray
       .DcEmpr = QSSHPNET.VarToQDBISignedNum((DcEmpr), 7, 2).ToCharArray
       If Not AddDcCode1 Is Nothing Then
        .AddDcCode1 = QSSHPNET.VBStrToHPStr(AddDcCode1.PadRight(1), 1).ToCharArray
       Else
        .AddDcCode1 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
       End If
       .AddDcEmpe1 = QSSHPNET.VarToQDBISignedNum((AddDcEmpe1), 7, 2).ToCharArray
       .AddDcEmpr1 = QSSHPNET.VarToQDBISignedNum((AddDcEmpr1), 7, 2).ToCharArray
       If Not AddDcCode2 Is Nothing Then
        .AddDcCode2 = QSSHPNET.VBStrToHPStr(AddDcCode2.PadRight(1), 1).ToCharArray
       Else
        .AddDcCode2 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
       End If
       .AddDcEmpe2 = QSSHPNET.VarToQDBISignedNum((AddDcEmpe2), 7, 2).ToCharArray
       .AddDcEmpr2 = QSSHPNET.VarToQDBISignedNum((AddDcEmpr2), 7, 2).ToCharArray
       If Not AddDcCode3 Is Nothing Then
        .AddDcCode3 = QSSHPNET.VBStrToHPStr(AddDcCode3.PadRight(1), 1).ToCharArray
       Else
        .AddDcCode3 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
       End If
       .AddDcEmpe3 = QSSHPNET.VarToQDBISignedNum((AddDcEmpe3), 7, 2).ToCharArray
       .AddDcEmpr3 = QSSHPNET.VarToQDBISignedNum((AddDcEmpr3), 7, 2).ToCharArray
       .SickPay = QSSHPNET.VarToQDBISignedNum((SickPay), 7, 2).ToCharArray
       .Ret1Ts = QSSHPNET.VarToQDBISignedNum((Ret1Ts), 7, 2).ToCharArray
       .Ret2Ts = QSSHPNET.VarToQDBISignedNum((Ret2Ts), 7, 2).ToCharArray
       .Ret3Ts = QSSHPNET.VarToQDBISignedNum((Ret3Ts), 7, 2).ToCharArray
       .Section125 = QSSHPNET.VarToQDBISignedNum((Section125), 7, 2).ToCharArray
       .OtherNtx = QSSHPNET.VarToQDBISignedNum((OtherNtx), 7, 2).ToCharArray
       .UncollOasdi = QSSHPNET.VarToQDBISignedNum((UncollOasdi), 7, 2).ToCharArray
       .UncollMedi = QSSHPNET.VarToQDBISignedNum((UncollMedi), 7, 2).ToCharArray
       If Not CityCode1 Is Nothing Then
        .CityCode1 = QSSHPNET.VBStrToHPStr(CityCode1.PadRight(2), 2).ToCharArray
       Else
        .CityCode1 = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
       End If
       If Not CityCode2 Is Nothing Then
        .CityCode2 = QSSHPNET.VBStrToHPStr(CityCode2.PadRight(2), 2).ToCharArray
       Else
        .CityCode2 = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
       End If
       .CityGross1 = QSSHPNET.VarToQDBISignedNum((CityGross1), 7, 2).ToCharArray
       .CityTax1 = QSSHPNET.VarToQDBISignedNum((CityTax1), 7, 2).ToCharArray
       .CityGross2 = QSSHPNET.VarToQDBISignedNum((CityGross2), 7, 2).ToCharArray
       .CityTax2 = QSSHPNET.VarToQDBISignedNum((CityTax2), 7, 2).ToCharArray
       .FitAddbackGross = QSSHPNET.VarToQDBISignedNum((FitAddbackGross), 7, 2).ToCharArray
       .EmployerHsa = QSSHPNET.VarToQDBISignedNum((EmployerHsa), 7, 2).ToCharArray
       .SitAddbackGross = QSSHPNET.VarToQDBISignedNum((SitAddbackGross), 7, 2).ToCharArray
       .Roth401k = QSSHPNET.VarToQDBISignedNum((Roth401k), 7, 2).ToCharArray
       .Roth403b = QSSHPNET.VarToQDBISignedNum((Roth403b), 7, 2).ToCharArray
       .EmployerMsa = QSSHPNET.VarToQDBISignedNum((EmployerMsa), 7, 2).ToCharArray
       .Seber = QSSHPNET.VarToQDBISignedNum((Seber), 7, 2).ToCharArray
       .AdoptionBen = QSSHPNET.VarToQDBISignedNum((AdoptionBen), 7, 2).ToCharArray
       ' The same ten-element requirement on RfuAmt applies here as in the QDBI branch.
       .RfuAmt_1 = QSSHPNET.VarToQDBISignedNum((RfuAmt(0)), 7, 2).ToCharArray
       .RfuAmt_2 = QSSHPNET.VarToQDBISignedNum((RfuAmt(1)), 7, 2).ToCharArray
       .RfuAmt_3 = QSSHPNET.VarToQDBISignedNum((RfuAmt(2)), 7, 2).ToCharArray
       .RfuAmt_4 = QSSHPNET.VarToQDBISignedNum((RfuAmt(3)), 7, 2).ToCharArray
       .RfuAmt_5 = QSSHPNET.VarToQDBISignedNum((RfuAmt(4)), 7, 2).ToCharArray
       .RfuAmt_6 = QSSHPNET.VarToQDBISignedNum((RfuAmt(5)), 7, 2).ToCharArray
       .RfuAmt_7 = QSSHPNET.VarToQDBISignedNum((RfuAmt(6)), 7, 2).ToCharArray
       .RfuAmt_8 = QSSHPNET.VarToQDBISignedNum((RfuAmt(7)), 7, 2).ToCharArray
       .RfuAmt_9 = QSSHPNET.VarToQDBISignedNum((RfuAmt(8)), 7, 2).ToCharArray
       .RfuAmt_10 = QSSHPNET.VarToQDBISignedNum((RfuAmt(9)), 7, 2).ToCharArray
       If Not Rfu Is Nothing Then
        ' Rfu is padded and passed at 180 characters, one more than the QDBI branch's 179, which
        ' offsets ControlDi being one character shorter in this layout.
        .Rfu = QSSHPNET.VBStrToHPStr(Rfu.PadRight(180), 180).ToCharArray
       Else
        .Rfu = QSSHPNET.VBStrToHPStr(Space(180), 180).ToCharArray
       End If
       ' Returns the text produced by sHPInt's own AsString after all the fields above have been
       ' set.
       AsString = sHPInt.AsString()
      End With
     Catch Ex As Exception
      ' Uses the same report-then-rethrow handling as the QDBI branch with identical text, so the
      ' message does not show which layout was being built when the error occurred.
      MsgBox("Error in public AsString.  Class>PERPAY and structure>W2REC10.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString)
      Throw New System.ApplicationException("Error in public AsString.  Class>PERPAY and structure>W2REC10.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString)
     End Try

   End Select
  End Function

 End Structure


End Class
