Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetBase.QSSHPNET
Partial Public Class PERPAY

#Region "Structures"
#Region "W2REC11"
    Partial Public Structure W2REC11
        Implements IMasterfileRetriever
        ''' <summary>
        ''' Builds one fixed-width text record from this structure in one of two layouts. "QDBI"
        ''' selects the QDBI layout, and every other value falls through to the HP layout, so a
        ''' misspelled format name silently produces HP output instead of an error.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements IMasterfileRetriever.AsString
            ' Turns one W2REC11 record into a single fixed-width text line in one of two layouts,
            ' chosen by the format name the caller passes. Each field is normalized on the way:
            ' text fields that are Nothing become blanks of the field's width, other text is
            ' right-padded, and numbers and the change date go through the shared conversion
            ' helpers. The results are stored in the layout member for that format, sQDBIInt or
            ' sHPInt. Only after the last field is set does that member's own AsString build the
            ' text that is returned. Both layout members belong to this structure and are
            ' rewritten on each call for their format, and any exception along the way is shown in
            ' a message box and rethrown as an ApplicationException carrying the same text.
            Dim TmpStr As String
            ' The name is uppercased and trimmed before the match, so " qdbi " and "Qdbi" also
            ' pick the QDBI branch.
            Dim CompareFormat As String = Trim(UCase(DataFormatString))
            ' There are only two paths: an exact match on the normalized name, and everything
            ' else. "QDBI" and "qdbi" take the first path, while "HP", "QDB" and an empty string
            ' all reach Case Else. A third layout would need its own Case placed before Case Else,
            ' or it would be built as HP.
            Select Case CompareFormat
                ' The QDBI path fills sQDBIInt in the same field order as the HP path below. It
                ' differs in that DiNo and ControlDi are three wide through InflateString, there
                ' is no Filler, and Rfu is converted with its own arguments.
                Case "QDBI"
                    ' TmpStr is assigned only by the last statement inside the With. If any
                    ' earlier conversion throws, control reaches the Catch with TmpStr still
                    ' unset, and the Catch then throws, so this path never returns a partly built
                    ' record.
                    Try
                        ' The fields are written into the sQDBIInt member and then rendered from
                        ' it. Each call overwrites the fields assigned here before
                        ' sQDBIInt.AsString reads them.
                        With sQDBIInt
                            ' The Nothing test has to come before PadRight, because PadRight on
                            ' Nothing raises a NullReferenceException, which the Catch would turn
                            ' into an error for the whole record. Every optional text field below
                            ' is guarded the same way for the same reason.
                            If DiNo Is Nothing Then
                                ' For Nothing, three spaces go through InflateString with the same
                                ' width and fill arguments as a real value. Blank and supplied
                                ' DiNo values therefore take the same conversion path and differ
                                ' only in the text passed in.
                                .DiNo = InflateString(Space(3), 3, "0", False)
                            Else
                                ' In the QDBI layout DiNo is three wide and goes through
                                ' InflateString with "0" as the fill argument, not through
                                ' VBStrToHPStr. The HP branch writes the same value two wide as
                                ' plain text, so one DiNo value is encoded differently per layout.
                                .DiNo = InflateString(DiNo.PadRight(3), 3, "0", False)
                            End If
                            ' Ssn is written as a nine-digit unsigned number with no decimals, not
                            ' as text, so it gets no Nothing check like the string fields.
                            .Ssn = VarToHPUnsignedNum(Ssn, 9, 0)
                            If EmpType Is Nothing Then
                                .EmpType = VBStrToHPStr(Space(1), 1)
                            Else
                                ' An empty EmpType pads to a single space, which is the same text
                                ' the Nothing branch passes, so an empty string and Nothing end up
                                ' identical in the record. The same holds for every padded text
                                ' field in this method, because each Nothing branch uses Space
                                ' with the width that its PadRight uses.
                                .EmpType = VBStrToHPStr(EmpType.PadRight(1), 1)
                            End If
                            ' ExtrefNo is a six-digit unsigned number with no decimals.
                            .ExtrefNo = VarToHPUnsignedNum(ExtrefNo, 6, 0)
                            ' A short TaxYear such as "24" becomes "24" followed by two spaces. It
                            ' is left-aligned with the spaces on the right because it is handled
                            ' as text and not passed to a numeric helper.
                            If TaxYear Is Nothing Then
                                .TaxYear = VBStrToHPStr(Space(4), 4)
                            Else
                                ' TaxYear is kept as four characters of text, not as a number, so
                                ' a missing year becomes four spaces rather than zeros.
                                .TaxYear = VBStrToHPStr(TaxYear.PadRight(4), 4)
                            End If
                            ' DateChanged is the only field converted by the date helper, and it
                            ' has no Nothing branch.
                            .DateChanged = VBDateToHPUnsignedNum(DateChanged)
                            ' For example, "ABC" is padded to 20 characters, "ABC" followed by 17
                            ' spaces, before VBStrToHPStr receives it.
                            If LastName Is Nothing Then
                                .LastName = VBStrToHPStr(Space(20), 20)
                            Else
                                ' Every text field follows this pattern. Nothing becomes all
                                ' spaces of the field width, and a shorter value is right-padded
                                ' with spaces. PadRight never shortens, so a value longer than the
                                ' width is passed whole, and the width argument to VBStrToHPStr is
                                ' the only limit applied here.
                                .LastName = VBStrToHPStr(LastName.PadRight(20), 20)
                            End If
                            ' The four name fields are padded to 20, 12, 2 and 4 characters in
                            ' turn, which is 38 characters in all when no value is longer than its
                            ' width.
                            If FirstName Is Nothing Then
                                .FirstName = VBStrToHPStr(Space(12), 12)
                            Else
                                .FirstName = VBStrToHPStr(FirstName.PadRight(12), 12)
                            End If
                            ' Mi is two characters wide, so a single initial such as "Q" gets one
                            ' trailing space.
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
                            ' The address block pads Street, City, State and the three ZIP parts
                            ' to 30, 18, 2, 5, 1 and 4 characters, 60 characters in all.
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
                            ' PadRight keeps any leading zeros in ZipCode, since the ZIP is
                            ' handled as text here and is not converted to a number.
                            If ZipCode Is Nothing Then
                                .ZipCode = VBStrToHPStr(Space(5), 5)
                            Else
                                ' The ZIP is split into three fields: five-character code,
                                ' one-character dash, and four-character extension. Each is padded
                                ' separately, so a missing extension leaves five spaces after the
                                ' code.
                                .ZipCode = VBStrToHPStr(ZipCode.PadRight(5), 5)
                            End If
                            ' ZipDash is copied as stored. Nothing here adds a dash when ZipExt
                            ' has a value or removes it when ZipExt is blank, so the three ZIP
                            ' parts are set independently of one another.
                            If ZipDash Is Nothing Then
                                .ZipDash = VBStrToHPStr(Space(1), 1)
                            Else
                                .ZipDash = VBStrToHPStr(ZipDash.PadRight(1), 1)
                            End If
                            ' A ZipExt of "12" becomes "12" and two spaces, left-aligned like the
                            ' other text fields.
                            If ZipExt Is Nothing Then
                                .ZipExt = VBStrToHPStr(Space(4), 4)
                            Else
                                .ZipExt = VBStrToHPStr(ZipExt.PadRight(4), 4)
                            End If
                            ' PcNo and RetSystem are two characters each, and PayLoc and PayLoc2
                            ' are four each, all as left-aligned text.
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
                                ' BirthYear, like TaxYear, is four characters of text.
                                .BirthYear = VBStrToHPStr(BirthYear.PadRight(4), 4)
                            End If
                            ' ExemSit is two characters of text. It is copied as given and not
                            ' checked against any set of values.
                            If ExemSit Is Nothing Then
                                .ExemSit = VBStrToHPStr(Space(2), 2)
                            Else
                                .ExemSit = VBStrToHPStr(ExemSit.PadRight(2), 2)
                            End If
                            If EmpInfoRfu Is Nothing Then
                                ' Thirty-six characters of reserved employee-info space, blank
                                ' when Nothing.
                                .EmpInfoRfu = VBStrToHPStr(Space(36), 36)
                            Else
                                .EmpInfoRfu = VBStrToHPStr(EmpInfoRfu.PadRight(36), 36)
                            End If
                            ' ControlDi repeats DiNo's handling exactly, so the Nothing case also
                            ' sends three spaces through InflateString with the "0" fill argument.
                            If ControlDi Is Nothing Then
                                .ControlDi = InflateString(Space(3), 3, "0", False)
                            Else
                                ' ControlDi follows the same rule as DiNo. In QDBI it is three
                                ' wide through InflateString with "0", and in HP it is two wide
                                ' through VBStrToHPStr.
                                .ControlDi = InflateString(ControlDi.PadRight(3), 3, "0", False)
                            End If
                            ' ControlSeq is text, not a number, so "12" becomes "12" and three
                            ' spaces and does not gain leading zeros.
                            If ControlSeq Is Nothing Then
                                .ControlSeq = VBStrToHPStr(Space(5), 5)
                            Else
                                .ControlSeq = VBStrToHPStr(ControlSeq.PadRight(5), 5)
                            End If
                            ' StateCode is two characters of text, separate from the State field
                            ' in the address block. Each one is padded on its own, and neither is
                            ' derived from the other.
                            If StateCode Is Nothing Then
                                .StateCode = VBStrToHPStr(Space(2), 2)
                            Else
                                .StateCode = VBStrToHPStr(StateCode.PadRight(2), 2)
                            End If
                            ' Nine one-character flags run from HandEnteredFlag to SuffixIsValid,
                            ' and FlagRfu adds 11 more, so the flag area pads to 20 characters.
                            If HandEnteredFlag Is Nothing Then
                                .HandEnteredFlag = VBStrToHPStr(Space(1), 1)
                            Else
                                ' The flags here and below are each one character wide. A Nothing
                                ' flag becomes a single space, not a default letter.
                                .HandEnteredFlag = VBStrToHPStr(HandEnteredFlag.PadRight(1), 1)
                            End If
                            ' RetFlag and RetplanFlag are separate one-character fields, and
                            ' RetSystem above is a third, two-character one. Nothing here keeps
                            ' them consistent with each other.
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
                            ' SuffixIsValid is copied as given and is not compared with the Suffix
                            ' value written earlier.
                            If SuffixIsValid Is Nothing Then
                                .SuffixIsValid = VBStrToHPStr(Space(1), 1)
                            Else
                                .SuffixIsValid = VBStrToHPStr(SuffixIsValid.PadRight(1), 1)
                            End If
                            ' FlagRfu ends the text part of this block, and the money amounts
                            ' start right after it.
                            If FlagRfu Is Nothing Then
                                .FlagRfu = VBStrToHPStr(Space(11), 11)
                            Else
                                ' Eleven characters of reserved flag space after the
                                ' single-character flags.
                                .FlagRfu = VBStrToHPStr(FlagRfu.PadRight(11), 11)
                            End If
                            ' All money amounts use the same 7 and 2 arguments, so every amount
                            ' shares one numeric field shape. Changing the arguments for one
                            ' amount changes that field's width in a fixed-width record.
                            .FedGross = VarToQDBISignedNum(FedGross, 7, 2)
                            ' Amounts get no Nothing branch. Whatever FicaGross holds, including
                            ' an unset value, goes straight to VarToQDBISignedNum, which alone
                            ' decides how it is written or whether it throws.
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
                            ' StateGross is converted like any other amount, whatever
                            ' StateGrossIsValid holds. The flag and the amount are set
                            ' independently.
                            .StateGross = VarToQDBISignedNum(StateGross, 7, 2)
                            .RetAddBack = VarToQDBISignedNum(RetAddBack, 7, 2)
                            .DepCare = VarToQDBISignedNum(DepCare, 7, 2)
                            ' The local amounts come as two gross-and-tax pairs, and LocalCode1
                            ' and LocalCode2 follow them. Pair 1 and code 1 are linked only by
                            ' their numbering.
                            .LocalGross1 = VarToQDBISignedNum(LocalGross1, 7, 2)
                            .LocalTax1 = VarToQDBISignedNum(LocalTax1, 7, 2)
                            .LocalGross2 = VarToQDBISignedNum(LocalGross2, 7, 2)
                            .LocalTax2 = VarToQDBISignedNum(LocalTax2, 7, 2)
                            If LocalCode1 Is Nothing Then
                                .LocalCode1 = VBStrToHPStr(Space(2), 2)
                            Else
                                ' The local codes are two-character text fields, kept apart from
                                ' the LocalGross and LocalTax amounts above.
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
                                ' DcCode is one character and goes with the DcEmpe and DcEmpr
                                ' amounts that follow. The three AddDc groups below repeat the
                                ' same code-plus-two-amounts shape.
                                .DcCode = VBStrToHPStr(DcCode.PadRight(1), 1)
                            End If
                            .DcEmpe = VarToQDBISignedNum(DcEmpe, 7, 2)
                            .DcEmpr = VarToQDBISignedNum(DcEmpr, 7, 2)
                            ' Counting DcCode, there are four code-plus-two-amount groups, which
                            ' gives 4 one-character codes and 8 amounts.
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
                            ' SickPay through UncollMedi are eight amounts with no code field of
                            ' their own.
                            .SickPay = VarToQDBISignedNum(SickPay, 7, 2)
                            .Ret1Ts = VarToQDBISignedNum(Ret1Ts, 7, 2)
                            .Ret2Ts = VarToQDBISignedNum(Ret2Ts, 7, 2)
                            .Ret3Ts = VarToQDBISignedNum(Ret3Ts, 7, 2)
                            .Section125 = VarToQDBISignedNum(Section125, 7, 2)
                            .OtherNtx = VarToQDBISignedNum(OtherNtx, 7, 2)
                            .UncollOasdi = VarToQDBISignedNum(UncollOasdi, 7, 2)
                            .UncollMedi = VarToQDBISignedNum(UncollMedi, 7, 2)
                            ' Here the codes come before their amounts. This is the reverse of the
                            ' local block, where LocalGross and LocalTax come before LocalCode1
                            ' and LocalCode2.
                            If CityCode1 Is Nothing Then
                                .CityCode1 = VBStrToHPStr(Space(2), 2)
                            Else
                                ' The city codes are two characters each and go with the CityGross
                                ' and CityTax amounts that follow.
                                .CityCode1 = VBStrToHPStr(CityCode1.PadRight(2), 2)
                            End If
                            If CityCode2 Is Nothing Then
                                .CityCode2 = VBStrToHPStr(Space(2), 2)
                            Else
                                .CityCode2 = VBStrToHPStr(CityCode2.PadRight(2), 2)
                            End If
                            ' CityGross1 and CityTax1 go with CityCode1, and the second pair goes
                            ' with CityCode2, again only by their numbering.
                            .CityGross1 = VarToQDBISignedNum(CityGross1, 7, 2)
                            .CityTax1 = VarToQDBISignedNum(CityTax1, 7, 2)
                            .CityGross2 = VarToQDBISignedNum(CityGross2, 7, 2)
                            .CityTax2 = VarToQDBISignedNum(CityTax2, 7, 2)
                            ' The eleven amounts from FitAddbackGross to Roth457b are the last
                            ' named amounts before the RfuAmt array.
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
                            ' RfuAmt must hold at least seven elements. A shorter or Nothing array
                            ' throws at this point, and the Catch below turns that into the
                            ' message box and an ApplicationException for the whole record.
                            .RfuAmt_1 = VarToQDBISignedNum(RfuAmt(0), 7, 2)
                            ' RfuAmt_n reads RfuAmt(n - 1) because the array is zero-based, so
                            ' RfuAmt_7 takes RfuAmt(6). Any elements after index 6 are ignored.
                            .RfuAmt_2 = VarToQDBISignedNum(RfuAmt(1), 7, 2)
                            .RfuAmt_3 = VarToQDBISignedNum(RfuAmt(2), 7, 2)
                            .RfuAmt_4 = VarToQDBISignedNum(RfuAmt(3), 7, 2)
                            .RfuAmt_5 = VarToQDBISignedNum(RfuAmt(4), 7, 2)
                            .RfuAmt_6 = VarToQDBISignedNum(RfuAmt(5), 7, 2)
                            ' RfuAmt_7 is the last array element read. After it, only the Rfu text
                            ' area is left to assign before rendering.
                            .RfuAmt_7 = VarToQDBISignedNum(RfuAmt(6), 7, 2)
                            If Rfu Is Nothing Then
                                .Rfu = VBStrToHPStr(Space(36), 179)
                            Else
                                .Rfu = VBStrToHPStr(Rfu.PadRight(36), 179)
                            End If
                            ' The record text comes from the layout structure's own AsString,
                            ' after all fields have been set.
                            TmpStr = sQDBIInt.AsString
                        End With
                    Catch ex As Exception
                        ' The error is shown to the user first, with the class and structure
                        ' names, the message and the stack trace, before being reported to the
                        ' caller.
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>W2REC11.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        ' The exception is rethrown only after the message box has been dismissed,
                        ' so the caller's handling waits on the user. The original exception is
                        ' not attached as InnerException, so its type is lost and only its message
                        ' and stack trace reach the caller, as text inside this message.
                        Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>W2REC11.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
                ' Only sHPInt is written here, so sQDBIInt keeps whatever an earlier QDBI call
                ' left in it. In the same way, the QDBI branch leaves sHPInt untouched.
                Case Else
                    ' This works like the QDBI Try. TmpStr is set only at the end, so a failure
                    ' anywhere below goes to the Catch and a thrown error, never to a partial HP
                    ' record.
                    Try
                        ' The same field-by-field pattern as the QDBI branch, written into sHPInt,
                        ' which has its own layout.
                        With sHPInt
                            ' A Nothing DiNo becomes two spaces here, while the QDBI path sends
                            ' three spaces through InflateString.
                            If DiNo Is Nothing Then
                                .DiNo = VBStrToHPStr(Space(2), 2)
                            Else
                                ' The HP layout has a two-character DiNo followed by a separate
                                ' one-digit Filler, where the QDBI layout has a single three-wide
                                ' DiNo and no Filler.
                                .DiNo = VBStrToHPStr(DiNo.PadRight(2), 2)
                            End If
                            ' Filler is written only in the HP layout, as a one-digit unsigned
                            ' number with no decimals.
                            .Filler = VarToHPUnsignedNum(Filler, 1, 0)
                            ' Ssn uses the same helper and arguments in both layouts, so it is
                            ' encoded the same way in QDBI and HP output.
                            .Ssn = VarToHPUnsignedNum(Ssn, 9, 0)
                            If EmpType Is Nothing Then
                                .EmpType = VBStrToHPStr(Space(1), 1)
                            Else
                                .EmpType = VBStrToHPStr(EmpType.PadRight(1), 1)
                            End If
                            .ExtrefNo = VarToHPUnsignedNum(ExtrefNo, 6, 0)
                            ' From EmpType through EmpInfoRfu, every field uses the same helper
                            ' and width as in the QDBI branch. A change to one of these widths has
                            ' to be made in both branches to keep the two layouts alike for these
                            ' fields.
                            If TaxYear Is Nothing Then
                                .TaxYear = VBStrToHPStr(Space(4), 4)
                            Else
                                .TaxYear = VBStrToHPStr(TaxYear.PadRight(4), 4)
                            End If
                            ' DateChanged goes through VBDateToHPUnsignedNum with no Nothing
                            ' branch in this layout too.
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
                            ' For a Nothing ControlDi this layout writes two spaces, matching its
                            ' two-wide DiNo.
                            If ControlDi Is Nothing Then
                                .ControlDi = VBStrToHPStr(Space(2), 2)
                            Else
                                ' Two wide here, against three wide with "0" inflation in the QDBI
                                ' branch.
                                .ControlDi = VBStrToHPStr(ControlDi.PadRight(2), 2)
                            End If
                            ' ControlSeq keeps its five-character width in this layout, so in the
                            ' control pair only ControlDi changes width between layouts.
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
                            ' The nine one-character flags and the 11-character FlagRfu match the
                            ' QDBI branch position for position and pad to 20 characters.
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
                            ' FlagRfu closes the flag area here, as in the QDBI branch, just
                            ' before the amounts.
                            If FlagRfu Is Nothing Then
                                .FlagRfu = VBStrToHPStr(Space(11), 11)
                            Else
                                .FlagRfu = VBStrToHPStr(FlagRfu.PadRight(11), 11)
                            End If
                            ' The HP branch encodes its amounts with the same VarToQDBISignedNum
                            ' helper and arguments as the QDBI branch. Only the text fields, DiNo,
                            ' ControlDi, Filler and Rfu differ between the two layouts.
                            .FedGross = VarToQDBISignedNum(FedGross, 7, 2)
                            ' FicaGross and the amounts after it use the same 7 and 2 arguments as
                            ' in the QDBI branch. Changing the arguments in only one branch would
                            ' make that amount encode differently between the two layouts.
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
                            ' As in the QDBI branch, the local codes come after the four local
                            ' amounts.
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
                            ' The four code-plus-two-amount groups, DcCode and AddDcCode1 to
                            ' AddDcCode3, repeat the QDBI shape exactly.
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
                            ' The city codes come before the city amounts here too, as in the QDBI
                            ' branch.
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
                            ' RfuAmt is indexed 0 to 6 here as well, so an array shorter than
                            ' seven elements, or Nothing, also makes this branch fail through the
                            ' Catch below.
                            .RfuAmt_1 = VarToQDBISignedNum(RfuAmt(0), 7, 2)
                            .RfuAmt_2 = VarToQDBISignedNum(RfuAmt(1), 7, 2)
                            .RfuAmt_3 = VarToQDBISignedNum(RfuAmt(2), 7, 2)
                            .RfuAmt_4 = VarToQDBISignedNum(RfuAmt(3), 7, 2)
                            .RfuAmt_5 = VarToQDBISignedNum(RfuAmt(4), 7, 2)
                            .RfuAmt_6 = VarToQDBISignedNum(RfuAmt(5), 7, 2)
                            .RfuAmt_7 = VarToQDBISignedNum(RfuAmt(6), 7, 2)
                            ' A Nothing Rfu becomes 180 spaces, which is exactly what
                            ' PadRight(180) makes of an empty string, so both give the same
                            ' trailing area.
                            If Rfu Is Nothing Then
                                .Rfu = VBStrToHPStr(Space(180), 180)
                            Else
                                ' In the HP layout Rfu is padded to 180 and written 180 wide, so
                                ' Nothing and short values both fill the whole trailing area with
                                ' spaces.
                                .Rfu = VBStrToHPStr(Rfu.PadRight(180), 180)
                            End If
                            ' The same rendering step for the HP layout.
                            TmpStr = sHPInt.AsString
                        End With
                    Catch ex As Exception
                        ' The HP branch reports failures with the same text as the QDBI branch, so
                        ' the message does not say which layout was being built.
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>W2REC11.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        ' Because a new ApplicationException is thrown, callers that catch the
                        ' original type, such as an IndexOutOfRangeException from RfuAmt, will not
                        ' see that type here. They have to catch ApplicationException or
                        ' Exception.
                        Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>W2REC11.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
            End Select
            ' Each branch either assigns TmpStr or throws, so this never returns an unassigned
            ' value.
            Return TmpStr

        End Function
    End Structure
#End Region
#End Region

End Class
