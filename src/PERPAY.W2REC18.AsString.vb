' Turns one W2REC18 record inside PERPAY into a fixed-width string by way of
' IMasterfileRetriever.AsString, choosing between two character layouts from the format argument.
' The value "QDBI", with case and surrounding spaces ignored, fills the sQDBIInt buffer; any other
' value fills sHPInt. Each branch copies the structure's own fields into the buffer as character
' arrays and returns that buffer's AsString. Text fields are padded to their width and passed
' through VBStrToHPStr, with a run of spaces standing in for Nothing; identifiers and money
' amounts go through the QSSHPNET number converters with fixed size arguments. A failure shows a
' message box and then surfaces as an ApplicationException.
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetBase.QSSHPNET
Imports LorroZo.Databases.SharedData
Imports LorroZo.DatabasesShared.DB

Partial Public Class PERPAY

#Region "Structure W2REC18"

    Partial Public Structure W2REC18

        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

#Region "DB Mode Robot Methods"
        ''' <summary>
        ''' Produces the record text for the layout named by DataFormatString. The method reads only
        ''' this structure's fields and the two buffers it fills, and takes no other input. Its
        ''' result is exactly what the chosen buffer's AsString returns after every member below has
        ''' been assigned. Callers that need the same record in both layouts must call it twice,
        ''' once with "QDBI" and once with anything else. The buffer not chosen is left untouched by
        ''' the call.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.AsString
            ' The argument is upper-cased and trimmed before matching, so " qdbi " or "Qdbi" both
            ' become "QDBI" and take the first branch. An empty string, a misspelling or any other
            ' name, such as "HP", falls through to Case Else and gets the second layout, with no
            ' error raised.
            Select Case Trim(UCase(DataFormatString))
                Case "QDBI"
                    ' Every conversion in the QDBI branch runs inside this Try. The first failing
                    ' field, such as a PadRight on a bad value or an out-of-range RfuAmt index,
                    ' stops the remaining assignments and jumps straight to the Catch below.
                    Try
                        ' All members assigned inside this With block belong to sQDBIInt. Each
                        ' statement writes a different member and reads only this structure's own
                        ' fields, so their order does not change the values produced. Members set
                        ' by an earlier call stay in the buffer until overwritten here.
                        With sQDBIInt
                            ' In this layout DiNo is one field handled by InflateString with width
                            ' 3 and "0" as the fill argument. The HP branch instead splits the
                            ' same leading part into a 2-wide DiNo and a 1-wide Filler, so both
                            ' layouts spend three positions before Ssn.
                            .DiNo = QSSHPNET.InflateString(DiNo, 3, "0", False).ToCharArray
                            ' The Ssn goes through the unsigned-number converter with width 9 and
                            ' a zero third argument, the same sizes used for ActualSsn further
                            ' down. It is not checked for Nothing first, unlike the text fields,
                            ' so any handling of a missing value is left to the converter.
                            .Ssn = QSSHPNET.VarToHPUnsignedNum(Ssn, 9, 0).ToCharArray
                            ' The Nothing test is needed because calling PadRight on a Nothing
                            ' string would throw a NullReferenceException. That would abort the
                            ' whole record through the Catch instead of writing a blank field.
                            If Not EmpType Is Nothing Then
                                ' PadRight(1) guarantees at least one character reaches
                                ' VBStrToHPStr. An empty string therefore gives the same single
                                ' space as the Nothing branch below. PadRight never shortens, so a
                                ' longer EmpType is passed on at its full length, and how it is
                                ' fitted into the width 1 argument is up to VBStrToHPStr.
                                .EmpType = QSSHPNET.VBStrToHPStr(EmpType.PadRight(1), 1).ToCharArray
                            Else
                                ' A missing EmpType becomes Space(1), so the field still occupies
                                ' its position and the columns of every later field stay aligned.
                                .EmpType = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            ' ExtrefNo uses width 6 with a zero third argument. Like the other
                            ' numeric identifiers, it has no Nothing guard here.
                            .ExtrefNo = QSSHPNET.VarToHPUnsignedNum(ExtrefNo, 6, 0).ToCharArray
                            ' TaxYear is stored as text, not as a number, so it takes the
                            ' padded-string route with width 4. For example, "2" padded with
                            ' PadRight(4) becomes "2" followed by three spaces, not "0002".
                            If Not TaxYear Is Nothing Then
                                .TaxYear = QSSHPNET.VBStrToHPStr(TaxYear.PadRight(4), 4).ToCharArray
                            Else
                                .TaxYear = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                            End If
                            ' DateChanged is the only field converted by VBDateToHPUnsignedNum,
                            ' and it passes no width. The converter alone decides how many
                            ' characters the date occupies in the record.
                            .DateChanged = QSSHPNET.VBDateToHPUnsignedNum(DateChanged).ToCharArray
                            If Not LastName Is Nothing Then
                                ' Worked example: LastName "SMITH" becomes "SMITH" plus 15 spaces,
                                ' exactly 20 characters, before VBStrToHPStr sees it. A Nothing
                                ' LastName produces 20 spaces, and so does an empty one.
                                .LastName = QSSHPNET.VBStrToHPStr(LastName.PadRight(20), 20).ToCharArray
                            Else
                                .LastName = QSSHPNET.VBStrToHPStr(Space(20), 20).ToCharArray
                            End If
                            If Not FirstName Is Nothing Then
                                ' FirstName follows the same pad-then-convert rule at width 12.
                                ' For example, "ANN" arrives as "ANN" followed by nine spaces.
                                .FirstName = QSSHPNET.VBStrToHPStr(FirstName.PadRight(12), 12).ToCharArray
                            Else
                                .FirstName = QSSHPNET.VBStrToHPStr(Space(12), 12).ToCharArray
                            End If
                            If Not Mi Is Nothing Then
                                ' Mi is given two positions even though a middle initial is
                                ' usually one letter. "J" becomes "J " before conversion.
                                .Mi = QSSHPNET.VBStrToHPStr(Mi.PadRight(2), 2).ToCharArray
                            Else
                                .Mi = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                            End If
                            If Not Suffix Is Nothing Then
                                ' Suffix is padded to 4 with the same Nothing-to-spaces fallback
                                ' as the name fields above it.
                                .Suffix = QSSHPNET.VBStrToHPStr(Suffix.PadRight(4), 4).ToCharArray
                            Else
                                .Suffix = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                            End If
                            If Not Street Is Nothing Then
                                ' Street has the widest address text field, at 30. A longer street
                                ' string is not cut here, because PadRight only extends.
                                .Street = QSSHPNET.VBStrToHPStr(Street.PadRight(30), 30).ToCharArray
                            Else
                                .Street = QSSHPNET.VBStrToHPStr(Space(30), 30).ToCharArray
                            End If
                            If Not City Is Nothing Then
                                ' City is padded to 18. An empty City and a Nothing City both give
                                ' 18 spaces.
                                .City = QSSHPNET.VBStrToHPStr(City.PadRight(18), 18).ToCharArray
                            Else
                                .City = QSSHPNET.VBStrToHPStr(Space(18), 18).ToCharArray
                            End If
                            If Not State Is Nothing Then
                                ' State uses two positions, padded on the right when shorter.
                                .State = QSSHPNET.VBStrToHPStr(State.PadRight(2), 2).ToCharArray
                            Else
                                .State = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                            End If
                            ' The postal code is held in three separate fields: ZipCode at 5,
                            ' ZipDash at 1 and ZipExt at 4. Each is padded on its own, so a
                            ' missing extension leaves five spaces across ZipDash and ZipExt,
                            ' without shifting ZipCode.
                            If Not ZipCode Is Nothing Then
                                .ZipCode = QSSHPNET.VBStrToHPStr(ZipCode.PadRight(5), 5).ToCharArray
                            Else
                                .ZipCode = QSSHPNET.VBStrToHPStr(Space(5), 5).ToCharArray
                            End If
                            If Not ZipDash Is Nothing Then
                                ' ZipDash is stored as whatever single character the structure
                                ' holds. This code does not insert a dash when ZipExt is filled,
                                ' or remove one when it is empty.
                                .ZipDash = QSSHPNET.VBStrToHPStr(ZipDash.PadRight(1), 1).ToCharArray
                            Else
                                .ZipDash = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If Not ZipExt Is Nothing Then
                                ' ZipExt is padded to 4, independent of ZipCode and ZipDash.
                                .ZipExt = QSSHPNET.VBStrToHPStr(ZipExt.PadRight(4), 4).ToCharArray
                            Else
                                .ZipExt = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                            End If
                            If Not PcNo Is Nothing Then
                                ' PcNo and RetSystem both use width 2 and the same space fallback.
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
                                ' PayLoc and PayLoc2 are two independent 4-wide text fields.
                                ' Filling one does not affect the other.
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
                                ' BirthYear, like TaxYear, is text padded to 4 rather than a
                                ' numeric conversion.
                                .BirthYear = QSSHPNET.VBStrToHPStr(BirthYear.PadRight(4), 4).ToCharArray
                            Else
                                .BirthYear = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                            End If
                            If Not ExemSit Is Nothing Then
                                ' ExemSit is padded to 2 in the same way as the other short codes.
                                .ExemSit = QSSHPNET.VBStrToHPStr(ExemSit.PadRight(2), 2).ToCharArray
                            Else
                                .ExemSit = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                            End If
                            If Not EmpInfoRfu Is Nothing Then
                                ' EmpInfoRfu keeps a 36-position block filled with spaces when the
                                ' structure has no value. This preserves the column positions of
                                ' ControlDi and everything after it.
                                .EmpInfoRfu = QSSHPNET.VBStrToHPStr(EmpInfoRfu.PadRight(36), 36).ToCharArray
                            Else
                                .EmpInfoRfu = QSSHPNET.VBStrToHPStr(Space(36), 36).ToCharArray
                            End If
                            ' ControlDi is numeric with width 3. It is handled by the unsigned
                            ' converter, unlike DiNo, which uses InflateString in this branch.
                            .ControlDi = QSSHPNET.VarToHPUnsignedNum(ControlDi, 3, 0).ToCharArray
                            If Not ControlSeq Is Nothing Then
                                ' ControlSeq is text padded to 5. It is not a numeric conversion,
                                ' despite sitting next to ControlDi.
                                .ControlSeq = QSSHPNET.VBStrToHPStr(ControlSeq.PadRight(5), 5).ToCharArray
                            Else
                                .ControlSeq = QSSHPNET.VBStrToHPStr(Space(5), 5).ToCharArray
                            End If
                            If Not StateCode Is Nothing Then
                                ' StateCode is a separate 2-wide field from State above. Both are
                                ' written, and neither is derived from the other.
                                .StateCode = QSSHPNET.VBStrToHPStr(StateCode.PadRight(2), 2).ToCharArray
                            Else
                                .StateCode = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                            End If
                            If Not HandEnteredFlag Is Nothing Then
                                ' From HandEnteredFlag through SsnChgFlag, each flag is a single
                                ' position. A Nothing or empty flag is written as one space, so a
                                ' blank is distinct from any letter value stored in the structure.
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
                                ' StateGrossIsValid and SuffixIsValid are written as stored
                                ' one-character text. This code does not compare them against
                                ' StateGross or Suffix.
                                .StateGrossIsValid = QSSHPNET.VBStrToHPStr(StateGrossIsValid.PadRight(1), 1).ToCharArray
                            Else
                                .StateGrossIsValid = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If Not SuffixIsValid Is Nothing Then
                                .SuffixIsValid = QSSHPNET.VBStrToHPStr(SuffixIsValid.PadRight(1), 1).ToCharArray
                            Else
                                .SuffixIsValid = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If Not SuppressW2Print Is Nothing Then
                                ' SuppressW2Print is copied like any other flag. Nothing here
                                ' skips or changes other fields based on its value.
                                .SuppressW2Print = QSSHPNET.VBStrToHPStr(SuppressW2Print.PadRight(1), 1).ToCharArray
                            Else
                                .SuppressW2Print = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If Not SsnChgFlag Is Nothing Then
                                .SsnChgFlag = QSSHPNET.VBStrToHPStr(SsnChgFlag.PadRight(1), 1).ToCharArray
                            Else
                                .SsnChgFlag = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If Not FlagRfu Is Nothing Then
                                ' FlagRfu fills the 9 positions that follow the individual flags,
                                ' defaulting to spaces.
                                .FlagRfu = QSSHPNET.VBStrToHPStr(FlagRfu.PadRight(9), 9).ToCharArray
                            Else
                                .FlagRfu = QSSHPNET.VBStrToHPStr(Space(9), 9).ToCharArray
                            End If
                            ' From here on, every money amount uses the signed converter with 7
                            ' and 2 as its size arguments. These amounts are not checked for
                            ' Nothing. A value the converter cannot handle raises an exception
                            ' that ends up in the Catch below.
                            .FedGross = QSSHPNET.VarToQDBISignedNum(FedGross, 7, 2).ToCharArray
                            .FicaGross = QSSHPNET.VarToQDBISignedNum(FicaGross, 7, 2).ToCharArray
                            .Fica = QSSHPNET.VarToQDBISignedNum(Fica, 7, 2).ToCharArray
                            .MedicareGross = QSSHPNET.VarToQDBISignedNum(MedicareGross, 7, 2).ToCharArray
                            .Medicare = QSSHPNET.VarToQDBISignedNum(Medicare, 7, 2).ToCharArray
                            ' The amounts are independent conversions. No total or cross-check,
                            ' such as withheld against gross, is computed while building the
                            ' record.
                            .Fit = QSSHPNET.VarToQDBISignedNum(Fit, 7, 2).ToCharArray
                            .Sit = QSSHPNET.VarToQDBISignedNum(Sit, 7, 2).ToCharArray
                            .Sdi = QSSHPNET.VarToQDBISignedNum(Sdi, 7, 2).ToCharArray
                            .Eic = QSSHPNET.VarToQDBISignedNum(Eic, 7, 2).ToCharArray
                            .CarAmount = QSSHPNET.VarToQDBISignedNum(CarAmount, 7, 2).ToCharArray
                            .FringeOther = QSSHPNET.VarToQDBISignedNum(FringeOther, 7, 2).ToCharArray
                            .NtxGross = QSSHPNET.VarToQDBISignedNum(NtxGross, 7, 2).ToCharArray
                            .Gli = QSSHPNET.VarToQDBISignedNum(Gli, 7, 2).ToCharArray
                            .Sui = QSSHPNET.VarToQDBISignedNum(Sui, 7, 2).ToCharArray
                            .NqpNon457 = QSSHPNET.VarToQDBISignedNum(NqpNon457, 7, 2).ToCharArray
                            .Nqp457 = QSSHPNET.VarToQDBISignedNum(Nqp457, 7, 2).ToCharArray
                            .Eme = QSSHPNET.VarToQDBISignedNum(Eme, 7, 2).ToCharArray
                            .StateGross = QSSHPNET.VarToQDBISignedNum(StateGross, 7, 2).ToCharArray
                            .RetAddBack = QSSHPNET.VarToQDBISignedNum(RetAddBack, 7, 2).ToCharArray
                            .DepCare = QSSHPNET.VarToQDBISignedNum(DepCare, 7, 2).ToCharArray
                            ' The local gross and tax amounts come in two numbered pairs. Their
                            ' matching codes, LocalCode1 and LocalCode2, are written a few lines
                            ' below as 2-wide text.
                            .LocalGross1 = QSSHPNET.VarToQDBISignedNum(LocalGross1, 7, 2).ToCharArray
                            .LocalTax1 = QSSHPNET.VarToQDBISignedNum(LocalTax1, 7, 2).ToCharArray
                            .LocalGross2 = QSSHPNET.VarToQDBISignedNum(LocalGross2, 7, 2).ToCharArray
                            .LocalTax2 = QSSHPNET.VarToQDBISignedNum(LocalTax2, 7, 2).ToCharArray
                            If Not LocalCode1 Is Nothing Then
                                ' LocalCode1 and LocalCode2 are padded to 2 each. A code present
                                ' without amounts, or amounts present without a code, is written
                                ' exactly as stored.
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
                                ' DcCode is a 1-wide text code. It is followed by its employee and
                                ' employer amounts, DcEmpe and DcEmpr.
                                .DcCode = QSSHPNET.VBStrToHPStr(DcCode.PadRight(1), 1).ToCharArray
                            Else
                                .DcCode = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            ' DcEmpe and DcEmpr use the same 7 and 2 signed conversion as all
                            ' other amounts.
                            .DcEmpe = QSSHPNET.VarToQDBISignedNum(DcEmpe, 7, 2).ToCharArray
                            .DcEmpr = QSSHPNET.VarToQDBISignedNum(DcEmpr, 7, 2).ToCharArray
                            If Not AddDcCode1 Is Nothing Then
                                ' Three additional groups follow, numbered 1 to 3. Each has a
                                ' 1-wide code followed by an employee amount and an employer
                                ' amount, and all three are converted in the same way.
                                .AddDcCode1 = QSSHPNET.VBStrToHPStr(AddDcCode1.PadRight(1), 1).ToCharArray
                            Else
                                .AddDcCode1 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            .AddDcEmpe1 = QSSHPNET.VarToQDBISignedNum(AddDcEmpe1, 7, 2).ToCharArray
                            .AddDcEmpr1 = QSSHPNET.VarToQDBISignedNum(AddDcEmpr1, 7, 2).ToCharArray
                            If Not AddDcCode2 Is Nothing Then
                                .AddDcCode2 = QSSHPNET.VBStrToHPStr(AddDcCode2.PadRight(1), 1).ToCharArray
                            Else
                                .AddDcCode2 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            .AddDcEmpe2 = QSSHPNET.VarToQDBISignedNum(AddDcEmpe2, 7, 2).ToCharArray
                            .AddDcEmpr2 = QSSHPNET.VarToQDBISignedNum(AddDcEmpr2, 7, 2).ToCharArray
                            If Not AddDcCode3 Is Nothing Then
                                .AddDcCode3 = QSSHPNET.VBStrToHPStr(AddDcCode3.PadRight(1), 1).ToCharArray
                            Else
                                .AddDcCode3 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            .AddDcEmpe3 = QSSHPNET.VarToQDBISignedNum(AddDcEmpe3, 7, 2).ToCharArray
                            .AddDcEmpr3 = QSSHPNET.VarToQDBISignedNum(AddDcEmpr3, 7, 2).ToCharArray
                            ' SickPay through UncollMedi are independent signed amounts with the
                            ' standard 7 and 2 arguments.
                            .SickPay = QSSHPNET.VarToQDBISignedNum(SickPay, 7, 2).ToCharArray
                            .Ret1Ts = QSSHPNET.VarToQDBISignedNum(Ret1Ts, 7, 2).ToCharArray
                            .Ret2Ts = QSSHPNET.VarToQDBISignedNum(Ret2Ts, 7, 2).ToCharArray
                            .Ret3Ts = QSSHPNET.VarToQDBISignedNum(Ret3Ts, 7, 2).ToCharArray
                            .Section125 = QSSHPNET.VarToQDBISignedNum(Section125, 7, 2).ToCharArray
                            .OtherNtx = QSSHPNET.VarToQDBISignedNum(OtherNtx, 7, 2).ToCharArray
                            .UncollOasdi = QSSHPNET.VarToQDBISignedNum(UncollOasdi, 7, 2).ToCharArray
                            .UncollMedi = QSSHPNET.VarToQDBISignedNum(UncollMedi, 7, 2).ToCharArray
                            If Not CityCode1 Is Nothing Then
                                ' CityCode1 and CityCode2 are 2-wide text. Their gross and tax
                                ' amounts come right after them in numbered order.
                                .CityCode1 = QSSHPNET.VBStrToHPStr(CityCode1.PadRight(2), 2).ToCharArray
                            Else
                                .CityCode1 = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                            End If
                            If Not CityCode2 Is Nothing Then
                                .CityCode2 = QSSHPNET.VBStrToHPStr(CityCode2.PadRight(2), 2).ToCharArray
                            Else
                                .CityCode2 = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                            End If
                            ' CityGross1/CityTax1 and CityGross2/CityTax2 mirror the local amount
                            ' pairs above, with the same conversion.
                            .CityGross1 = QSSHPNET.VarToQDBISignedNum(CityGross1, 7, 2).ToCharArray
                            .CityTax1 = QSSHPNET.VarToQDBISignedNum(CityTax1, 7, 2).ToCharArray
                            .CityGross2 = QSSHPNET.VarToQDBISignedNum(CityGross2, 7, 2).ToCharArray
                            .CityTax2 = QSSHPNET.VarToQDBISignedNum(CityTax2, 7, 2).ToCharArray
                            ' The add-back, plan, account and benefit amounts from FitAddbackGross
                            ' to StateOtherNtx each take the same 7 and 2 signed conversion, one
                            ' field per line.
                            .FitAddbackGross = QSSHPNET.VarToQDBISignedNum(FitAddbackGross, 7, 2).ToCharArray
                            .EmployerHsa = QSSHPNET.VarToQDBISignedNum(EmployerHsa, 7, 2).ToCharArray
                            .SitAddbackGross = QSSHPNET.VarToQDBISignedNum(SitAddbackGross, 7, 2).ToCharArray
                            .Roth401k = QSSHPNET.VarToQDBISignedNum(Roth401k, 7, 2).ToCharArray
                            .Roth403b = QSSHPNET.VarToQDBISignedNum(Roth403b, 7, 2).ToCharArray
                            .EmployerMsa = QSSHPNET.VarToQDBISignedNum(EmployerMsa, 7, 2).ToCharArray
                            .Seber = QSSHPNET.VarToQDBISignedNum(Seber, 7, 2).ToCharArray
                            .AdoptionBen = QSSHPNET.VarToQDBISignedNum(AdoptionBen, 7, 2).ToCharArray
                            .HireExemWages = QSSHPNET.VarToQDBISignedNum(HireExemWages, 7, 2).ToCharArray
                            .EmployerHealth = QSSHPNET.VarToQDBISignedNum(EmployerHealth, 7, 2).ToCharArray
                            .Roth457b = QSSHPNET.VarToQDBISignedNum(Roth457b, 7, 2).ToCharArray
                            .EmployerHealthAdj = QSSHPNET.VarToQDBISignedNum(EmployerHealthAdj, 7, 2).ToCharArray
                            .StateNtxGross = QSSHPNET.VarToQDBISignedNum(StateNtxGross, 7, 2).ToCharArray
                            .StateOtherNtx = QSSHPNET.VarToQDBISignedNum(StateOtherNtx, 7, 2).ToCharArray
                            ' RfuAmt is read by index 0 through 3, so it must hold at least four
                            ' elements. If it is Nothing or shorter, the index access throws, and
                            ' the whole call fails through the Catch below.
                            .RfuAmt_1 = QSSHPNET.VarToQDBISignedNum(RfuAmt(0), 7, 2).ToCharArray
                            .RfuAmt_2 = QSSHPNET.VarToQDBISignedNum(RfuAmt(1), 7, 2).ToCharArray
                            .RfuAmt_3 = QSSHPNET.VarToQDBISignedNum(RfuAmt(2), 7, 2).ToCharArray
                            .RfuAmt_4 = QSSHPNET.VarToQDBISignedNum(RfuAmt(3), 7, 2).ToCharArray
                            If Not SsnChgDiSsn Is Nothing Then
                                ' SsnChgDiSsn is held as 12-wide text. It is not converted as a
                                ' number, unlike Ssn and ActualSsn.
                                .SsnChgDiSsn = QSSHPNET.VBStrToHPStr(SsnChgDiSsn.PadRight(12), 12).ToCharArray
                            Else
                                .SsnChgDiSsn = QSSHPNET.VBStrToHPStr(Space(12), 12).ToCharArray
                            End If
                            ' ActualSsn uses the same 9-wide unsigned conversion as Ssn. Both are
                            ' written even when they hold the same value.
                            .ActualSsn = QSSHPNET.VarToHPUnsignedNum(ActualSsn, 9, 0).ToCharArray
                            If Not FaUseFlag Is Nothing Then
                                ' FaUseFlag and the Fa fields after it are written whether or not
                                ' the flag is set, so domestic records still carry their blank or
                                ' stored values here.
                                .FaUseFlag = QSSHPNET.VBStrToHPStr(FaUseFlag.PadRight(1), 1).ToCharArray
                            Else
                                .FaUseFlag = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If Not FaStateProvince Is Nothing Then
                                ' FaStateProvince at 23, FaPostalCode at 15, FaCountryCode at 2
                                ' and FaCountryName at 34 each fall back to spaces of their own
                                ' width.
                                .FaStateProvince = QSSHPNET.VBStrToHPStr(FaStateProvince.PadRight(23), 23).ToCharArray
                            Else
                                .FaStateProvince = QSSHPNET.VBStrToHPStr(Space(23), 23).ToCharArray
                            End If
                            If Not FaPostalCode Is Nothing Then
                                .FaPostalCode = QSSHPNET.VBStrToHPStr(FaPostalCode.PadRight(15), 15).ToCharArray
                            Else
                                .FaPostalCode = QSSHPNET.VBStrToHPStr(Space(15), 15).ToCharArray
                            End If
                            If Not FaCountryCode Is Nothing Then
                                .FaCountryCode = QSSHPNET.VBStrToHPStr(FaCountryCode.PadRight(2), 2).ToCharArray
                            Else
                                .FaCountryCode = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                            End If
                            If Not FaCountryName Is Nothing Then
                                .FaCountryName = QSSHPNET.VBStrToHPStr(FaCountryName.PadRight(34), 34).ToCharArray
                            Else
                                .FaCountryName = QSSHPNET.VBStrToHPStr(Space(34), 34).ToCharArray
                            End If
                            If Not Rfu Is Nothing Then
                                .Rfu = QSSHPNET.VBStrToHPStr(Rfu.PadRight(36), 83).ToCharArray
                            Else
                                .Rfu = QSSHPNET.VBStrToHPStr(Space(36), 83).ToCharArray
                            End If
                            ' The function result is whatever the filled buffer's AsString
                            ' returns. Assigning to the function name, instead of using Return,
                            ' lets execution leave the With and Try blocks normally before the
                            ' function exits.
                            AsString = sQDBIInt.AsString
                        End With
                    Catch ex As Exception
                        ' A modal message box with the error text and stack trace appears first.
                        ' The exception below is raised only after the box is dismissed.
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>W2REC18.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        ' The original exception's message and stack trace are copied into the
                        ' text of a new ApplicationException. The original object is not attached
                        ' as InnerException. Assignments made before the failure remain in
                        ' sQDBIInt.
                        Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>W2REC18.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
                ' Every format name other than QDBI, including an empty one, builds the record in
                ' the sHPInt layout.
                Case Else
                    ' This Try covers the second layout in the same way as the first: the first
                    ' failing conversion stops the rest.
                    Try
                        ' Members assigned in this block belong to sHPInt. Apart from the leading
                        ' number, this buffer receives the same fields with the same widths and
                        ' converters as the QDBI branch.
                        With sHPInt
                            ' Here DiNo is converted as an unsigned number of width 2. The
                            ' following Filler takes the third leading position, which the QDBI
                            ' layout instead gives to a 3-wide DiNo.
                            .DiNo = QSSHPNET.VarToHPUnsignedNum(DiNo, 2, 0).ToCharArray
                            ' Filler is a real field of the structure converted at width 1. It is
                            ' written only in this layout.
                            .Filler = QSSHPNET.VarToHPUnsignedNum(Filler, 1, 0).ToCharArray
                            ' Ssn goes through the same 9-wide unsigned conversion as in the QDBI
                            ' branch.
                            .Ssn = QSSHPNET.VarToHPUnsignedNum(Ssn, 9, 0).ToCharArray
                            If Not EmpType Is Nothing Then
                                ' The padding rule is unchanged: pad to the field width, or use
                                ' spaces when the field is Nothing, so both layouts handle missing
                                ' text the same way.
                                .EmpType = QSSHPNET.VBStrToHPStr(EmpType.PadRight(1), 1).ToCharArray
                            Else
                                .EmpType = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            ' ExtrefNo stays numeric with width 6, as in the first branch.
                            .ExtrefNo = QSSHPNET.VarToHPUnsignedNum(ExtrefNo, 6, 0).ToCharArray
                            If Not TaxYear Is Nothing Then
                                .TaxYear = QSSHPNET.VBStrToHPStr(TaxYear.PadRight(4), 4).ToCharArray
                            Else
                                .TaxYear = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                            End If
                            ' DateChanged again depends only on VBDateToHPUnsignedNum for its
                            ' width.
                            .DateChanged = QSSHPNET.VBDateToHPUnsignedNum(DateChanged).ToCharArray
                            If Not LastName Is Nothing Then
                                ' Name and address text uses the same widths as before: 20, 12, 2,
                                ' 4, 30, 18 and 2. For example, "SMITH" becomes a 20-character
                                ' field.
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
                                ' The postal code keeps its three-part split here, at widths 5, 1
                                ' and 4.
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
                                ' EmpInfoRfu again reserves 36 positions between ExemSit and
                                ' ControlDi.
                                .EmpInfoRfu = QSSHPNET.VBStrToHPStr(EmpInfoRfu.PadRight(36), 36).ToCharArray
                            Else
                                .EmpInfoRfu = QSSHPNET.VBStrToHPStr(Space(36), 36).ToCharArray
                            End If
                            ' ControlDi is 3-wide unsigned in both layouts, so only the leading
                            ' DiNo/Filler part differs between them.
                            .ControlDi = QSSHPNET.VarToHPUnsignedNum(ControlDi, 3, 0).ToCharArray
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
                                ' The single-position flags repeat in the same order, each
                                ' defaulting to one space.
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
                            If Not SuppressW2Print Is Nothing Then
                                .SuppressW2Print = QSSHPNET.VBStrToHPStr(SuppressW2Print.PadRight(1), 1).ToCharArray
                            Else
                                .SuppressW2Print = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If Not SsnChgFlag Is Nothing Then
                                .SsnChgFlag = QSSHPNET.VBStrToHPStr(SsnChgFlag.PadRight(1), 1).ToCharArray
                            Else
                                .SsnChgFlag = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If Not FlagRfu Is Nothing Then
                                ' FlagRfu keeps 9 positions, as in the first layout.
                                .FlagRfu = QSSHPNET.VBStrToHPStr(FlagRfu.PadRight(9), 9).ToCharArray
                            Else
                                .FlagRfu = QSSHPNET.VBStrToHPStr(Space(9), 9).ToCharArray
                            End If
                            ' Amount conversions in this layout also use VarToQDBISignedNum with 7
                            ' and 2. Money fields are therefore encoded identically in both
                            ' outputs.
                            .FedGross = QSSHPNET.VarToQDBISignedNum(FedGross, 7, 2).ToCharArray
                            .FicaGross = QSSHPNET.VarToQDBISignedNum(FicaGross, 7, 2).ToCharArray
                            .Fica = QSSHPNET.VarToQDBISignedNum(Fica, 7, 2).ToCharArray
                            .MedicareGross = QSSHPNET.VarToQDBISignedNum(MedicareGross, 7, 2).ToCharArray
                            .Medicare = QSSHPNET.VarToQDBISignedNum(Medicare, 7, 2).ToCharArray
                            .Fit = QSSHPNET.VarToQDBISignedNum(Fit, 7, 2).ToCharArray
                            .Sit = QSSHPNET.VarToQDBISignedNum(Sit, 7, 2).ToCharArray
                            .Sdi = QSSHPNET.VarToQDBISignedNum(Sdi, 7, 2).ToCharArray
                            .Eic = QSSHPNET.VarToQDBISignedNum(Eic, 7, 2).ToCharArray
                            .CarAmount = QSSHPNET.VarToQDBISignedNum(CarAmount, 7, 2).ToCharArray
                            .FringeOther = QSSHPNET.VarToQDBISignedNum(FringeOther, 7, 2).ToCharArray
                            .NtxGross = QSSHPNET.VarToQDBISignedNum(NtxGross, 7, 2).ToCharArray
                            .Gli = QSSHPNET.VarToQDBISignedNum(Gli, 7, 2).ToCharArray
                            .Sui = QSSHPNET.VarToQDBISignedNum(Sui, 7, 2).ToCharArray
                            .NqpNon457 = QSSHPNET.VarToQDBISignedNum(NqpNon457, 7, 2).ToCharArray
                            .Nqp457 = QSSHPNET.VarToQDBISignedNum(Nqp457, 7, 2).ToCharArray
                            .Eme = QSSHPNET.VarToQDBISignedNum(Eme, 7, 2).ToCharArray
                            .StateGross = QSSHPNET.VarToQDBISignedNum(StateGross, 7, 2).ToCharArray
                            .RetAddBack = QSSHPNET.VarToQDBISignedNum(RetAddBack, 7, 2).ToCharArray
                            .DepCare = QSSHPNET.VarToQDBISignedNum(DepCare, 7, 2).ToCharArray
                            .LocalGross1 = QSSHPNET.VarToQDBISignedNum(LocalGross1, 7, 2).ToCharArray
                            .LocalTax1 = QSSHPNET.VarToQDBISignedNum(LocalTax1, 7, 2).ToCharArray
                            .LocalGross2 = QSSHPNET.VarToQDBISignedNum(LocalGross2, 7, 2).ToCharArray
                            .LocalTax2 = QSSHPNET.VarToQDBISignedNum(LocalTax2, 7, 2).ToCharArray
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
                            ' The three DC groups and their additional counterparts appear in the
                            ' same code, employee, employer order as above.
                            .DcEmpe = QSSHPNET.VarToQDBISignedNum(DcEmpe, 7, 2).ToCharArray
                            .DcEmpr = QSSHPNET.VarToQDBISignedNum(DcEmpr, 7, 2).ToCharArray
                            If Not AddDcCode1 Is Nothing Then
                                .AddDcCode1 = QSSHPNET.VBStrToHPStr(AddDcCode1.PadRight(1), 1).ToCharArray
                            Else
                                .AddDcCode1 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            .AddDcEmpe1 = QSSHPNET.VarToQDBISignedNum(AddDcEmpe1, 7, 2).ToCharArray
                            .AddDcEmpr1 = QSSHPNET.VarToQDBISignedNum(AddDcEmpr1, 7, 2).ToCharArray
                            If Not AddDcCode2 Is Nothing Then
                                .AddDcCode2 = QSSHPNET.VBStrToHPStr(AddDcCode2.PadRight(1), 1).ToCharArray
                            Else
                                .AddDcCode2 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            .AddDcEmpe2 = QSSHPNET.VarToQDBISignedNum(AddDcEmpe2, 7, 2).ToCharArray
                            .AddDcEmpr2 = QSSHPNET.VarToQDBISignedNum(AddDcEmpr2, 7, 2).ToCharArray
                            If Not AddDcCode3 Is Nothing Then
                                .AddDcCode3 = QSSHPNET.VBStrToHPStr(AddDcCode3.PadRight(1), 1).ToCharArray
                            Else
                                .AddDcCode3 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            .AddDcEmpe3 = QSSHPNET.VarToQDBISignedNum(AddDcEmpe3, 7, 2).ToCharArray
                            .AddDcEmpr3 = QSSHPNET.VarToQDBISignedNum(AddDcEmpr3, 7, 2).ToCharArray
                            .SickPay = QSSHPNET.VarToQDBISignedNum(SickPay, 7, 2).ToCharArray
                            .Ret1Ts = QSSHPNET.VarToQDBISignedNum(Ret1Ts, 7, 2).ToCharArray
                            .Ret2Ts = QSSHPNET.VarToQDBISignedNum(Ret2Ts, 7, 2).ToCharArray
                            .Ret3Ts = QSSHPNET.VarToQDBISignedNum(Ret3Ts, 7, 2).ToCharArray
                            .Section125 = QSSHPNET.VarToQDBISignedNum(Section125, 7, 2).ToCharArray
                            .OtherNtx = QSSHPNET.VarToQDBISignedNum(OtherNtx, 7, 2).ToCharArray
                            .UncollOasdi = QSSHPNET.VarToQDBISignedNum(UncollOasdi, 7, 2).ToCharArray
                            .UncollMedi = QSSHPNET.VarToQDBISignedNum(UncollMedi, 7, 2).ToCharArray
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
                            .CityGross1 = QSSHPNET.VarToQDBISignedNum(CityGross1, 7, 2).ToCharArray
                            .CityTax1 = QSSHPNET.VarToQDBISignedNum(CityTax1, 7, 2).ToCharArray
                            .CityGross2 = QSSHPNET.VarToQDBISignedNum(CityGross2, 7, 2).ToCharArray
                            .CityTax2 = QSSHPNET.VarToQDBISignedNum(CityTax2, 7, 2).ToCharArray
                            .FitAddbackGross = QSSHPNET.VarToQDBISignedNum(FitAddbackGross, 7, 2).ToCharArray
                            .EmployerHsa = QSSHPNET.VarToQDBISignedNum(EmployerHsa, 7, 2).ToCharArray
                            .SitAddbackGross = QSSHPNET.VarToQDBISignedNum(SitAddbackGross, 7, 2).ToCharArray
                            .Roth401k = QSSHPNET.VarToQDBISignedNum(Roth401k, 7, 2).ToCharArray
                            .Roth403b = QSSHPNET.VarToQDBISignedNum(Roth403b, 7, 2).ToCharArray
                            .EmployerMsa = QSSHPNET.VarToQDBISignedNum(EmployerMsa, 7, 2).ToCharArray
                            .Seber = QSSHPNET.VarToQDBISignedNum(Seber, 7, 2).ToCharArray
                            .AdoptionBen = QSSHPNET.VarToQDBISignedNum(AdoptionBen, 7, 2).ToCharArray
                            .HireExemWages = QSSHPNET.VarToQDBISignedNum(HireExemWages, 7, 2).ToCharArray
                            .EmployerHealth = QSSHPNET.VarToQDBISignedNum(EmployerHealth, 7, 2).ToCharArray
                            .Roth457b = QSSHPNET.VarToQDBISignedNum(Roth457b, 7, 2).ToCharArray
                            .EmployerHealthAdj = QSSHPNET.VarToQDBISignedNum(EmployerHealthAdj, 7, 2).ToCharArray
                            .StateNtxGross = QSSHPNET.VarToQDBISignedNum(StateNtxGross, 7, 2).ToCharArray
                            .StateOtherNtx = QSSHPNET.VarToQDBISignedNum(StateOtherNtx, 7, 2).ToCharArray
                            ' The same four-element requirement on RfuAmt applies to this layout.
                            .RfuAmt_1 = QSSHPNET.VarToQDBISignedNum(RfuAmt(0), 7, 2).ToCharArray
                            .RfuAmt_2 = QSSHPNET.VarToQDBISignedNum(RfuAmt(1), 7, 2).ToCharArray
                            .RfuAmt_3 = QSSHPNET.VarToQDBISignedNum(RfuAmt(2), 7, 2).ToCharArray
                            .RfuAmt_4 = QSSHPNET.VarToQDBISignedNum(RfuAmt(3), 7, 2).ToCharArray
                            If Not SsnChgDiSsn Is Nothing Then
                                .SsnChgDiSsn = QSSHPNET.VBStrToHPStr(SsnChgDiSsn.PadRight(12), 12).ToCharArray
                            Else
                                .SsnChgDiSsn = QSSHPNET.VBStrToHPStr(Space(12), 12).ToCharArray
                            End If
                            ' ActualSsn and Ssn both use width 9 here, as in the other branch.
                            .ActualSsn = QSSHPNET.VarToHPUnsignedNum(ActualSsn, 9, 0).ToCharArray
                            If Not FaUseFlag Is Nothing Then
                                ' The foreign-address fields keep widths 1, 23, 15, 2 and 34 in
                                ' this layout.
                                .FaUseFlag = QSSHPNET.VBStrToHPStr(FaUseFlag.PadRight(1), 1).ToCharArray
                            Else
                                .FaUseFlag = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If Not FaStateProvince Is Nothing Then
                                .FaStateProvince = QSSHPNET.VBStrToHPStr(FaStateProvince.PadRight(23), 23).ToCharArray
                            Else
                                .FaStateProvince = QSSHPNET.VBStrToHPStr(Space(23), 23).ToCharArray
                            End If
                            If Not FaPostalCode Is Nothing Then
                                .FaPostalCode = QSSHPNET.VBStrToHPStr(FaPostalCode.PadRight(15), 15).ToCharArray
                            Else
                                .FaPostalCode = QSSHPNET.VBStrToHPStr(Space(15), 15).ToCharArray
                            End If
                            If Not FaCountryCode Is Nothing Then
                                .FaCountryCode = QSSHPNET.VBStrToHPStr(FaCountryCode.PadRight(2), 2).ToCharArray
                            Else
                                .FaCountryCode = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                            End If
                            If Not FaCountryName Is Nothing Then
                                .FaCountryName = QSSHPNET.VBStrToHPStr(FaCountryName.PadRight(34), 34).ToCharArray
                            Else
                                .FaCountryName = QSSHPNET.VBStrToHPStr(Space(34), 34).ToCharArray
                            End If
                            If Not Rfu Is Nothing Then
                                ' Rfu is padded to 83 and passed with width 83. A Nothing Rfu
                                ' becomes 83 spaces in the final positions of this layout.
                                .Rfu = QSSHPNET.VBStrToHPStr(Rfu.PadRight(83), 83).ToCharArray
                            Else
                                .Rfu = QSSHPNET.VBStrToHPStr(Space(83), 83).ToCharArray
                            End If
                            ' The result is taken from sHPInt, so a caller can tell from the
                            ' format name alone which buffer produced the text.
                            AsString = sHPInt.AsString
                        End With
                    Catch ex As Exception
                        ' The message box text is the same as in the QDBI branch and does not name
                        ' the layout that failed.
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>W2REC18.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        ' The same wrapping applies here: the caller receives an
                        ' ApplicationException whose text carries the original message and stack
                        ' trace, and the members of sHPInt set before the failure are kept.
                        Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>W2REC18.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
            End Select
        End Function
#End Region

    End Structure

#End Region

End Class
