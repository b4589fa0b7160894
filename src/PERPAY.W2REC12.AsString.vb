' Turns one W2REC12 record into a fixed-width string in one of two layouts, chosen by the format
' name the caller gives AsString. Each field is normalized first. A text field that is Nothing
' becomes blanks of its width, and any other text field is right-padded; both then go through
' VBStrToHPStr. Amounts go through VarToQDBISignedNum, and the SSN, reference number and change
' date go through the HP unsigned-number helpers. The converted values are written into one of two
' buffers, sQDBIInt or sHPInt, and that buffer's own AsString gives the result. The two branches
' repeat the same field sequence and differ in only a few fields, so a field added or resized must
' be changed in both.
Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetBase.QSSHPNET

Partial Public Class PERPAY
  Partial Public Structure W2REC12
    Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

    ''' <summary>
    ''' Implements IMasterfileRetriever.AsString, so callers that hold only the interface reach this
    ''' layout code. Only the exact name "QDBI", after case and outer spaces are removed, selects
    ''' the first layout. Every other value falls to the HP-style branch, including an empty string
    ''' or a misspelled name, and no error is raised.
    ''' </summary>
    Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
Dim sFormatStringUC As String
Dim sRet As String

      ' UCase and then Trim remove differences of case and padding, so " qdbi " and "Qdbi" both
      ' become "QDBI" and match below.
      sFormatStringUC = Trim(UCase(DataFormatString))
      If sFormatStringUC = "QDBI" Then
        Try
          ' Every assignment in this block writes into sQDBIInt through the With. The buffer
          ' therefore still holds this call's values after it returns, and each field set here is
          ' overwritten on the next QDBI call.
          With sQDBIInt
            If DiNo Is Nothing Then
              ' In the QDBI layout DiNo is three wide and is built with InflateString, passing "0"
              ' and False, instead of VBStrToHPStr. The HP branch writes it two wide with
              ' VBStrToHPStr. A missing DiNo is handed over as three spaces, so InflateString
              ' decides what blanks become.
              .DiNo = InflateString(Space(3), 3, "0", False)
            Else
              .DiNo = InflateString(DiNo.PadRight(3), 3, "0", False)
            End If
            ' The SSN goes through the HP unsigned converter with arguments 9 and 0 in both
            ' layouts. There is no Nothing check here, so an empty or missing SSN is handled by
            ' VarToHPUnsignedNum; under Option Strict Off the value reaches it without a
            ' compile-time type check.
            .Ssn = VarToHPUnsignedNum(Ssn, 9, 0)
            If EmpType Is Nothing Then
              ' Every text field follows this pattern: Nothing becomes Space(n), and any other
              ' value is PadRight(n), so the converter never gets fewer than n characters. For
              ' EmpType, Nothing and "" both arrive as a single space. PadRight never shortens a
              ' string, so a value longer than n is passed whole, and VBStrToHPStr decides how it
              ' fits width n.
              .EmpType = VBStrToHPStr(Space(1), 1)
            Else
              .EmpType = VBStrToHPStr(EmpType.PadRight(1), 1)
            End If
            ' ExtrefNo, like Ssn, is an unsigned number, converted with arguments 6 and 0 and
            ' without a Nothing check, the same way in both layouts.
            .ExtrefNo = VarToHPUnsignedNum(ExtrefNo, 6, 0)
            If TaxYear Is Nothing Then
              .TaxYear = VBStrToHPStr(Space(4), 4)
            Else
              .TaxYear = VBStrToHPStr(TaxYear.PadRight(4), 4)
            End If
            ' DateChanged has no Nothing branch. VBDateToHPUnsignedNum alone converts it to an
            ' unsigned number, including an unset date.
            .DateChanged = VBDateToHPUnsignedNum(DateChanged)
            If LastName Is Nothing Then
              .LastName = VBStrToHPStr(Space(20), 20)
            Else
              ' Example: LastName "Smith" is padded with 15 spaces to 20 characters before
              ' conversion. A Nothing LastName becomes 20 spaces, so both cases give the converter
              ' a 20-character value.
              .LastName = VBStrToHPStr(LastName.PadRight(20), 20)
            End If
            If FirstName Is Nothing Then
              .FirstName = VBStrToHPStr(Space(12), 12)
            Else
              .FirstName = VBStrToHPStr(FirstName.PadRight(12), 12)
            End If
            If Mi Is Nothing Then
              .Mi = VBStrToHPStr(Space(2), 2)
            Else
              .Mi = VBStrToHPStr(Mi.PadRight(2), 2)
            End If
            If Suffix Is Nothing Then
              .Suffix = VBStrToHPStr(Space(4), 4)
            Else
              .Suffix = VBStrToHPStr(Suffix.PadRight(4), 4)
            End If
            ' Example: Street "12 Main St" (10 characters) gains 20 trailing spaces to reach 30,
            ' while a 35-character street is passed at full length for VBStrToHPStr to fit into
            ' 30.
            If Street Is Nothing Then
              .Street = VBStrToHPStr(Space(30), 30)
            Else
              .Street = VBStrToHPStr(Street.PadRight(30), 30)
            End If
            If City Is Nothing Then
              .City = VBStrToHPStr(Space(18), 18)
            Else
              .City = VBStrToHPStr(City.PadRight(18), 18)
            End If
            If State Is Nothing Then
              .State = VBStrToHPStr(Space(2), 2)
            Else
              .State = VBStrToHPStr(State.PadRight(2), 2)
            End If
            ' The ZIP is kept as three text fields of 5, 1 and 4 characters. For "89501" with no
            ' extension, a Nothing or empty ZipDash and ZipExt arrive as 1 and 4 blanks, and no
            ' dash is added here.
            If ZipCode Is Nothing Then
              .ZipCode = VBStrToHPStr(Space(5), 5)
            Else
              .ZipCode = VBStrToHPStr(ZipCode.PadRight(5), 5)
            End If
            If ZipDash Is Nothing Then
              .ZipDash = VBStrToHPStr(Space(1), 1)
            Else
              .ZipDash = VBStrToHPStr(ZipDash.PadRight(1), 1)
            End If
            If ZipExt Is Nothing Then
              .ZipExt = VBStrToHPStr(Space(4), 4)
            Else
              .ZipExt = VBStrToHPStr(ZipExt.PadRight(4), 4)
            End If
            If PcNo Is Nothing Then
              .PcNo = VBStrToHPStr(Space(2), 2)
            Else
              .PcNo = VBStrToHPStr(PcNo.PadRight(2), 2)
            End If
            If RetSystem Is Nothing Then
              .RetSystem = VBStrToHPStr(Space(2), 2)
            Else
              .RetSystem = VBStrToHPStr(RetSystem.PadRight(2), 2)
            End If
            If PayLoc Is Nothing Then
              .PayLoc = VBStrToHPStr(Space(4), 4)
            Else
              .PayLoc = VBStrToHPStr(PayLoc.PadRight(4), 4)
            End If
            If PayLoc2 Is Nothing Then
              .PayLoc2 = VBStrToHPStr(Space(4), 4)
            Else
              .PayLoc2 = VBStrToHPStr(PayLoc2.PadRight(4), 4)
            End If
            If BirthYear Is Nothing Then
              .BirthYear = VBStrToHPStr(Space(4), 4)
            Else
              .BirthYear = VBStrToHPStr(BirthYear.PadRight(4), 4)
            End If
            If ExemSit Is Nothing Then
              .ExemSit = VBStrToHPStr(Space(2), 2)
            Else
              .ExemSit = VBStrToHPStr(ExemSit.PadRight(2), 2)
            End If
            If EmpInfoRfu Is Nothing Then
              ' The 36-wide reserved employee-info text is carried through like any other field,
              ' so whatever a caller puts there is written out rather than blanked.
              .EmpInfoRfu = VBStrToHPStr(Space(36), 36)
            Else
              .EmpInfoRfu = VBStrToHPStr(EmpInfoRfu.PadRight(36), 36)
            End If
            If ControlDi Is Nothing Then
              ' ControlDi gets the same handling as DiNo: three wide through InflateString in this
              ' layout, two wide through VBStrToHPStr in the HP branch.
              .ControlDi = InflateString(Space(3), 3, "0", False)
            Else
              .ControlDi = InflateString(ControlDi.PadRight(3), 3, "0", False)
            End If
            If ControlSeq Is Nothing Then
              .ControlSeq = VBStrToHPStr(Space(5), 5)
            Else
              .ControlSeq = VBStrToHPStr(ControlSeq.PadRight(5), 5)
            End If
            If StateCode Is Nothing Then
              .StateCode = VBStrToHPStr(Space(2), 2)
            Else
              .StateCode = VBStrToHPStr(StateCode.PadRight(2), 2)
            End If
            ' The one-character flags from here through SuppressW2Print are copied as text with
            ' only padding applied. No flag value is checked against a set of allowed codes, so
            ' any string a caller stores is passed on.
            If HandEnteredFlag Is Nothing Then
              .HandEnteredFlag = VBStrToHPStr(Space(1), 1)
            Else
              .HandEnteredFlag = VBStrToHPStr(HandEnteredFlag.PadRight(1), 1)
            End If
            If RetFlag Is Nothing Then
              .RetFlag = VBStrToHPStr(Space(1), 1)
            Else
              .RetFlag = VBStrToHPStr(RetFlag.PadRight(1), 1)
            End If
            If SsnFlag Is Nothing Then
              .SsnFlag = VBStrToHPStr(Space(1), 1)
            Else
              .SsnFlag = VBStrToHPStr(SsnFlag.PadRight(1), 1)
            End If
            If W23pSlFlag Is Nothing Then
              .W23pSlFlag = VBStrToHPStr(Space(1), 1)
            Else
              .W23pSlFlag = VBStrToHPStr(W23pSlFlag.PadRight(1), 1)
            End If
            If RetplanFlag Is Nothing Then
              .RetplanFlag = VBStrToHPStr(Space(1), 1)
            Else
              .RetplanFlag = VBStrToHPStr(RetplanFlag.PadRight(1), 1)
            End If
            If StatEmployee Is Nothing Then
              .StatEmployee = VBStrToHPStr(Space(1), 1)
            Else
              .StatEmployee = VBStrToHPStr(StatEmployee.PadRight(1), 1)
            End If
            If RecordSource Is Nothing Then
              .RecordSource = VBStrToHPStr(Space(1), 1)
            Else
              .RecordSource = VBStrToHPStr(RecordSource.PadRight(1), 1)
            End If
            If StateGrossIsValid Is Nothing Then
              .StateGrossIsValid = VBStrToHPStr(Space(1), 1)
            Else
              .StateGrossIsValid = VBStrToHPStr(StateGrossIsValid.PadRight(1), 1)
            End If
            If SuffixIsValid Is Nothing Then
              .SuffixIsValid = VBStrToHPStr(Space(1), 1)
            Else
              .SuffixIsValid = VBStrToHPStr(SuffixIsValid.PadRight(1), 1)
            End If
            If SuppressW2Print Is Nothing Then
              .SuppressW2Print = VBStrToHPStr(Space(1), 1)
            Else
              .SuppressW2Print = VBStrToHPStr(SuppressW2Print.PadRight(1), 1)
            End If
            If FlagRfu Is Nothing Then
              ' FlagRfu is a 10-wide reserved text area, padded and converted like the named
              ' flags.
              .FlagRfu = VBStrToHPStr(Space(10), 10)
            Else
              .FlagRfu = VBStrToHPStr(FlagRfu.PadRight(10), 10)
            End If
            ' Every money amount in both layouts uses VarToQDBISignedNum with the same arguments 7
            ' and 2, even in the HP branch, so amounts are encoded the same way whichever format
            ' is asked for. If one amount's arguments change here, its matching line in the HP
            ' branch must change too, or the layouts will diverge.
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
            If LocalCode1 Is Nothing Then
              .LocalCode1 = VBStrToHPStr(Space(2), 2)
            Else
              .LocalCode1 = VBStrToHPStr(LocalCode1.PadRight(2), 2)
            End If
            If LocalCode2 Is Nothing Then
              .LocalCode2 = VBStrToHPStr(Space(2), 2)
            Else
              .LocalCode2 = VBStrToHPStr(LocalCode2.PadRight(2), 2)
            End If
            If DcCode Is Nothing Then
              .DcCode = VBStrToHPStr(Space(1), 1)
            Else
              .DcCode = VBStrToHPStr(DcCode.PadRight(1), 1)
            End If
            ' The DcCode and AddDcCode fields are each followed by their employee and employer
            ' amounts. Codes and amounts are converted separately, so a blank code does not zero
            ' or skip the amounts that follow it.
            .DcEmpe = VarToQDBISignedNum(DcEmpe, 7, 2)
            .DcEmpr = VarToQDBISignedNum(DcEmpr, 7, 2)
            If AddDcCode1 Is Nothing Then
              .AddDcCode1 = VBStrToHPStr(Space(1), 1)
            Else
              .AddDcCode1 = VBStrToHPStr(AddDcCode1.PadRight(1), 1)
            End If
            .AddDcEmpe1 = VarToQDBISignedNum(AddDcEmpe1, 7, 2)
            .AddDcEmpr1 = VarToQDBISignedNum(AddDcEmpr1, 7, 2)
            If AddDcCode2 Is Nothing Then
              .AddDcCode2 = VBStrToHPStr(Space(1), 1)
            Else
              .AddDcCode2 = VBStrToHPStr(AddDcCode2.PadRight(1), 1)
            End If
            .AddDcEmpe2 = VarToQDBISignedNum(AddDcEmpe2, 7, 2)
            .AddDcEmpr2 = VarToQDBISignedNum(AddDcEmpr2, 7, 2)
            If AddDcCode3 Is Nothing Then
              .AddDcCode3 = VBStrToHPStr(Space(1), 1)
            Else
              .AddDcCode3 = VBStrToHPStr(AddDcCode3.PadRight(1), 1)
            End If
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
            ' CityCode1 and CityCode2 are two-character codes. They are converted apart from the
            ' CityGross and CityTax amounts written just after them.
            If CityCode1 Is Nothing Then
              .CityCode1 = VBStrToHPStr(Space(2), 2)
            Else
              .CityCode1 = VBStrToHPStr(CityCode1.PadRight(2), 2)
            End If
            If CityCode2 Is Nothing Then
              .CityCode2 = VBStrToHPStr(Space(2), 2)
            Else
              .CityCode2 = VBStrToHPStr(CityCode2.PadRight(2), 2)
            End If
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
            ' RfuAmt is read at indexes 0 to 5 into six separate fields. It must therefore be an
            ' array, not Nothing, with at least six elements; otherwise the indexing throws and
            ' the Catch below reports it. Elements past index 5 are ignored.
            .RfuAmt_1 = VarToQDBISignedNum(RfuAmt(0), 7, 2)
            .RfuAmt_2 = VarToQDBISignedNum(RfuAmt(1), 7, 2)
            .RfuAmt_3 = VarToQDBISignedNum(RfuAmt(2), 7, 2)
            .RfuAmt_4 = VarToQDBISignedNum(RfuAmt(3), 7, 2)
            .RfuAmt_5 = VarToQDBISignedNum(RfuAmt(4), 7, 2)
            .RfuAmt_6 = VarToQDBISignedNum(RfuAmt(5), 7, 2)
            If Rfu Is Nothing Then
              ' The reserved tail is given width 179 here, against 180 in the HP branch. The width
              ' arguments of the fields that differ add up to 185 in each layout: 3 + 3 + 179 for
              ' DiNo, ControlDi and Rfu here, and 2 + 1 + 2 + 180 for DiNo, Filler, ControlDi and
              ' Rfu in the HP branch.
              .Rfu = VBStrToHPStr(Space(36), 179)
            Else
              .Rfu = VBStrToHPStr(Rfu.PadRight(36), 179)
            End If
            ' The filled buffer renders itself. sRet is set only when every conversion above
            ' succeeded, because any exception jumps straight to the Catch.
            sRet = sQDBIInt.AsString()
          End With
        Catch ex As System.Exception
          ' The message names the method, class and structure and adds the original message and
          ' stack trace. MsgBox blocks until the user dismisses it, so the rethrow below happens
          ' only after the box is closed.
          MsgBox("Error in public " & _
                 "AsString" & ".  Class>PERPAY and structure>W2REC12.  " & _
                 "message>" & ex.Message.ToString & _
                 "<stacktrace>" & ex.StackTrace.ToString)
          ' Rethrowing as ApplicationException with the same text gives callers one exception type
          ' for every failure in this branch. The original exception is not attached as
          ' InnerException, so its type survives only in the message text.
          Throw New System.ApplicationException("Error in public " & _
                 "AsString" & ".  Class>PERPAY and structure>W2REC12.  " & _
                 "message>" & ex.Message.ToString & _
                 "<stacktrace>" & ex.StackTrace.ToString)
        End Try
      Else
        Try
          ' The HP branch fills sHPInt in the same field sequence. It differs from the QDBI branch
          ' in DiNo, the extra Filler digit, ControlDi and the reserved-tail width; every other
          ' field uses the same widths and converters.
          With sHPInt
            If DiNo Is Nothing Then
              ' Here DiNo is two wide through VBStrToHPStr, so a three-character DiNo such as
              ' "123" is passed whole with width 2, and the converter decides how it fits.
              .DiNo = VBStrToHPStr(Space(2), 2)
            Else
              .DiNo = VBStrToHPStr(DiNo.PadRight(2), 2)
            End If
            ' Filler appears only in this layout. It is converted as an unsigned number with
            ' arguments 1 and 0, and there is no Nothing check before the call.
            .Filler = VarToHPUnsignedNum(Filler, 1, 0)
            .Ssn = VarToHPUnsignedNum(Ssn, 9, 0)
            If EmpType Is Nothing Then
              .EmpType = VBStrToHPStr(Space(1), 1)
            Else
              .EmpType = VBStrToHPStr(EmpType.PadRight(1), 1)
            End If
            .ExtrefNo = VarToHPUnsignedNum(ExtrefNo, 6, 0)
            If TaxYear Is Nothing Then
              .TaxYear = VBStrToHPStr(Space(4), 4)
            Else
              .TaxYear = VBStrToHPStr(TaxYear.PadRight(4), 4)
            End If
            .DateChanged = VBDateToHPUnsignedNum(DateChanged)
            If LastName Is Nothing Then
              .LastName = VBStrToHPStr(Space(20), 20)
            Else
              .LastName = VBStrToHPStr(LastName.PadRight(20), 20)
            End If
            If FirstName Is Nothing Then
              .FirstName = VBStrToHPStr(Space(12), 12)
            Else
              .FirstName = VBStrToHPStr(FirstName.PadRight(12), 12)
            End If
            If Mi Is Nothing Then
              .Mi = VBStrToHPStr(Space(2), 2)
            Else
              .Mi = VBStrToHPStr(Mi.PadRight(2), 2)
            End If
            If Suffix Is Nothing Then
              .Suffix = VBStrToHPStr(Space(4), 4)
            Else
              .Suffix = VBStrToHPStr(Suffix.PadRight(4), 4)
            End If
            If Street Is Nothing Then
              .Street = VBStrToHPStr(Space(30), 30)
            Else
              .Street = VBStrToHPStr(Street.PadRight(30), 30)
            End If
            If City Is Nothing Then
              .City = VBStrToHPStr(Space(18), 18)
            Else
              .City = VBStrToHPStr(City.PadRight(18), 18)
            End If
            If State Is Nothing Then
              .State = VBStrToHPStr(Space(2), 2)
            Else
              .State = VBStrToHPStr(State.PadRight(2), 2)
            End If
            If ZipCode Is Nothing Then
              .ZipCode = VBStrToHPStr(Space(5), 5)
            Else
              .ZipCode = VBStrToHPStr(ZipCode.PadRight(5), 5)
            End If
            If ZipDash Is Nothing Then
              .ZipDash = VBStrToHPStr(Space(1), 1)
            Else
              .ZipDash = VBStrToHPStr(ZipDash.PadRight(1), 1)
            End If
            If ZipExt Is Nothing Then
              .ZipExt = VBStrToHPStr(Space(4), 4)
            Else
              .ZipExt = VBStrToHPStr(ZipExt.PadRight(4), 4)
            End If
            If PcNo Is Nothing Then
              .PcNo = VBStrToHPStr(Space(2), 2)
            Else
              .PcNo = VBStrToHPStr(PcNo.PadRight(2), 2)
            End If
            If RetSystem Is Nothing Then
              .RetSystem = VBStrToHPStr(Space(2), 2)
            Else
              .RetSystem = VBStrToHPStr(RetSystem.PadRight(2), 2)
            End If
            If PayLoc Is Nothing Then
              .PayLoc = VBStrToHPStr(Space(4), 4)
            Else
              .PayLoc = VBStrToHPStr(PayLoc.PadRight(4), 4)
            End If
            If PayLoc2 Is Nothing Then
              .PayLoc2 = VBStrToHPStr(Space(4), 4)
            Else
              .PayLoc2 = VBStrToHPStr(PayLoc2.PadRight(4), 4)
            End If
            If BirthYear Is Nothing Then
              .BirthYear = VBStrToHPStr(Space(4), 4)
            Else
              .BirthYear = VBStrToHPStr(BirthYear.PadRight(4), 4)
            End If
            If ExemSit Is Nothing Then
              .ExemSit = VBStrToHPStr(Space(2), 2)
            Else
              .ExemSit = VBStrToHPStr(ExemSit.PadRight(2), 2)
            End If
            If EmpInfoRfu Is Nothing Then
              .EmpInfoRfu = VBStrToHPStr(Space(36), 36)
            Else
              .EmpInfoRfu = VBStrToHPStr(EmpInfoRfu.PadRight(36), 36)
            End If
            If ControlDi Is Nothing Then
              ' ControlDi is two wide here and goes through VBStrToHPStr, with blanks supplied
              ' when it is Nothing.
              .ControlDi = VBStrToHPStr(Space(2), 2)
            Else
              .ControlDi = VBStrToHPStr(ControlDi.PadRight(2), 2)
            End If
            If ControlSeq Is Nothing Then
              .ControlSeq = VBStrToHPStr(Space(5), 5)
            Else
              .ControlSeq = VBStrToHPStr(ControlSeq.PadRight(5), 5)
            End If
            If StateCode Is Nothing Then
              .StateCode = VBStrToHPStr(Space(2), 2)
            Else
              .StateCode = VBStrToHPStr(StateCode.PadRight(2), 2)
            End If
            If HandEnteredFlag Is Nothing Then
              .HandEnteredFlag = VBStrToHPStr(Space(1), 1)
            Else
              .HandEnteredFlag = VBStrToHPStr(HandEnteredFlag.PadRight(1), 1)
            End If
            If RetFlag Is Nothing Then
              .RetFlag = VBStrToHPStr(Space(1), 1)
            Else
              .RetFlag = VBStrToHPStr(RetFlag.PadRight(1), 1)
            End If
            If SsnFlag Is Nothing Then
              .SsnFlag = VBStrToHPStr(Space(1), 1)
            Else
              .SsnFlag = VBStrToHPStr(SsnFlag.PadRight(1), 1)
            End If
            If W23pSlFlag Is Nothing Then
              .W23pSlFlag = VBStrToHPStr(Space(1), 1)
            Else
              .W23pSlFlag = VBStrToHPStr(W23pSlFlag.PadRight(1), 1)
            End If
            If RetplanFlag Is Nothing Then
              .RetplanFlag = VBStrToHPStr(Space(1), 1)
            Else
              .RetplanFlag = VBStrToHPStr(RetplanFlag.PadRight(1), 1)
            End If
            If StatEmployee Is Nothing Then
              .StatEmployee = VBStrToHPStr(Space(1), 1)
            Else
              .StatEmployee = VBStrToHPStr(StatEmployee.PadRight(1), 1)
            End If
            If RecordSource Is Nothing Then
              .RecordSource = VBStrToHPStr(Space(1), 1)
            Else
              .RecordSource = VBStrToHPStr(RecordSource.PadRight(1), 1)
            End If
            If StateGrossIsValid Is Nothing Then
              .StateGrossIsValid = VBStrToHPStr(Space(1), 1)
            Else
              .StateGrossIsValid = VBStrToHPStr(StateGrossIsValid.PadRight(1), 1)
            End If
            If SuffixIsValid Is Nothing Then
              .SuffixIsValid = VBStrToHPStr(Space(1), 1)
            Else
              .SuffixIsValid = VBStrToHPStr(SuffixIsValid.PadRight(1), 1)
            End If
            If SuppressW2Print Is Nothing Then
              .SuppressW2Print = VBStrToHPStr(Space(1), 1)
            Else
              .SuppressW2Print = VBStrToHPStr(SuppressW2Print.PadRight(1), 1)
            End If
            If FlagRfu Is Nothing Then
              .FlagRfu = VBStrToHPStr(Space(10), 10)
            Else
              .FlagRfu = VBStrToHPStr(FlagRfu.PadRight(10), 10)
            End If
            ' Although this is the HP branch, amounts still use VarToQDBISignedNum with 7 and 2,
            ' line for line like the QDBI branch. Switching converters here alone would make the
            ' two layouts disagree on how amounts are encoded.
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
            If LocalCode1 Is Nothing Then
              .LocalCode1 = VBStrToHPStr(Space(2), 2)
            Else
              .LocalCode1 = VBStrToHPStr(LocalCode1.PadRight(2), 2)
            End If
            If LocalCode2 Is Nothing Then
              .LocalCode2 = VBStrToHPStr(Space(2), 2)
            Else
              .LocalCode2 = VBStrToHPStr(LocalCode2.PadRight(2), 2)
            End If
            If DcCode Is Nothing Then
              .DcCode = VBStrToHPStr(Space(1), 1)
            Else
              .DcCode = VBStrToHPStr(DcCode.PadRight(1), 1)
            End If
            .DcEmpe = VarToQDBISignedNum(DcEmpe, 7, 2)
            .DcEmpr = VarToQDBISignedNum(DcEmpr, 7, 2)
            If AddDcCode1 Is Nothing Then
              .AddDcCode1 = VBStrToHPStr(Space(1), 1)
            Else
              .AddDcCode1 = VBStrToHPStr(AddDcCode1.PadRight(1), 1)
            End If
            .AddDcEmpe1 = VarToQDBISignedNum(AddDcEmpe1, 7, 2)
            .AddDcEmpr1 = VarToQDBISignedNum(AddDcEmpr1, 7, 2)
            If AddDcCode2 Is Nothing Then
              .AddDcCode2 = VBStrToHPStr(Space(1), 1)
            Else
              .AddDcCode2 = VBStrToHPStr(AddDcCode2.PadRight(1), 1)
            End If
            .AddDcEmpe2 = VarToQDBISignedNum(AddDcEmpe2, 7, 2)
            .AddDcEmpr2 = VarToQDBISignedNum(AddDcEmpr2, 7, 2)
            If AddDcCode3 Is Nothing Then
              .AddDcCode3 = VBStrToHPStr(Space(1), 1)
            Else
              .AddDcCode3 = VBStrToHPStr(AddDcCode3.PadRight(1), 1)
            End If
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
            If CityCode1 Is Nothing Then
              .CityCode1 = VBStrToHPStr(Space(2), 2)
            Else
              .CityCode1 = VBStrToHPStr(CityCode1.PadRight(2), 2)
            End If
            If CityCode2 Is Nothing Then
              .CityCode2 = VBStrToHPStr(Space(2), 2)
            Else
              .CityCode2 = VBStrToHPStr(CityCode2.PadRight(2), 2)
            End If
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
            ' The six-element requirement on RfuAmt holds for this layout as well, since the same
            ' indexes 0 to 5 are read.
            .RfuAmt_1 = VarToQDBISignedNum(RfuAmt(0), 7, 2)
            .RfuAmt_2 = VarToQDBISignedNum(RfuAmt(1), 7, 2)
            .RfuAmt_3 = VarToQDBISignedNum(RfuAmt(2), 7, 2)
            .RfuAmt_4 = VarToQDBISignedNum(RfuAmt(3), 7, 2)
            .RfuAmt_5 = VarToQDBISignedNum(RfuAmt(4), 7, 2)
            .RfuAmt_6 = VarToQDBISignedNum(RfuAmt(5), 7, 2)
            If Rfu Is Nothing Then
              ' Both the padding and the width are 180 here, so a Nothing or empty Rfu gives 180
              ' blanks, and a longer value is passed at full length.
              .Rfu = VBStrToHPStr(Space(180), 180)
            Else
              .Rfu = VBStrToHPStr(Rfu.PadRight(180), 180)
            End If
            ' sHPInt renders the record, and like sQDBIInt it keeps these field values after the
            ' call returns.
            sRet = sHPInt.AsString()
          End With
        Catch ex As System.Exception
          ' The report and rethrow are the same as in the QDBI branch, so a failure looks
          ' identical to callers whichever format was requested.
          MsgBox("Error in public " & _
                 "AsString" & ".  Class>PERPAY and structure>W2REC12.  " & _
                 "message>" & ex.Message.ToString & _
                 "<stacktrace>" & ex.StackTrace.ToString)
          Throw New System.ApplicationException("Error in public " & _
                 "AsString" & ".  Class>PERPAY and structure>W2REC12.  " & _
                 "message>" & ex.Message.ToString & _
                 "<stacktrace>" & ex.StackTrace.ToString)
        End Try
      End If
      ' This line is reached only when the chosen branch finished without an exception. At this
      ' point sRet always holds the string rendered by that branch's buffer.
      Return sRet

    End Function

  End Structure

End Class
