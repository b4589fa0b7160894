Partial Public Class PERPAY
    Partial Structure W2REC21
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Builds one fixed-width record line from this structure's fields. The format string picks
        ''' the layout: "QDBI" fills sQDBIInt, and anything else fills sHPInt. Both branches set the
        ''' same fields in the same order with the same widths, except DiNo and Filler. A field
        ''' added or resized in one branch needs the same change in the other.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            ' Trim and UCase make the match ignore case and surrounding blanks, so " qdbi "
            ' selects the QDBI layout. An empty or unknown format raises nothing and takes the
            ' default layout under Case Else.
            Select Case Trim(UCase(DataFormatString))
                ' The comparison runs on the already trimmed and upper-cased text, so " QDBI" and
                ' "qdbi" both reach this branch, while "Q DBI" or "QDBI1" fall to Case Else and
                ' get the other layout without any error. A misspelled format therefore still
                ' yields a record, and a caller that must have the QDBI shape has to check the
                ' format value itself.
                Case "QDBI"
                    ' Any exception from filling or rendering the record lands in the Catch below,
                    ' including one from a short RfuAmt array.
                    Try
                        ' The With targets the sQDBIInt member of this structure, so the
                        ' assignments below write into that stored record; after a successful call
                        ' sQDBIInt still holds the values just built. If an assignment throws
                        ' partway through, the fields set before it keep their new values and the
                        ' later ones keep whatever they held before, because nothing here puts
                        ' them back.
                        With sQDBIInt
                            ' In this layout DiNo fills three positions through InflateString,
                            ' with "0" as the fill character. The default layout instead writes
                            ' two digits plus a one-digit Filler, so the DiNo line is not
                            ' interchangeable between branches.
                            .DiNo = TELTANORNetBase.QSSHPNET.InflateString(DiNo, 3, "0", False)
                            ' Nine digits, no decimal places. Numeric fields get no Nothing check,
                            ' unlike the text fields, so how an empty value comes out is left to
                            ' VarToHPUnsignedNum.
                            .Ssn = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(Ssn, 9, 0)
                            ' Every text field follows this pattern. Calling PadRight on Nothing
                            ' would throw NullReferenceException, so the Nothing branch supplies
                            ' spaces of the field width instead. An empty string pads to the same
                            ' spaces, so Nothing and "" give identical output.
                            If EmpType Is Nothing Then
                                ' This is the first of the one-position text fields. A
                                ' single-character value such as "A" already fills the width, so
                                ' PadRight(1) leaves it unchanged and it reaches VBStrToHPStr as
                                ' given.
                                .EmpType = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            Else
                                ' PadRight only lengthens. For width 1, "" becomes " " and "AB"
                                ' stays "AB". A value longer than its field reaches VBStrToHPStr
                                ' at full length, and only the second argument carries the field
                                ' width.
                                .EmpType = TELTANORNetBase.QSSHPNET.VBStrToHPStr(EmpType.PadRight(1), 1)
                            End If
                            ' Six digits, no decimal places, and no Nothing check.
                            .ExtrefNo = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(ExtrefNo, 6, 0)
                            ' TaxYear is handled as four characters of text, not as a number. A
                            ' short value is padded on the right with blanks and never zero-filled
                            ' on the left, so "99" becomes "99" followed by two spaces.
                            If TaxYear Is Nothing Then
                                .TaxYear = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                            Else
                                ' Nothing here checks that TaxYear holds digits, so any four
                                ' characters the caller stored, letters included, reach the record
                                ' unchanged apart from the right padding.
                                .TaxYear = TELTANORNetBase.QSSHPNET.VBStrToHPStr(TaxYear.PadRight(4), 4)
                            End If
                            ' No width is passed here; VBDateToHPUnsignedNum alone decides the
                            ' width and date form of this field.
                            .DateChanged = TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(DateChanged)
                            If LastName Is Nothing Then
                                .LastName = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(20), 20)
                            Else
                                ' Example: a last name "ABC" becomes "ABC" followed by 17 spaces,
                                ' 20 characters in all. Each text field names its width three
                                ' times (Space, PadRight and the last argument), and a width
                                ' change has to touch all of them in both branches.
                                .LastName = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LastName.PadRight(20), 20)
                            End If
                            ' FirstName, Mi and Suffix follow LastName with widths 12, 2 and 4.
                            ' Together with LastName's 20 the four name fields take 38 positions,
                            ' and each is padded on its own, so a blank FirstName still yields 12
                            ' spaces between the other name fields.
                            If FirstName Is Nothing Then
                                .FirstName = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(12), 12)
                            Else
                                ' A first name of exactly 12 characters passes PadRight(12)
                                ' untouched; one of 5 characters gains 7 trailing spaces to reach
                                ' 12.
                                .FirstName = TELTANORNetBase.QSSHPNET.VBStrToHPStr(FirstName.PadRight(12), 12)
                            End If
                            ' Mi takes two positions. A one-character value such as "Q" becomes
                            ' "Q" and one space, and Nothing becomes two spaces.
                            If Mi Is Nothing Then
                                .Mi = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            Else
                                .Mi = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Mi.PadRight(2), 2)
                            End If
                            ' Suffix is copied as given. SuffixIsValid, further down, is a
                            ' separate field that this method copies on its own and never derives
                            ' from Suffix, so the two can disagree in the output.
                            If Suffix Is Nothing Then
                                .Suffix = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                            Else
                                .Suffix = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Suffix.PadRight(4), 4)
                            End If
                            ' Street, City, State, ZipCode, ZipDash and ZipExt have widths 30, 18,
                            ' 2, 5, 1 and 4, which adds up to 60 positions for the address. A
                            ' 7-character street value gains 23 trailing spaces to fill its 30.
                            If Street Is Nothing Then
                                .Street = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(30), 30)
                            Else
                                .Street = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Street.PadRight(30), 30)
                            End If
                            If City Is Nothing Then
                                .City = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(18), 18)
                            Else
                                .City = TELTANORNetBase.QSSHPNET.VBStrToHPStr(City.PadRight(18), 18)
                            End If
                            ' State here and StateCode further down are two separate two-position
                            ' text fields; each is copied from its own member with no check that
                            ' they agree.
                            If State Is Nothing Then
                                .State = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            Else
                                .State = TELTANORNetBase.QSSHPNET.VBStrToHPStr(State.PadRight(2), 2)
                            End If
                            ' ZipCode is text, so leading zeros in the stored value survive as
                            ' they are and nothing adds them: a four-character value "0123"
                            ' becomes "0123" plus one space, not "00123".
                            If ZipCode Is Nothing Then
                                .ZipCode = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(5), 5)
                            Else
                                .ZipCode = TELTANORNetBase.QSSHPNET.VBStrToHPStr(ZipCode.PadRight(5), 5)
                            End If
                            ' ZipDash, ZipCode and ZipExt are copied independently. The code does
                            ' not insert a dash when ZipExt is set or clear it when ZipExt is
                            ' empty, so a stored "-" with ZipExt Nothing gives a dash followed by
                            ' four spaces.
                            If ZipDash Is Nothing Then
                                .ZipDash = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            Else
                                .ZipDash = TELTANORNetBase.QSSHPNET.VBStrToHPStr(ZipDash.PadRight(1), 1)
                            End If
                            If ZipExt Is Nothing Then
                                .ZipExt = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                            Else
                                .ZipExt = TELTANORNetBase.QSSHPNET.VBStrToHPStr(ZipExt.PadRight(4), 4)
                            End If
                            ' PcNo, RetSystem, PayLoc and PayLoc2 are plain text codes of widths
                            ' 2, 2, 4 and 4. Only the format argument is upper-cased in this
                            ' method, so lower-case codes reach the record exactly as stored.
                            If PcNo Is Nothing Then
                                .PcNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            Else
                                .PcNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PcNo.PadRight(2), 2)
                            End If
                            If RetSystem Is Nothing Then
                                .RetSystem = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            Else
                                .RetSystem = TELTANORNetBase.QSSHPNET.VBStrToHPStr(RetSystem.PadRight(2), 2)
                            End If
                            If PayLoc Is Nothing Then
                                ' PayLoc and PayLoc2 share the width 4 but are padded separately;
                                ' a Nothing PayLoc gives four spaces even when PayLoc2 holds a
                                ' value.
                                .PayLoc = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                            Else
                                .PayLoc = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PayLoc.PadRight(4), 4)
                            End If
                            If PayLoc2 Is Nothing Then
                                .PayLoc2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                            Else
                                .PayLoc2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PayLoc2.PadRight(4), 4)
                            End If
                            ' BirthYear follows the same text rule as TaxYear: four positions,
                            ' right-padded, no digit check and no zero fill, so "7" becomes "7"
                            ' and three spaces.
                            If BirthYear Is Nothing Then
                                .BirthYear = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                            Else
                                .BirthYear = TELTANORNetBase.QSSHPNET.VBStrToHPStr(BirthYear.PadRight(4), 4)
                            End If
                            ' ExemSit takes two positions; an empty ExemSit and a Nothing ExemSit
                            ' both end up as two spaces.
                            If ExemSit Is Nothing Then
                                .ExemSit = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            Else
                                .ExemSit = TELTANORNetBase.QSSHPNET.VBStrToHPStr(ExemSit.PadRight(2), 2)
                            End If
                            If EmpInfoRfu Is Nothing Then
                                .EmpInfoRfu = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(36), 36)
                            Else
                                ' EmpInfoRfu takes any text the caller stored and gives it 36
                                ' positions with no field-specific handling. A 10-character value
                                ' gains 26 trailing spaces.
                                .EmpInfoRfu = TELTANORNetBase.QSSHPNET.VBStrToHPStr(EmpInfoRfu.PadRight(36), 36)
                            End If
                            ' ControlDi is three digits in both layouts, unlike DiNo, whose shape
                            ' differs between them.
                            .ControlDi = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(ControlDi, 3, 0)
                            ' ControlSeq pairs with the numeric ControlDi above but is text of
                            ' width 5, so a value "12" becomes "12" followed by three spaces
                            ' rather than being zero-filled on the left.
                            If ControlSeq Is Nothing Then
                                .ControlSeq = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(5), 5)
                            Else
                                .ControlSeq = TELTANORNetBase.QSSHPNET.VBStrToHPStr(ControlSeq.PadRight(5), 5)
                            End If
                            ' StateCode is its own two-position field and is not taken from State;
                            ' a record can carry a blank StateCode beside a filled State.
                            If StateCode Is Nothing Then
                                .StateCode = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            Else
                                .StateCode = TELTANORNetBase.QSSHPNET.VBStrToHPStr(StateCode.PadRight(2), 2)
                            End If
                            ' Each one-character flag from here through SuppressW2Print and
                            ' SsnChgFlag takes a single position; Nothing or "" becomes one space.
                            If HandEnteredFlag Is Nothing Then
                                .HandEnteredFlag = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            Else
                                .HandEnteredFlag = TELTANORNetBase.QSSHPNET.VBStrToHPStr(HandEnteredFlag.PadRight(1), 1)
                            End If
                            If RetFlag Is Nothing Then
                                .RetFlag = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            Else
                                .RetFlag = TELTANORNetBase.QSSHPNET.VBStrToHPStr(RetFlag.PadRight(1), 1)
                            End If
                            If SsnFlag Is Nothing Then
                                .SsnFlag = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            Else
                                .SsnFlag = TELTANORNetBase.QSSHPNET.VBStrToHPStr(SsnFlag.PadRight(1), 1)
                            End If
                            If W23pSlFlag Is Nothing Then
                                .W23pSlFlag = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            Else
                                .W23pSlFlag = TELTANORNetBase.QSSHPNET.VBStrToHPStr(W23pSlFlag.PadRight(1), 1)
                            End If
                            If RetplanFlag Is Nothing Then
                                .RetplanFlag = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            Else
                                .RetplanFlag = TELTANORNetBase.QSSHPNET.VBStrToHPStr(RetplanFlag.PadRight(1), 1)
                            End If
                            If StatEmployee Is Nothing Then
                                .StatEmployee = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            Else
                                .StatEmployee = TELTANORNetBase.QSSHPNET.VBStrToHPStr(StatEmployee.PadRight(1), 1)
                            End If
                            If RecordSource Is Nothing Then
                                .RecordSource = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            Else
                                .RecordSource = TELTANORNetBase.QSSHPNET.VBStrToHPStr(RecordSource.PadRight(1), 1)
                            End If
                            ' StateGrossIsValid is copied from its member, not computed from the
                            ' StateGross amount set later, so changing StateGross alone does not
                            ' change this flag in the output.
                            If StateGrossIsValid Is Nothing Then
                                .StateGrossIsValid = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            Else
                                .StateGrossIsValid = TELTANORNetBase.QSSHPNET.VBStrToHPStr(StateGrossIsValid.PadRight(1), 1)
                            End If
                            If SuffixIsValid Is Nothing Then
                                .SuffixIsValid = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            Else
                                .SuffixIsValid = TELTANORNetBase.QSSHPNET.VBStrToHPStr(SuffixIsValid.PadRight(1), 1)
                            End If
                            ' SuppressW2Print is only copied into the record. It does not stop
                            ' this method, which builds and returns the full line whatever the
                            ' flag holds.
                            If SuppressW2Print Is Nothing Then
                                .SuppressW2Print = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            Else
                                .SuppressW2Print = TELTANORNetBase.QSSHPNET.VBStrToHPStr(SuppressW2Print.PadRight(1), 1)
                            End If
                            ' SsnChgFlag, SsnChgDiSsn and ActualSsn are each copied from their own
                            ' members. The method does not cross-check them, so a set flag with a
                            ' blank SsnChgDiSsn is written as it stands.
                            If SsnChgFlag Is Nothing Then
                                .SsnChgFlag = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            Else
                                .SsnChgFlag = TELTANORNetBase.QSSHPNET.VBStrToHPStr(SsnChgFlag.PadRight(1), 1)
                            End If
                            ' FlagRfu closes the flag group. The eleven single-position flags from
                            ' HandEnteredFlag to SsnChgFlag plus these nine positions make 20 in
                            ' all, and Nothing here gives nine spaces.
                            If FlagRfu Is Nothing Then
                                .FlagRfu = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(9), 9)
                            Else
                                .FlagRfu = TELTANORNetBase.QSSHPNET.VBStrToHPStr(FlagRfu.PadRight(9), 9)
                            End If
                            ' Every amount in this record goes through VarToQDBISignedNum with the
                            ' arguments 7 and 2. The default layout uses the same call and
                            ' arguments, so a change to that encoding changes both outputs.
                            .FedGross = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(FedGross, 7, 2)
                            ' Each amount is converted on its own. Nothing here checks that Fica
                            ' relates to FicaGross or Medicare to MedicareGross, so any total or
                            ' limit rule has to hold before AsString is called.
                            .FicaGross = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(FicaGross, 7, 2)
                            .Fica = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Fica, 7, 2)
                            .MedicareGross = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(MedicareGross, 7, 2)
                            .Medicare = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Medicare, 7, 2)
                            .Fit = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Fit, 7, 2)
                            .Sit = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Sit, 7, 2)
                            .Sdi = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Sdi, 7, 2)
                            .Eic = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Eic, 7, 2)
                            ' CarAmount and FringeOther are separate members and are not summed
                            ' into any gross figure here; each is encoded exactly as stored.
                            .CarAmount = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(CarAmount, 7, 2)
                            .FringeOther = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(FringeOther, 7, 2)
                            .NtxGross = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(NtxGross, 7, 2)
                            .Gli = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Gli, 7, 2)
                            .Sui = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Sui, 7, 2)
                            .NqpNon457 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(NqpNon457, 7, 2)
                            .Nqp457 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Nqp457, 7, 2)
                            .Eme = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Eme, 7, 2)
                            .StateGross = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(StateGross, 7, 2)
                            .RetAddBack = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(RetAddBack, 7, 2)
                            .DepCare = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(DepCare, 7, 2)
                            ' LocalGross1 and LocalTax1, then LocalGross2 and LocalTax2, are
                            ' paired only by their numbers. The codes LocalCode1 and LocalCode2
                            ' come after all four amounts in this sequence of statements.
                            .LocalGross1 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(LocalGross1, 7, 2)
                            .LocalTax1 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(LocalTax1, 7, 2)
                            .LocalGross2 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(LocalGross2, 7, 2)
                            .LocalTax2 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(LocalTax2, 7, 2)
                            ' LocalCode1 is a two-position text code. No check ties it to
                            ' LocalGross1 or LocalTax1, so nonzero local amounts with a Nothing
                            ' code produce two spaces in the code field.
                            If LocalCode1 Is Nothing Then
                                .LocalCode1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            Else
                                .LocalCode1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LocalCode1.PadRight(2), 2)
                            End If
                            If LocalCode2 Is Nothing Then
                                .LocalCode2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            Else
                                .LocalCode2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LocalCode2.PadRight(2), 2)
                            End If
                            ' DcCode and the two amounts after it form a group of one one-position
                            ' code followed by DcEmpe and DcEmpr. The same shape repeats for
                            ' AddDcCode1, AddDcCode2 and AddDcCode3, so a new group needs new
                            ' fields in both structures and both branches.
                            If DcCode Is Nothing Then
                                .DcCode = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            Else
                                .DcCode = TELTANORNetBase.QSSHPNET.VBStrToHPStr(DcCode.PadRight(1), 1)
                            End If
                            .DcEmpe = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(DcEmpe, 7, 2)
                            .DcEmpr = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(DcEmpr, 7, 2)
                            ' AddDcCode1 is padded to one position like DcCode; an empty code
                            ' still leaves AddDcEmpe1 and AddDcEmpr1 to be encoded from their own
                            ' members.
                            If AddDcCode1 Is Nothing Then
                                .AddDcCode1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            Else
                                .AddDcCode1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(AddDcCode1.PadRight(1), 1)
                            End If
                            .AddDcEmpe1 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(AddDcEmpe1, 7, 2)
                            .AddDcEmpr1 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(AddDcEmpr1, 7, 2)
                            If AddDcCode2 Is Nothing Then
                                .AddDcCode2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            Else
                                .AddDcCode2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(AddDcCode2.PadRight(1), 1)
                            End If
                            .AddDcEmpe2 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(AddDcEmpe2, 7, 2)
                            .AddDcEmpr2 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(AddDcEmpr2, 7, 2)
                            If AddDcCode3 Is Nothing Then
                                .AddDcCode3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            Else
                                .AddDcCode3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(AddDcCode3.PadRight(1), 1)
                            End If
                            .AddDcEmpe3 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(AddDcEmpe3, 7, 2)
                            .AddDcEmpr3 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(AddDcEmpr3, 7, 2)
                            ' The eight amounts from SickPay to UncollMedi go through the same
                            ' VarToQDBISignedNum call with 7 and 2, so a change to those arguments
                            ' would have to be made for each of them and again in the default
                            ' branch.
                            .SickPay = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(SickPay, 7, 2)
                            .Ret1Ts = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Ret1Ts, 7, 2)
                            .Ret2Ts = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Ret2Ts, 7, 2)
                            .Ret3Ts = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Ret3Ts, 7, 2)
                            .Section125 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Section125, 7, 2)
                            .OtherNtx = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(OtherNtx, 7, 2)
                            .UncollOasdi = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(UncollOasdi, 7, 2)
                            .UncollMedi = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(UncollMedi, 7, 2)
                            ' CityCode1 and CityCode2 are two-position text codes. CityGross1 with
                            ' CityTax1 and CityGross2 with CityTax2 carry the amounts numbered to
                            ' match, and no check ties a code to its amounts.
                            If CityCode1 Is Nothing Then
                                .CityCode1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            Else
                                .CityCode1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(CityCode1.PadRight(2), 2)
                            End If
                            If CityCode2 Is Nothing Then
                                .CityCode2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            Else
                                .CityCode2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(CityCode2.PadRight(2), 2)
                            End If
                            .CityGross1 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(CityGross1, 7, 2)
                            .CityTax1 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(CityTax1, 7, 2)
                            .CityGross2 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(CityGross2, 7, 2)
                            .CityTax2 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(CityTax2, 7, 2)
                            ' FitAddbackGross, SitAddbackGross and the earlier RetAddBack are
                            ' three separate members; none is computed from another here.
                            .FitAddbackGross = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(FitAddbackGross, 7, 2)
                            .EmployerHsa = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(EmployerHsa, 7, 2)
                            .SitAddbackGross = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(SitAddbackGross, 7, 2)
                            .Roth401k = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Roth401k, 7, 2)
                            .Roth403b = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Roth403b, 7, 2)
                            .EmployerMsa = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(EmployerMsa, 7, 2)
                            .Seber = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Seber, 7, 2)
                            .AdoptionBen = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(AdoptionBen, 7, 2)
                            .HireExemWages = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(HireExemWages, 7, 2)
                            .EmployerHealth = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(EmployerHealth, 7, 2)
                            .Roth457b = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Roth457b, 7, 2)
                            ' EmployerHealthAdj is encoded as its own amount. It is not added to
                            ' or subtracted from EmployerHealth before writing.
                            .EmployerHealthAdj = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(EmployerHealthAdj, 7, 2)
                            ' StateNtxGross and StateOtherNtx are separate from the earlier
                            ' NtxGross and OtherNtx; each pair is copied from its own members.
                            .StateNtxGross = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(StateNtxGross, 7, 2)
                            .StateOtherNtx = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(StateOtherNtx, 7, 2)
                            ' RfuAmt is read at indexes 0 through 3, so the array must exist and
                            ' hold at least four elements. A Nothing array or a shorter one throws
                            ' inside the Try and surfaces as the ApplicationException below.
                            ' Elements past index 3 are never written.
                            .RfuAmt_1 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(RfuAmt(0), 7, 2)
                            .RfuAmt_2 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(RfuAmt(1), 7, 2)
                            .RfuAmt_3 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(RfuAmt(2), 7, 2)
                            .RfuAmt_4 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(RfuAmt(3), 7, 2)
                            ' SsnChgDiSsn is text of width 12, unlike Ssn and ActualSsn, which are
                            ' numeric with width 9. A nine-character value stored here gains three
                            ' trailing spaces.
                            If SsnChgDiSsn Is Nothing Then
                                .SsnChgDiSsn = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(12), 12)
                            Else
                                .SsnChgDiSsn = TELTANORNetBase.QSSHPNET.VBStrToHPStr(SsnChgDiSsn.PadRight(12), 12)
                            End If
                            ' ActualSsn is encoded like Ssn, nine digits with no decimals, and
                            ' also has no Nothing check.
                            .ActualSsn = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(ActualSsn, 9, 0)
                            ' FaUseFlag starts a group with widths 1, 23, 15, 2 and 34, 75
                            ' positions in all. The flag is only copied: the domestic address
                            ' fields above and the Fa fields here are both written on every call,
                            ' whatever the flag holds.
                            If FaUseFlag Is Nothing Then
                                .FaUseFlag = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            Else
                                .FaUseFlag = TELTANORNetBase.QSSHPNET.VBStrToHPStr(FaUseFlag.PadRight(1), 1)
                            End If
                            If FaStateProvince Is Nothing Then
                                ' FaStateProvince has 23 positions; a 9-character value gains 14
                                ' trailing spaces.
                                .FaStateProvince = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(23), 23)
                            Else
                                .FaStateProvince = TELTANORNetBase.QSSHPNET.VBStrToHPStr(FaStateProvince.PadRight(23), 23)
                            End If
                            ' FaPostalCode is text of width 15, so letters, spaces or a dash
                            ' inside the stored value pass through unchanged and only trailing
                            ' blanks are added.
                            If FaPostalCode Is Nothing Then
                                .FaPostalCode = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(15), 15)
                            Else
                                .FaPostalCode = TELTANORNetBase.QSSHPNET.VBStrToHPStr(FaPostalCode.PadRight(15), 15)
                            End If
                            If FaCountryCode Is Nothing Then
                                .FaCountryCode = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            Else
                                .FaCountryCode = TELTANORNetBase.QSSHPNET.VBStrToHPStr(FaCountryCode.PadRight(2), 2)
                            End If
                            If FaCountryName Is Nothing Then
                                ' FaCountryName is 34 positions and FaCountryCode above is 2; the
                                ' two are filled separately, and a code does not fill in a missing
                                ' name.
                                .FaCountryName = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(34), 34)
                            Else
                                .FaCountryName = TELTANORNetBase.QSSHPNET.VBStrToHPStr(FaCountryName.PadRight(34), 34)
                            End If
                            If Rfu Is Nothing Then
                                .Rfu = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(36), 83)
                            Else
                                .Rfu = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Rfu.PadRight(36), 83)
                            End If
                            ' The Return exits both the With and the Try. The Catch runs only if a
                            ' field assignment above or AsString itself throws.
                            Return sQDBIInt.AsString
                        End With
                    Catch ex As Exception
                        ' The message box is modal, so the exception below is raised only after
                        ' the box is closed.
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>W2REC21.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        ' The original exception's message and stack trace travel only as text. It
                        ' is not attached as InnerException, so callers see ApplicationException
                        ' whatever the cause and cannot catch by the original type.
                        Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>W2REC21.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
                ' Default layout, used for every format value other than "QDBI" after trimming and
                ' upper-casing.
                Case Else
                    ' This branch has its own Try and Catch. An exception raised while filling
                    ' sQDBIInt never reaches this handler, and the two handlers produce the same
                    ' message text.
                    Try
                        ' sHPInt is a different member from sQDBIInt, so building this layout
                        ' leaves the stored QDBI record untouched. After calls in both formats
                        ' each member holds its own last-built values.
                        With sHPInt
                            ' Here DiNo is two digits and Filler adds one more digit after it,
                            ' where the QDBI layout writes a single three-position DiNo.
                            .DiNo = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(DiNo, 2, 0)
                            ' Filler is read from this structure's own Filler member with a width
                            ' of one digit. The QDBI branch never reads Filler, so its value
                            ' affects only this layout.
                            .Filler = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(Filler, 1, 0)
                            .Ssn = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(Ssn, 9, 0)
                            ' The text fields below use the same Nothing/PadRight pattern and the
                            ' same widths as the QDBI branch.
                            If EmpType Is Nothing Then
                                .EmpType = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            Else
                                .EmpType = TELTANORNetBase.QSSHPNET.VBStrToHPStr(EmpType.PadRight(1), 1)
                            End If
                            ' ExtrefNo keeps the same six-digit encoding as the QDBI branch.
                            .ExtrefNo = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(ExtrefNo, 6, 0)
                            If TaxYear Is Nothing Then
                                .TaxYear = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                            Else
                                .TaxYear = TELTANORNetBase.QSSHPNET.VBStrToHPStr(TaxYear.PadRight(4), 4)
                            End If
                            ' Neither branch passes a width or format for DateChanged, so both
                            ' layouts share one date form; a change inside the helper changes both
                            ' records together.
                            .DateChanged = TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(DateChanged)
                            If LastName Is Nothing Then
                                .LastName = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(20), 20)
                            Else
                                .LastName = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LastName.PadRight(20), 20)
                            End If
                            If FirstName Is Nothing Then
                                .FirstName = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(12), 12)
                            Else
                                .FirstName = TELTANORNetBase.QSSHPNET.VBStrToHPStr(FirstName.PadRight(12), 12)
                            End If
                            If Mi Is Nothing Then
                                .Mi = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            Else
                                .Mi = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Mi.PadRight(2), 2)
                            End If
                            If Suffix Is Nothing Then
                                .Suffix = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                            Else
                                .Suffix = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Suffix.PadRight(4), 4)
                            End If
                            ' The address block here has the same widths as the QDBI branch, 30,
                            ' 18, 2, 5, 1 and 4, for 60 positions in all.
                            If Street Is Nothing Then
                                .Street = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(30), 30)
                            Else
                                .Street = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Street.PadRight(30), 30)
                            End If
                            If City Is Nothing Then
                                .City = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(18), 18)
                            Else
                                .City = TELTANORNetBase.QSSHPNET.VBStrToHPStr(City.PadRight(18), 18)
                            End If
                            If State Is Nothing Then
                                .State = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            Else
                                .State = TELTANORNetBase.QSSHPNET.VBStrToHPStr(State.PadRight(2), 2)
                            End If
                            If ZipCode Is Nothing Then
                                .ZipCode = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(5), 5)
                            Else
                                .ZipCode = TELTANORNetBase.QSSHPNET.VBStrToHPStr(ZipCode.PadRight(5), 5)
                            End If
                            If ZipDash Is Nothing Then
                                .ZipDash = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            Else
                                .ZipDash = TELTANORNetBase.QSSHPNET.VBStrToHPStr(ZipDash.PadRight(1), 1)
                            End If
                            If ZipExt Is Nothing Then
                                .ZipExt = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                            Else
                                .ZipExt = TELTANORNetBase.QSSHPNET.VBStrToHPStr(ZipExt.PadRight(4), 4)
                            End If
                            If PcNo Is Nothing Then
                                .PcNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            Else
                                .PcNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PcNo.PadRight(2), 2)
                            End If
                            If RetSystem Is Nothing Then
                                .RetSystem = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            Else
                                .RetSystem = TELTANORNetBase.QSSHPNET.VBStrToHPStr(RetSystem.PadRight(2), 2)
                            End If
                            If PayLoc Is Nothing Then
                                .PayLoc = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                            Else
                                .PayLoc = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PayLoc.PadRight(4), 4)
                            End If
                            If PayLoc2 Is Nothing Then
                                .PayLoc2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                            Else
                                .PayLoc2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PayLoc2.PadRight(4), 4)
                            End If
                            ' BirthYear is four text positions here as well, padded on the right
                            ' with no zero fill.
                            If BirthYear Is Nothing Then
                                .BirthYear = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                            Else
                                .BirthYear = TELTANORNetBase.QSSHPNET.VBStrToHPStr(BirthYear.PadRight(4), 4)
                            End If
                            If ExemSit Is Nothing Then
                                .ExemSit = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            Else
                                .ExemSit = TELTANORNetBase.QSSHPNET.VBStrToHPStr(ExemSit.PadRight(2), 2)
                            End If
                            If EmpInfoRfu Is Nothing Then
                                .EmpInfoRfu = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(36), 36)
                            Else
                                .EmpInfoRfu = TELTANORNetBase.QSSHPNET.VBStrToHPStr(EmpInfoRfu.PadRight(36), 36)
                            End If
                            ' Same three-digit ControlDi as the QDBI branch.
                            .ControlDi = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(ControlDi, 3, 0)
                            ' ControlSeq is text of width 5 in this layout too, so it is
                            ' right-padded with blanks, never zero-filled.
                            If ControlSeq Is Nothing Then
                                .ControlSeq = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(5), 5)
                            Else
                                .ControlSeq = TELTANORNetBase.QSSHPNET.VBStrToHPStr(ControlSeq.PadRight(5), 5)
                            End If
                            If StateCode Is Nothing Then
                                .StateCode = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            Else
                                .StateCode = TELTANORNetBase.QSSHPNET.VBStrToHPStr(StateCode.PadRight(2), 2)
                            End If
                            If HandEnteredFlag Is Nothing Then
                                .HandEnteredFlag = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            Else
                                .HandEnteredFlag = TELTANORNetBase.QSSHPNET.VBStrToHPStr(HandEnteredFlag.PadRight(1), 1)
                            End If
                            If RetFlag Is Nothing Then
                                .RetFlag = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            Else
                                .RetFlag = TELTANORNetBase.QSSHPNET.VBStrToHPStr(RetFlag.PadRight(1), 1)
                            End If
                            If SsnFlag Is Nothing Then
                                .SsnFlag = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            Else
                                .SsnFlag = TELTANORNetBase.QSSHPNET.VBStrToHPStr(SsnFlag.PadRight(1), 1)
                            End If
                            If W23pSlFlag Is Nothing Then
                                .W23pSlFlag = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            Else
                                .W23pSlFlag = TELTANORNetBase.QSSHPNET.VBStrToHPStr(W23pSlFlag.PadRight(1), 1)
                            End If
                            If RetplanFlag Is Nothing Then
                                .RetplanFlag = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            Else
                                .RetplanFlag = TELTANORNetBase.QSSHPNET.VBStrToHPStr(RetplanFlag.PadRight(1), 1)
                            End If
                            If StatEmployee Is Nothing Then
                                .StatEmployee = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            Else
                                .StatEmployee = TELTANORNetBase.QSSHPNET.VBStrToHPStr(StatEmployee.PadRight(1), 1)
                            End If
                            ' RecordSource and the other one-position flags are copied as stored;
                            ' no flag is set or cleared by this method.
                            If RecordSource Is Nothing Then
                                .RecordSource = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            Else
                                .RecordSource = TELTANORNetBase.QSSHPNET.VBStrToHPStr(RecordSource.PadRight(1), 1)
                            End If
                            If StateGrossIsValid Is Nothing Then
                                .StateGrossIsValid = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            Else
                                .StateGrossIsValid = TELTANORNetBase.QSSHPNET.VBStrToHPStr(StateGrossIsValid.PadRight(1), 1)
                            End If
                            If SuffixIsValid Is Nothing Then
                                .SuffixIsValid = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            Else
                                .SuffixIsValid = TELTANORNetBase.QSSHPNET.VBStrToHPStr(SuffixIsValid.PadRight(1), 1)
                            End If
                            If SuppressW2Print Is Nothing Then
                                .SuppressW2Print = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            Else
                                .SuppressW2Print = TELTANORNetBase.QSSHPNET.VBStrToHPStr(SuppressW2Print.PadRight(1), 1)
                            End If
                            If SsnChgFlag Is Nothing Then
                                .SsnChgFlag = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            Else
                                .SsnChgFlag = TELTANORNetBase.QSSHPNET.VBStrToHPStr(SsnChgFlag.PadRight(1), 1)
                            End If
                            If FlagRfu Is Nothing Then
                                .FlagRfu = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(9), 9)
                            Else
                                .FlagRfu = TELTANORNetBase.QSSHPNET.VBStrToHPStr(FlagRfu.PadRight(9), 9)
                            End If
                            ' Amounts here use VarToQDBISignedNum with 7 and 2, the same call as
                            ' the QDBI branch, not an HP helper.
                            .FedGross = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(FedGross, 7, 2)
                            .FicaGross = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(FicaGross, 7, 2)
                            .Fica = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Fica, 7, 2)
                            .MedicareGross = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(MedicareGross, 7, 2)
                            .Medicare = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Medicare, 7, 2)
                            .Fit = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Fit, 7, 2)
                            .Sit = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Sit, 7, 2)
                            .Sdi = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Sdi, 7, 2)
                            .Eic = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Eic, 7, 2)
                            .CarAmount = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(CarAmount, 7, 2)
                            .FringeOther = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(FringeOther, 7, 2)
                            .NtxGross = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(NtxGross, 7, 2)
                            .Gli = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Gli, 7, 2)
                            .Sui = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Sui, 7, 2)
                            .NqpNon457 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(NqpNon457, 7, 2)
                            .Nqp457 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Nqp457, 7, 2)
                            .Eme = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Eme, 7, 2)
                            .StateGross = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(StateGross, 7, 2)
                            .RetAddBack = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(RetAddBack, 7, 2)
                            .DepCare = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(DepCare, 7, 2)
                            .LocalGross1 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(LocalGross1, 7, 2)
                            .LocalTax1 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(LocalTax1, 7, 2)
                            .LocalGross2 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(LocalGross2, 7, 2)
                            .LocalTax2 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(LocalTax2, 7, 2)
                            If LocalCode1 Is Nothing Then
                                .LocalCode1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            Else
                                .LocalCode1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LocalCode1.PadRight(2), 2)
                            End If
                            If LocalCode2 Is Nothing Then
                                .LocalCode2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            Else
                                .LocalCode2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LocalCode2.PadRight(2), 2)
                            End If
                            ' DcCode and the three AddDcCode groups keep the one-code, two-amount
                            ' shape in this branch too; adding a group means adding it in both
                            ' With blocks.
                            If DcCode Is Nothing Then
                                .DcCode = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            Else
                                .DcCode = TELTANORNetBase.QSSHPNET.VBStrToHPStr(DcCode.PadRight(1), 1)
                            End If
                            .DcEmpe = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(DcEmpe, 7, 2)
                            .DcEmpr = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(DcEmpr, 7, 2)
                            If AddDcCode1 Is Nothing Then
                                .AddDcCode1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            Else
                                .AddDcCode1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(AddDcCode1.PadRight(1), 1)
                            End If
                            .AddDcEmpe1 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(AddDcEmpe1, 7, 2)
                            .AddDcEmpr1 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(AddDcEmpr1, 7, 2)
                            If AddDcCode2 Is Nothing Then
                                .AddDcCode2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            Else
                                .AddDcCode2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(AddDcCode2.PadRight(1), 1)
                            End If
                            .AddDcEmpe2 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(AddDcEmpe2, 7, 2)
                            .AddDcEmpr2 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(AddDcEmpr2, 7, 2)
                            If AddDcCode3 Is Nothing Then
                                .AddDcCode3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            Else
                                .AddDcCode3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(AddDcCode3.PadRight(1), 1)
                            End If
                            .AddDcEmpe3 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(AddDcEmpe3, 7, 2)
                            .AddDcEmpr3 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(AddDcEmpr3, 7, 2)
                            .SickPay = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(SickPay, 7, 2)
                            .Ret1Ts = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Ret1Ts, 7, 2)
                            .Ret2Ts = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Ret2Ts, 7, 2)
                            .Ret3Ts = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Ret3Ts, 7, 2)
                            .Section125 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Section125, 7, 2)
                            .OtherNtx = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(OtherNtx, 7, 2)
                            .UncollOasdi = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(UncollOasdi, 7, 2)
                            .UncollMedi = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(UncollMedi, 7, 2)
                            ' The city codes and their numbered amounts are paired only by name,
                            ' exactly as in the QDBI branch.
                            If CityCode1 Is Nothing Then
                                .CityCode1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            Else
                                .CityCode1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(CityCode1.PadRight(2), 2)
                            End If
                            If CityCode2 Is Nothing Then
                                .CityCode2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            Else
                                .CityCode2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(CityCode2.PadRight(2), 2)
                            End If
                            .CityGross1 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(CityGross1, 7, 2)
                            .CityTax1 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(CityTax1, 7, 2)
                            .CityGross2 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(CityGross2, 7, 2)
                            .CityTax2 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(CityTax2, 7, 2)
                            .FitAddbackGross = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(FitAddbackGross, 7, 2)
                            .EmployerHsa = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(EmployerHsa, 7, 2)
                            .SitAddbackGross = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(SitAddbackGross, 7, 2)
                            .Roth401k = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Roth401k, 7, 2)
                            .Roth403b = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Roth403b, 7, 2)
                            .EmployerMsa = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(EmployerMsa, 7, 2)
                            .Seber = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Seber, 7, 2)
                            .AdoptionBen = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(AdoptionBen, 7, 2)
                            .HireExemWages = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(HireExemWages, 7, 2)
                            .EmployerHealth = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(EmployerHealth, 7, 2)
                            .Roth457b = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Roth457b, 7, 2)
                            .EmployerHealthAdj = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(EmployerHealthAdj, 7, 2)
                            .StateNtxGross = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(StateNtxGross, 7, 2)
                            .StateOtherNtx = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(StateOtherNtx, 7, 2)
                            ' Same rule as in the QDBI branch: RfuAmt needs at least four
                            ' elements, or this branch throws into its Catch.
                            .RfuAmt_1 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(RfuAmt(0), 7, 2)
                            .RfuAmt_2 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(RfuAmt(1), 7, 2)
                            .RfuAmt_3 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(RfuAmt(2), 7, 2)
                            .RfuAmt_4 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(RfuAmt(3), 7, 2)
                            If SsnChgDiSsn Is Nothing Then
                                .SsnChgDiSsn = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(12), 12)
                            Else
                                .SsnChgDiSsn = TELTANORNetBase.QSSHPNET.VBStrToHPStr(SsnChgDiSsn.PadRight(12), 12)
                            End If
                            ' Nine digits with no decimals, matching Ssn above.
                            .ActualSsn = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(ActualSsn, 9, 0)
                            If FaUseFlag Is Nothing Then
                                .FaUseFlag = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            Else
                                .FaUseFlag = TELTANORNetBase.QSSHPNET.VBStrToHPStr(FaUseFlag.PadRight(1), 1)
                            End If
                            ' The foreign address group here uses the same widths as the QDBI
                            ' branch: 1, 23, 15, 2 and 34.
                            If FaStateProvince Is Nothing Then
                                .FaStateProvince = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(23), 23)
                            Else
                                .FaStateProvince = TELTANORNetBase.QSSHPNET.VBStrToHPStr(FaStateProvince.PadRight(23), 23)
                            End If
                            If FaPostalCode Is Nothing Then
                                .FaPostalCode = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(15), 15)
                            Else
                                .FaPostalCode = TELTANORNetBase.QSSHPNET.VBStrToHPStr(FaPostalCode.PadRight(15), 15)
                            End If
                            If FaCountryCode Is Nothing Then
                                .FaCountryCode = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            Else
                                .FaCountryCode = TELTANORNetBase.QSSHPNET.VBStrToHPStr(FaCountryCode.PadRight(2), 2)
                            End If
                            If FaCountryName Is Nothing Then
                                .FaCountryName = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(34), 34)
                            Else
                                .FaCountryName = TELTANORNetBase.QSSHPNET.VBStrToHPStr(FaCountryName.PadRight(34), 34)
                            End If
                            ' Rfu is the widest text field in this layout at 83 positions. A
                            ' Nothing value becomes 83 spaces.
                            If Rfu Is Nothing Then
                                .Rfu = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(83), 83)
                            Else
                                ' PadRight(83) turns a 5-character Rfu into those 5 characters
                                ' followed by 78 blanks, and an Rfu of exactly 83 characters
                                ' passes through unchanged.
                                .Rfu = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Rfu.PadRight(83), 83)
                            End If
                            ' sHPInt.AsString builds the line only after every field above is set.
                            ' A throw from any of those assignments skips the return and goes to
                            ' the Catch.
                            Return sHPInt.AsString
                        End With
                    Catch ex As Exception
                        ' Same message box and rethrow as the QDBI branch. The text names the same
                        ' class and structure, so it does not show which layout failed.
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>W2REC21.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        ' Raising here ends AsString. Every successful path returns from inside
                        ' its With block and there is no Return after End Select, so a call either
                        ' yields the built line or ends in this ApplicationException.
                        Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>W2REC21.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
            End Select
        End Function

    End Structure
End Class
