Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY
    Partial Public Structure W2REC20
        Implements IMasterfileRetriever

        ''' <summary>
        ''' Builds one fixed-width record line from this structure. "QDBI" selects the database
        ''' layout. Any other value, including "HP", selects the host layout. Each field
        ''' is encoded into the matching member of sQDBIInt or sHPInt, and that buffer's AsString
        ''' produces the returned line.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            ' sRet is declared without a value and receives text only from the buffer's AsString
            ' at the end of whichever Try block runs. No field text is ever appended to sRet
            ' directly, so everything in the returned line, including its column order, comes from
            ' the buffer and not from the order of the assignments below.
            Dim sRet As String
            ' The format name is matched after upper-casing and trimming, so " qdbi " still
            ' selects the database layout. A misspelled name does not raise an error; it quietly
            ' falls through to the host layout.
            Select Case Trim(UCase(DataFormatString))
                ' Database layout. Apart from DiNo and the Rfu tail, the field widths and
                ' encodings match the host branch below, so a width change here usually needs the
                ' same change there.
                Case "QDBI"
                    ' One Try covers the whole database branch. Any field that fails to encode,
                    ' from DiNo through Rfu, sends control to the single handler below. The
                    ' handler does not clear or reset the sQDBIInt members that were already
                    ' written before the failure, so they keep those values after the exception
                    ' leaves this method.
                    Try
                        ' Inside this With, each assignment target that starts with a dot is a
                        ' member of sQDBIInt. Each unqualified name on the right side is a member
                        ' of this W2REC20. If the leading dot were dropped from a target, the
                        ' value would be assigned back into this structure's own member and the
                        ' buffer's member would keep its old content.
                        With sQDBIInt
                            ' In this layout DiNo is a single three-character field built by
                            ' InflateString with "0" as the fill character. The host layout spends
                            ' the same three characters on a two-digit DiNo plus a one-digit
                            ' Filler.
                            .DiNo = TELTANORNetBase.QSSHPNET.InflateString(DiNo, 3, "0", False).ToCharArray
                            ' Ssn is written as an unsigned number of nine digits with no
                            ' decimals. ActualSsn below uses the same call.
                            .Ssn = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(Ssn, 9, 0).ToCharArray
                            ' Every text field follows this pattern. Nothing becomes blanks of the
                            ' field's width, because calling PadRight on Nothing raises
                            ' NullReferenceException and would abort the whole record. An empty
                            ' string pads to the same blanks, so Nothing and "" produce identical
                            ' output.
                            If EmpType IsNot Nothing Then
                                ' PadRight only adds blanks. A value longer than the width leaves
                                ' this step at full length, so the width passed to VBStrToHPStr is
                                ' the one the layout relies on. Keep both numbers equal when
                                ' resizing a field.
                                .EmpType = TELTANORNetBase.QSSHPNET.VBStrToHPStr(EmpType.PadRight(1), 1).ToCharArray
                            Else
                                ' Each text field uses three numbers that describe the same slot:
                                ' the PadRight count, the Space count in this arm, and the width
                                ' passed to VBStrToHPStr. For EmpType all three are 1. Changing
                                ' only one of them would make the Nothing path and the non-Nothing
                                ' path hand strings of different lengths to VBStrToHPStr.
                                .EmpType = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            ' ExtrefNo is six unsigned digits with no decimals.
                            .ExtrefNo = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(ExtrefNo, 6, 0).ToCharArray
                            ' Example: a TaxYear of "7" reaches VBStrToHPStr as "7" followed by
                            ' three blanks, four characters in all. PadRight pads to a total
                            ' length rather than adding a fixed number of blanks, so a TaxYear
                            ' that already has four characters passes through it unchanged.
                            If TaxYear IsNot Nothing Then
                                ' TaxYear is stored as four characters of text rather than as a
                                ' number, so a short value is padded with trailing blanks instead
                                ' of leading zeros.
                                .TaxYear = TELTANORNetBase.QSSHPNET.VBStrToHPStr(TaxYear.PadRight(4), 4).ToCharArray
                            Else
                                .TaxYear = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                            End If
                            ' DateChanged takes no width argument. Its width and digit order come
                            ' entirely from VBDateToHPUnsignedNum.
                            .DateChanged = TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(DateChanged).ToCharArray
                            ' Example: a LastName of "ABC" has three characters, so PadRight(20)
                            ' appends seventeen blanks. A LastName of exactly twenty characters
                            ' passes through PadRight unchanged. Only the width given to
                            ' VBStrToHPStr bounds a longer value.
                            If LastName IsNot Nothing Then
                                ' Name fields are 20 characters for LastName, 12 for FirstName, 2
                                ' for Mi and 4 for Suffix, 38 in total.
                                .LastName = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LastName.PadRight(20), 20).ToCharArray
                            Else
                                .LastName = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(20), 20).ToCharArray
                            End If
                            ' Each name part is tested for Nothing on its own. For example, a
                            ' present LastName with a Nothing FirstName still yields the LastName
                            ' text padded to 20 characters, followed by twelve blanks for
                            ' FirstName. No name part's encoding depends on any other.
                            If FirstName IsNot Nothing Then
                                ' Example: a FirstName of "ABCDEFGHI" has nine characters, so
                                ' PadRight(12) adds three trailing blanks before encoding.
                                .FirstName = TELTANORNetBase.QSSHPNET.VBStrToHPStr(FirstName.PadRight(12), 12).ToCharArray
                            Else
                                .FirstName = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(12), 12).ToCharArray
                            End If
                            ' Mi is two characters wide, not one. A single initial such as "Q"
                            ' becomes "Q" plus one trailing blank.
                            If Mi IsNot Nothing Then
                                .Mi = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Mi.PadRight(2), 2).ToCharArray
                            Else
                                .Mi = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                            End If
                            ' Suffix is four characters wide, so a value such as "JR" gains two
                            ' trailing blanks. Suffix and SuffixIsValid are each encoded from
                            ' their own member. Nothing here checks one against the other or
                            ' blanks Suffix because of the flag.
                            If Suffix IsNot Nothing Then
                                .Suffix = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Suffix.PadRight(4), 4).ToCharArray
                            Else
                                .Suffix = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                            End If
                            ' The domestic address group adds up to 30 + 18 + 2 + 10 = 60
                            ' characters. The foreign address fields further down are filled on
                            ' every call as well, so both address groups are written into the
                            ' buffer each time.
                            If Street IsNot Nothing Then
                                ' The domestic address takes 30 characters of Street, 18 of City,
                                ' 2 of State, and the ZIP group that follows.
                                .Street = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Street.PadRight(30), 30).ToCharArray
                            Else
                                .Street = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(30), 30).ToCharArray
                            End If
                            ' Example: a City of "ABCDEFGHIJ" has ten characters, so PadRight(18)
                            ' adds eight blanks to reach the City slot width.
                            If City IsNot Nothing Then
                                .City = TELTANORNetBase.QSSHPNET.VBStrToHPStr(City.PadRight(18), 18).ToCharArray
                            Else
                                .City = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(18), 18).ToCharArray
                            End If
                            ' State is the two-character part of the mailing address. StateCode
                            ' further down is a separate two-character member with its own check.
                            ' A one-letter State value gains one trailing blank.
                            If State IsNot Nothing Then
                                .State = TELTANORNetBase.QSSHPNET.VBStrToHPStr(State.PadRight(2), 2).ToCharArray
                            Else
                                .State = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                            End If
                            ' ZipCode is handled as text, not as a number. A value of "123"
                            ' becomes "123" plus two trailing blanks, and no leading zeros are
                            ' added. Nothing here checks that the value contains only digits.
                            If ZipCode IsNot Nothing Then
                                ' The ZIP is three fields: 5 + 1 + 4 = 10 characters. ZipDash is
                                ' stored, not inserted here, so a blank ZipDash leaves a blank
                                ' between ZipCode and ZipExt.
                                .ZipCode = TELTANORNetBase.QSSHPNET.VBStrToHPStr(ZipCode.PadRight(5), 5).ToCharArray
                            Else
                                .ZipCode = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(5), 5).ToCharArray
                            End If
                            If ZipDash IsNot Nothing Then
                                .ZipDash = TELTANORNetBase.QSSHPNET.VBStrToHPStr(ZipDash.PadRight(1), 1).ToCharArray
                            Else
                                .ZipDash = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            ' Example: a ZipExt of "12" becomes "12" followed by two blanks. A
                            ' Nothing ZipExt with a present ZipCode simply leaves four blanks
                            ' after ZipCode and ZipDash.
                            If ZipExt IsNot Nothing Then
                                .ZipExt = TELTANORNetBase.QSSHPNET.VBStrToHPStr(ZipExt.PadRight(4), 4).ToCharArray
                            Else
                                .ZipExt = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                            End If
                            ' PcNo, RetSystem, PayLoc and PayLoc2 take 2 + 2 + 4 + 4 = 12
                            ' characters, all encoded as text. A code that looks numeric keeps
                            ' whatever leading zeros the caller supplied, and a short code is
                            ' padded on the right rather than the left.
                            If PcNo IsNot Nothing Then
                                .PcNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PcNo.PadRight(2), 2).ToCharArray
                            Else
                                .PcNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                            End If
                            ' RetSystem is a two-character text field. RetFlag and RetplanFlag
                            ' further down are separate one-character members. None of the three
                            ' is compared with another or used to decide how the others are
                            ' encoded.
                            If RetSystem IsNot Nothing Then
                                .RetSystem = TELTANORNetBase.QSSHPNET.VBStrToHPStr(RetSystem.PadRight(2), 2).ToCharArray
                            Else
                                .RetSystem = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                            End If
                            ' PayLoc and PayLoc2 share the same four-character width and identical
                            ' handling. Neither value is compared with the other, so two equal
                            ' values are both written as given.
                            If PayLoc IsNot Nothing Then
                                .PayLoc = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PayLoc.PadRight(4), 4).ToCharArray
                            Else
                                .PayLoc = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                            End If
                            If PayLoc2 IsNot Nothing Then
                                .PayLoc2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PayLoc2.PadRight(4), 4).ToCharArray
                            Else
                                .PayLoc2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                            End If
                            ' BirthYear is four characters of text, like TaxYear, not a numeric
                            ' field.
                            If BirthYear IsNot Nothing Then
                                .BirthYear = TELTANORNetBase.QSSHPNET.VBStrToHPStr(BirthYear.PadRight(4), 4).ToCharArray
                            Else
                                .BirthYear = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                            End If
                            ' The employee-information text that runs from PcNo through EmpInfoRfu
                            ' totals 12 + 4 (BirthYear) + 2 (ExemSit) + 36 (EmpInfoRfu) = 54
                            ' characters. A one-character ExemSit gains one trailing blank.
                            If ExemSit IsNot Nothing Then
                                .ExemSit = TELTANORNetBase.QSSHPNET.VBStrToHPStr(ExemSit.PadRight(2), 2).ToCharArray
                            Else
                                .ExemSit = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                            End If
                            If EmpInfoRfu IsNot Nothing Then
                                ' EmpInfoRfu fills 36 characters; Nothing writes 36 blanks.
                                .EmpInfoRfu = TELTANORNetBase.QSSHPNET.VBStrToHPStr(EmpInfoRfu.PadRight(36), 36).ToCharArray
                            Else
                                .EmpInfoRfu = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(36), 36).ToCharArray
                            End If
                            ' ControlDi is three unsigned digits with no decimals, written as a
                            ' number, while ControlSeq below is five characters of text.
                            .ControlDi = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(ControlDi, 3, 0).ToCharArray
                            ' ControlSeq is text. A value of "42" becomes "42" plus three trailing
                            ' blanks. ControlDi, just above, goes through the unsigned-number call
                            ' instead, so the two control fields are encoded in different ways
                            ' even though they sit next to each other.
                            If ControlSeq IsNot Nothing Then
                                .ControlSeq = TELTANORNetBase.QSSHPNET.VBStrToHPStr(ControlSeq.PadRight(5), 5).ToCharArray
                            Else
                                .ControlSeq = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(5), 5).ToCharArray
                            End If
                            ' StateCode is encoded from its own member and is independent of State
                            ' in the address. Both are two characters wide, and neither is filled
                            ' from the other when one of them is Nothing.
                            If StateCode IsNot Nothing Then
                                .StateCode = TELTANORNetBase.QSSHPNET.VBStrToHPStr(StateCode.PadRight(2), 2).ToCharArray
                            Else
                                .StateCode = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                            End If
                            ' The flag fields from here through SsnChgFlag are each one character
                            ' wide. A longer value relies on VBStrToHPStr's width of 1 to fit the
                            ' slot.
                            If HandEnteredFlag IsNot Nothing Then
                                ' The single-character flags are HandEnteredFlag, RetFlag,
                                ' SsnFlag, W23pSlFlag, RetplanFlag, StatEmployee, RecordSource,
                                ' StateGrossIsValid, SuffixIsValid, SuppressW2Print and
                                ' SsnChgFlag. Those are eleven slots. Together with the nine
                                ' characters of FlagRfu, the flag area comes to 20 characters.
                                .HandEnteredFlag = TELTANORNetBase.QSSHPNET.VBStrToHPStr(HandEnteredFlag.PadRight(1), 1).ToCharArray
                            Else
                                .HandEnteredFlag = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If RetFlag IsNot Nothing Then
                                ' Flag values are copied as given. No code here maps true, false
                                ' or any other value to a particular character, so the character
                                ' the caller stored is exactly what VBStrToHPStr receives, after
                                ' padding to one character.
                                .RetFlag = TELTANORNetBase.QSSHPNET.VBStrToHPStr(RetFlag.PadRight(1), 1).ToCharArray
                            Else
                                .RetFlag = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If SsnFlag IsNot Nothing Then
                                ' SsnFlag, SsnChgFlag and SsnChgDiSsn are each encoded from their
                                ' own member. None of them changes how Ssn or ActualSsn is
                                ' written, and both of those always receive the unsigned
                                ' nine-digit call.
                                .SsnFlag = TELTANORNetBase.QSSHPNET.VBStrToHPStr(SsnFlag.PadRight(1), 1).ToCharArray
                            Else
                                .SsnFlag = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If W23pSlFlag IsNot Nothing Then
                                .W23pSlFlag = TELTANORNetBase.QSSHPNET.VBStrToHPStr(W23pSlFlag.PadRight(1), 1).ToCharArray
                            Else
                                .W23pSlFlag = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If RetplanFlag IsNot Nothing Then
                                ' RetplanFlag is independent of RetFlag and RetSystem. The three
                                ' are adjacent in meaning only, and each is encoded solely from
                                ' its own member.
                                .RetplanFlag = TELTANORNetBase.QSSHPNET.VBStrToHPStr(RetplanFlag.PadRight(1), 1).ToCharArray
                            Else
                                .RetplanFlag = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If StatEmployee IsNot Nothing Then
                                .StatEmployee = TELTANORNetBase.QSSHPNET.VBStrToHPStr(StatEmployee.PadRight(1), 1).ToCharArray
                            Else
                                .StatEmployee = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If RecordSource IsNot Nothing Then
                                ' RecordSource is copied like the other flags. A value of "" and a
                                ' value of Nothing both end up as one blank.
                                .RecordSource = TELTANORNetBase.QSSHPNET.VBStrToHPStr(RecordSource.PadRight(1), 1).ToCharArray
                            Else
                                .RecordSource = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If StateGrossIsValid IsNot Nothing Then
                                ' StateGrossIsValid is written as text only. The StateGross amount
                                ' is encoded further down with VarToQDBISignedNum whatever this
                                ' flag holds, so the flag never blanks or skips the amount.
                                .StateGrossIsValid = TELTANORNetBase.QSSHPNET.VBStrToHPStr(StateGrossIsValid.PadRight(1), 1).ToCharArray
                            Else
                                .StateGrossIsValid = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If SuffixIsValid IsNot Nothing Then
                                ' SuffixIsValid is copied into its own slot and does not affect
                                ' the Suffix field above. An invalid mark here still leaves Suffix
                                ' encoded exactly as supplied.
                                .SuffixIsValid = TELTANORNetBase.QSSHPNET.VBStrToHPStr(SuffixIsValid.PadRight(1), 1).ToCharArray
                            Else
                                .SuffixIsValid = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If SuppressW2Print IsNot Nothing Then
                                ' SuppressW2Print is only copied into the line. This method still
                                ' builds and returns the full record when the flag is set, so any
                                ' suppression has to happen in code that reads the flag.
                                .SuppressW2Print = TELTANORNetBase.QSSHPNET.VBStrToHPStr(SuppressW2Print.PadRight(1), 1).ToCharArray
                            Else
                                .SuppressW2Print = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If SsnChgFlag IsNot Nothing Then
                                ' SsnChgFlag is the last of the eleven one-character flags.
                                ' FlagRfu follows as the nine-character block that closes the flag
                                ' area.
                                .SsnChgFlag = TELTANORNetBase.QSSHPNET.VBStrToHPStr(SsnChgFlag.PadRight(1), 1).ToCharArray
                            Else
                                .SsnChgFlag = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If FlagRfu IsNot Nothing Then
                                ' FlagRfu is a nine-character block after the single-character
                                ' flags; Nothing writes nine blanks.
                                .FlagRfu = TELTANORNetBase.QSSHPNET.VBStrToHPStr(FlagRfu.PadRight(9), 9).ToCharArray
                            Else
                                .FlagRfu = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(9), 9).ToCharArray
                            End If
                            ' Every money amount uses VarToQDBISignedNum with 7 and 2 in both
                            ' branches, so host and database lines carry amounts in the same
                            ' signed form. A change in digits or decimals must be made in both
                            ' branches.
                            .FedGross = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(FedGross, 7, 2).ToCharArray
                            ' The amount assignments have no Nothing test, unlike the text fields.
                            ' Each member is passed straight to VarToQDBISignedNum, so how an
                            ' empty or non-numeric value is treated is decided inside that call,
                            ' and a failure there lands in the handler. Each branch makes 62 such
                            ' amount calls, all with 7 and 2.
                            .FicaGross = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(FicaGross, 7, 2).ToCharArray
                            .Fica = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Fica, 7, 2).ToCharArray
                            .MedicareGross = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(MedicareGross, 7, 2).ToCharArray
                            .Medicare = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Medicare, 7, 2).ToCharArray
                            ' Fit and Sit are consecutive amounts with identical arguments.
                            ' Swapping their source members would not raise an error, because both
                            ' slots accept the same encoded form, so a mix-up here shows only in
                            ' the output.
                            .Fit = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Fit, 7, 2).ToCharArray
                            .Sit = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Sit, 7, 2).ToCharArray
                            .Sdi = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Sdi, 7, 2).ToCharArray
                            .Eic = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Eic, 7, 2).ToCharArray
                            .CarAmount = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(CarAmount, 7, 2).ToCharArray
                            .FringeOther = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(FringeOther, 7, 2).ToCharArray
                            ' NtxGross sits in the first amount run. The state counterparts,
                            ' StateNtxGross and StateOtherNtx, are encoded near the end of the
                            ' amounts, so related federal and state figures are not adjacent in
                            ' the buffer.
                            .NtxGross = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(NtxGross, 7, 2).ToCharArray
                            .Gli = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Gli, 7, 2).ToCharArray
                            .Sui = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Sui, 7, 2).ToCharArray
                            .NqpNon457 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(NqpNon457, 7, 2).ToCharArray
                            .Nqp457 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Nqp457, 7, 2).ToCharArray
                            .Eme = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Eme, 7, 2).ToCharArray
                            ' StateGross is encoded here in the middle of the first amount run.
                            ' Its validity flag, StateGrossIsValid, was written earlier in the
                            ' flag area.
                            .StateGross = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(StateGross, 7, 2).ToCharArray
                            .RetAddBack = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(RetAddBack, 7, 2).ToCharArray
                            .DepCare = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(DepCare, 7, 2).ToCharArray
                            ' The local amounts alternate gross and tax: LocalGross1, LocalTax1,
                            ' LocalGross2, LocalTax2. The first set, numbered 1, comes before the
                            ' second, numbered 2.
                            .LocalGross1 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(LocalGross1, 7, 2).ToCharArray
                            .LocalTax1 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(LocalTax1, 7, 2).ToCharArray
                            .LocalGross2 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(LocalGross2, 7, 2).ToCharArray
                            .LocalTax2 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(LocalTax2, 7, 2).ToCharArray
                            ' LocalCode1 and LocalCode2 are two characters each and sit after the
                            ' four local amounts, not next to them.
                            If LocalCode1 IsNot Nothing Then
                                ' LocalCode1 is tied to LocalGross1 and LocalTax1 only by the
                                ' number in its name. No code here checks that a code is present
                                ' when its amounts are nonzero, or the other way round.
                                .LocalCode1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LocalCode1.PadRight(2), 2).ToCharArray
                            Else
                                .LocalCode1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                            End If
                            If LocalCode2 IsNot Nothing Then
                                .LocalCode2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LocalCode2.PadRight(2), 2).ToCharArray
                            Else
                                .LocalCode2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                            End If
                            If DcCode IsNot Nothing Then
                                ' DcCode and the three AddDcCode fields are one character each.
                                ' Each code is followed by its employee and employer amounts in
                                ' that order.
                                .DcCode = TELTANORNetBase.QSSHPNET.VBStrToHPStr(DcCode.PadRight(1), 1).ToCharArray
                            Else
                                .DcCode = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            ' DcEmpe and DcEmpr follow DcCode directly and are encoded whatever
                            ' DcCode holds. A blank code with nonzero amounts is written as is.
                            .DcEmpe = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(DcEmpe, 7, 2).ToCharArray
                            .DcEmpr = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(DcEmpr, 7, 2).ToCharArray
                            If AddDcCode1 IsNot Nothing Then
                                ' The three AddDc groups repeat the DcCode pattern: one code
                                ' character, then an employee amount and an employer amount. That
                                ' makes four groups, each of one text character plus two amounts
                                ' with 7 and 2. Changing the layout of one group means changing
                                ' all four, in both branches.
                                .AddDcCode1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(AddDcCode1.PadRight(1), 1).ToCharArray
                            Else
                                .AddDcCode1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            .AddDcEmpe1 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(AddDcEmpe1, 7, 2).ToCharArray
                            .AddDcEmpr1 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(AddDcEmpr1, 7, 2).ToCharArray
                            If AddDcCode2 IsNot Nothing Then
                                .AddDcCode2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(AddDcCode2.PadRight(1), 1).ToCharArray
                            Else
                                .AddDcCode2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            ' The second additional group, like the first and third, keeps the
                            ' employee amount (Empe) before the employer amount (Empr).
                            .AddDcEmpe2 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(AddDcEmpe2, 7, 2).ToCharArray
                            .AddDcEmpr2 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(AddDcEmpr2, 7, 2).ToCharArray
                            If AddDcCode3 IsNot Nothing Then
                                .AddDcCode3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(AddDcCode3.PadRight(1), 1).ToCharArray
                            Else
                                .AddDcCode3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            .AddDcEmpe3 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(AddDcEmpe3, 7, 2).ToCharArray
                            .AddDcEmpr3 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(AddDcEmpr3, 7, 2).ToCharArray
                            ' SickPay starts a run of eight consecutive amounts: SickPay, Ret1Ts,
                            ' Ret2Ts, Ret3Ts, Section125, OtherNtx, UncollOasdi and UncollMedi. No
                            ' text field sits between them.
                            .SickPay = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(SickPay, 7, 2).ToCharArray
                            .Ret1Ts = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Ret1Ts, 7, 2).ToCharArray
                            .Ret2Ts = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Ret2Ts, 7, 2).ToCharArray
                            .Ret3Ts = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Ret3Ts, 7, 2).ToCharArray
                            .Section125 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Section125, 7, 2).ToCharArray
                            .OtherNtx = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(OtherNtx, 7, 2).ToCharArray
                            .UncollOasdi = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(UncollOasdi, 7, 2).ToCharArray
                            .UncollMedi = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(UncollMedi, 7, 2).ToCharArray
                            ' CityCode1 and CityCode2 come before the four city amounts. This is
                            ' the reverse of the local group, where LocalCode1 and LocalCode2
                            ' follow their amounts. Keep each order as it is when editing either
                            ' group.
                            If CityCode1 IsNot Nothing Then
                                .CityCode1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(CityCode1.PadRight(2), 2).ToCharArray
                            Else
                                .CityCode1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                            End If
                            If CityCode2 IsNot Nothing Then
                                .CityCode2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(CityCode2.PadRight(2), 2).ToCharArray
                            Else
                                .CityCode2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                            End If
                            ' The city amounts alternate gross and tax in the same way as the
                            ' local amounts: CityGross1, CityTax1, CityGross2, CityTax2.
                            .CityGross1 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(CityGross1, 7, 2).ToCharArray
                            .CityTax1 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(CityTax1, 7, 2).ToCharArray
                            .CityGross2 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(CityGross2, 7, 2).ToCharArray
                            .CityTax2 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(CityTax2, 7, 2).ToCharArray
                            ' FitAddbackGross begins the last run of named amounts. That run has
                            ' fourteen members: FitAddbackGross, EmployerHsa, SitAddbackGross,
                            ' Roth401k, Roth403b, EmployerMsa, Seber, AdoptionBen, HireExemWages,
                            ' EmployerHealth, Roth457b, EmployerHealthAdj, StateNtxGross and
                            ' StateOtherNtx.
                            .FitAddbackGross = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(FitAddbackGross, 7, 2).ToCharArray
                            .EmployerHsa = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(EmployerHsa, 7, 2).ToCharArray
                            .SitAddbackGross = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(SitAddbackGross, 7, 2).ToCharArray
                            .Roth401k = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Roth401k, 7, 2).ToCharArray
                            .Roth403b = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Roth403b, 7, 2).ToCharArray
                            .EmployerMsa = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(EmployerMsa, 7, 2).ToCharArray
                            .Seber = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Seber, 7, 2).ToCharArray
                            .AdoptionBen = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(AdoptionBen, 7, 2).ToCharArray
                            .HireExemWages = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(HireExemWages, 7, 2).ToCharArray
                            .EmployerHealth = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(EmployerHealth, 7, 2).ToCharArray
                            .Roth457b = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Roth457b, 7, 2).ToCharArray
                            .EmployerHealthAdj = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(EmployerHealthAdj, 7, 2).ToCharArray
                            .StateNtxGross = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(StateNtxGross, 7, 2).ToCharArray
                            .StateOtherNtx = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(StateOtherNtx, 7, 2).ToCharArray
                            ' RfuAmt must hold at least four elements, read at indexes 0 to 3. A
                            ' shorter array raises IndexOutOfRangeException, and a RfuAmt of
                            ' Nothing raises NullReferenceException; either one ends in the
                            ' message box and ApplicationException below.
                            .RfuAmt_1 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(RfuAmt(0), 7, 2).ToCharArray
                            ' Each member suffix is one more than the zero-based index it reads.
                            ' RfuAmt_2 takes RfuAmt(1), and in general RfuAmt_n takes element n -
                            ' 1. Elements beyond index 3 are never read, so a longer array gives
                            ' the same line as its first four elements would.
                            .RfuAmt_2 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(RfuAmt(1), 7, 2).ToCharArray
                            .RfuAmt_3 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(RfuAmt(2), 7, 2).ToCharArray
                            .RfuAmt_4 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(RfuAmt(3), 7, 2).ToCharArray
                            ' SsnChgDiSsn is padded on the right to twelve characters. A
                            ' nine-character value, for example, gains three trailing blanks
                            ' rather than leading zeros.
                            If SsnChgDiSsn IsNot Nothing Then
                                ' SsnChgDiSsn is twelve characters of text, not a numeric field
                                ' like Ssn, so no digit formatting is applied to it.
                                .SsnChgDiSsn = TELTANORNetBase.QSSHPNET.VBStrToHPStr(SsnChgDiSsn.PadRight(12), 12).ToCharArray
                            Else
                                .SsnChgDiSsn = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(12), 12).ToCharArray
                            End If
                            ' ActualSsn is encoded separately from Ssn with the same nine-digit
                            ' unsigned form, so the two can differ in the output.
                            .ActualSsn = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(ActualSsn, 9, 0).ToCharArray
                            ' The foreign address fields are encoded without looking at
                            ' FaUseFlag's value, just as the domestic fields above were. The flag
                            ' is only copied, so choosing between the two address groups is left
                            ' to whatever reads the line.
                            If FaUseFlag IsNot Nothing Then
                                ' The foreign address group is FaUseFlag (1), FaStateProvince
                                ' (23), FaPostalCode (15), FaCountryCode (2) and FaCountryName
                                ' (34), 75 characters in total.
                                .FaUseFlag = TELTANORNetBase.QSSHPNET.VBStrToHPStr(FaUseFlag.PadRight(1), 1).ToCharArray
                            Else
                                .FaUseFlag = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If FaStateProvince IsNot Nothing Then
                                ' Example: a FaStateProvince of ten characters gains thirteen
                                ' trailing blanks to fill its 23-character slot.
                                .FaStateProvince = TELTANORNetBase.QSSHPNET.VBStrToHPStr(FaStateProvince.PadRight(23), 23).ToCharArray
                            Else
                                .FaStateProvince = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(23), 23).ToCharArray
                            End If
                            If FaPostalCode IsNot Nothing Then
                                ' FaPostalCode is free text of fifteen characters. Unlike the
                                ' domestic ZIP, it is not split into parts or given a separate
                                ' dash field.
                                .FaPostalCode = TELTANORNetBase.QSSHPNET.VBStrToHPStr(FaPostalCode.PadRight(15), 15).ToCharArray
                            Else
                                .FaPostalCode = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(15), 15).ToCharArray
                            End If
                            If FaCountryCode IsNot Nothing Then
                                ' FaCountryCode and FaCountryName are encoded independently. A
                                ' two-character code with a Nothing name still writes 34 blanks
                                ' for the name, and no lookup fills one from the other.
                                .FaCountryCode = TELTANORNetBase.QSSHPNET.VBStrToHPStr(FaCountryCode.PadRight(2), 2).ToCharArray
                            Else
                                .FaCountryCode = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                            End If
                            If FaCountryName IsNot Nothing Then
                                .FaCountryName = TELTANORNetBase.QSSHPNET.VBStrToHPStr(FaCountryName.PadRight(34), 34).ToCharArray
                            Else
                                .FaCountryName = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(34), 34).ToCharArray
                            End If
                            If Rfu IsNot Nothing Then
                                .Rfu = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Rfu.PadRight(36), 83).ToCharArray
                            Else
                                .Rfu = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(36), 83).ToCharArray
                            End If
                            ' The line is read only after every member has been assigned. Any
                            ' failure above jumps to the handler, so a partly built line is never
                            ' returned.
                            sRet = sQDBIInt.AsString
                        End With
                    Catch ex As Exception
                        ' MsgBox is modal, so the rethrow below happens only after someone
                        ' dismisses the dialog. Callers in an unattended run wait on it.
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>W2REC20.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString(), vbOKOnly)
                        ' The new exception carries the original message and stack trace as text
                        ' only. InnerException is not set, so callers cannot catch on the original
                        ' exception type.
                        Throw New System.ApplicationException("Error in public AsString.  Class>PERPAY and structure>W2REC20.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    End Try
                ' Host layout, used for "HP" and for any name other than "QDBI".
                Case Else
                    ' This Try mirrors the database branch. Any field that fails to encode in the
                    ' host layout sends control to the one handler at the end of this branch.
                    Try
                        ' The same dot rule holds for sHPInt: dotted targets are buffer members
                        ' and unqualified names are this structure's members. sHPInt receives a
                        ' Filler assignment that sQDBIInt is never given, so a member added to
                        ' either buffer needs its own assignment in its own branch.
                        With sHPInt
                            ' DiNo is two unsigned digits here, and Filler takes the next one.
                            ' Together they fill the three characters the database layout gives to
                            ' DiNo alone.
                            .DiNo = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(DiNo, 2, 0).ToCharArray
                            ' Filler is written as a one-digit unsigned number, not as blanks, so
                            ' its value shows in the output.
                            .Filler = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(Filler, 1, 0).ToCharArray
                            ' Ssn, ExtrefNo, ControlDi and ActualSsn get the same call with the
                            ' same arguments in both branches. Of the unsigned numeric fields,
                            ' only DiNo and Filler differ between the layouts.
                            .Ssn = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(Ssn, 9, 0).ToCharArray
                            ' Text fields use the same Nothing-to-blanks rule and the same widths
                            ' as the database branch.
                            If EmpType IsNot Nothing Then
                                ' From here on, every text field repeats the database branch's
                                ' width, Nothing test and PadRight count. A width changed in one
                                ' branch and not the other makes the two layouts disagree for that
                                ' field.
                                .EmpType = TELTANORNetBase.QSSHPNET.VBStrToHPStr(EmpType.PadRight(1), 1).ToCharArray
                            Else
                                .EmpType = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            ' ExtrefNo is passed with 6 digits and 0 decimals, as in the database
                            ' branch.
                            .ExtrefNo = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(ExtrefNo, 6, 0).ToCharArray
                            If TaxYear IsNot Nothing Then
                                .TaxYear = TELTANORNetBase.QSSHPNET.VBStrToHPStr(TaxYear.PadRight(4), 4).ToCharArray
                            Else
                                .TaxYear = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                            End If
                            ' Same date encoding as the database branch; the width is fixed inside
                            ' VBDateToHPUnsignedNum.
                            .DateChanged = TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(DateChanged).ToCharArray
                            ' Example, as in the database branch: a LastName of "ABC" becomes
                            ' "ABC" plus seventeen blanks before encoding.
                            If LastName IsNot Nothing Then
                                .LastName = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LastName.PadRight(20), 20).ToCharArray
                            Else
                                .LastName = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(20), 20).ToCharArray
                            End If
                            If FirstName IsNot Nothing Then
                                .FirstName = TELTANORNetBase.QSSHPNET.VBStrToHPStr(FirstName.PadRight(12), 12).ToCharArray
                            Else
                                .FirstName = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(12), 12).ToCharArray
                            End If
                            If Mi IsNot Nothing Then
                                .Mi = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Mi.PadRight(2), 2).ToCharArray
                            Else
                                .Mi = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                            End If
                            If Suffix IsNot Nothing Then
                                .Suffix = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Suffix.PadRight(4), 4).ToCharArray
                            Else
                                .Suffix = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                            End If
                            ' The host domestic address uses the same 60 characters: Street 30,
                            ' City 18, State 2 and the ten-character ZIP group.
                            If Street IsNot Nothing Then
                                .Street = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Street.PadRight(30), 30).ToCharArray
                            Else
                                .Street = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(30), 30).ToCharArray
                            End If
                            If City IsNot Nothing Then
                                .City = TELTANORNetBase.QSSHPNET.VBStrToHPStr(City.PadRight(18), 18).ToCharArray
                            Else
                                .City = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(18), 18).ToCharArray
                            End If
                            If State IsNot Nothing Then
                                .State = TELTANORNetBase.QSSHPNET.VBStrToHPStr(State.PadRight(2), 2).ToCharArray
                            Else
                                .State = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                            End If
                            ' A ZipCode of "123" again becomes "123" plus two trailing blanks. The
                            ' host layout adds no leading zeros either.
                            If ZipCode IsNot Nothing Then
                                .ZipCode = TELTANORNetBase.QSSHPNET.VBStrToHPStr(ZipCode.PadRight(5), 5).ToCharArray
                            Else
                                .ZipCode = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(5), 5).ToCharArray
                            End If
                            If ZipDash IsNot Nothing Then
                                .ZipDash = TELTANORNetBase.QSSHPNET.VBStrToHPStr(ZipDash.PadRight(1), 1).ToCharArray
                            Else
                                .ZipDash = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If ZipExt IsNot Nothing Then
                                .ZipExt = TELTANORNetBase.QSSHPNET.VBStrToHPStr(ZipExt.PadRight(4), 4).ToCharArray
                            Else
                                .ZipExt = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                            End If
                            ' PcNo through PayLoc2 take the same 12 characters of text here as in
                            ' the database layout.
                            If PcNo IsNot Nothing Then
                                .PcNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PcNo.PadRight(2), 2).ToCharArray
                            Else
                                .PcNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                            End If
                            If RetSystem IsNot Nothing Then
                                .RetSystem = TELTANORNetBase.QSSHPNET.VBStrToHPStr(RetSystem.PadRight(2), 2).ToCharArray
                            Else
                                .RetSystem = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                            End If
                            If PayLoc IsNot Nothing Then
                                .PayLoc = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PayLoc.PadRight(4), 4).ToCharArray
                            Else
                                .PayLoc = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                            End If
                            If PayLoc2 IsNot Nothing Then
                                .PayLoc2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PayLoc2.PadRight(4), 4).ToCharArray
                            Else
                                .PayLoc2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                            End If
                            ' Example: a three-character BirthYear gains one trailing blank,
                            ' because the field is text four characters wide in this layout too.
                            If BirthYear IsNot Nothing Then
                                .BirthYear = TELTANORNetBase.QSSHPNET.VBStrToHPStr(BirthYear.PadRight(4), 4).ToCharArray
                            Else
                                .BirthYear = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                            End If
                            If ExemSit IsNot Nothing Then
                                .ExemSit = TELTANORNetBase.QSSHPNET.VBStrToHPStr(ExemSit.PadRight(2), 2).ToCharArray
                            Else
                                .ExemSit = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                            End If
                            ' EmpInfoRfu keeps its 36-character width in this layout, so the
                            ' employee-information text from PcNo through EmpInfoRfu is 54
                            ' characters here as well.
                            If EmpInfoRfu IsNot Nothing Then
                                .EmpInfoRfu = TELTANORNetBase.QSSHPNET.VBStrToHPStr(EmpInfoRfu.PadRight(36), 36).ToCharArray
                            Else
                                .EmpInfoRfu = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(36), 36).ToCharArray
                            End If
                            ' ControlDi is again three unsigned digits, and ControlSeq after it is
                            ' again five characters of text.
                            .ControlDi = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(ControlDi, 3, 0).ToCharArray
                            If ControlSeq IsNot Nothing Then
                                .ControlSeq = TELTANORNetBase.QSSHPNET.VBStrToHPStr(ControlSeq.PadRight(5), 5).ToCharArray
                            Else
                                .ControlSeq = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(5), 5).ToCharArray
                            End If
                            If StateCode IsNot Nothing Then
                                .StateCode = TELTANORNetBase.QSSHPNET.VBStrToHPStr(StateCode.PadRight(2), 2).ToCharArray
                            Else
                                .StateCode = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                            End If
                            ' The host flag area has the same eleven one-character flags plus
                            ' FlagRfu, 20 characters in all, encoded in the same order as in the
                            ' database branch.
                            If HandEnteredFlag IsNot Nothing Then
                                .HandEnteredFlag = TELTANORNetBase.QSSHPNET.VBStrToHPStr(HandEnteredFlag.PadRight(1), 1).ToCharArray
                            Else
                                .HandEnteredFlag = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If RetFlag IsNot Nothing Then
                                .RetFlag = TELTANORNetBase.QSSHPNET.VBStrToHPStr(RetFlag.PadRight(1), 1).ToCharArray
                            Else
                                .RetFlag = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If SsnFlag IsNot Nothing Then
                                .SsnFlag = TELTANORNetBase.QSSHPNET.VBStrToHPStr(SsnFlag.PadRight(1), 1).ToCharArray
                            Else
                                .SsnFlag = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If W23pSlFlag IsNot Nothing Then
                                .W23pSlFlag = TELTANORNetBase.QSSHPNET.VBStrToHPStr(W23pSlFlag.PadRight(1), 1).ToCharArray
                            Else
                                .W23pSlFlag = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If RetplanFlag IsNot Nothing Then
                                .RetplanFlag = TELTANORNetBase.QSSHPNET.VBStrToHPStr(RetplanFlag.PadRight(1), 1).ToCharArray
                            Else
                                .RetplanFlag = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If StatEmployee IsNot Nothing Then
                                .StatEmployee = TELTANORNetBase.QSSHPNET.VBStrToHPStr(StatEmployee.PadRight(1), 1).ToCharArray
                            Else
                                .StatEmployee = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If RecordSource IsNot Nothing Then
                                .RecordSource = TELTANORNetBase.QSSHPNET.VBStrToHPStr(RecordSource.PadRight(1), 1).ToCharArray
                            Else
                                .RecordSource = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If StateGrossIsValid IsNot Nothing Then
                                .StateGrossIsValid = TELTANORNetBase.QSSHPNET.VBStrToHPStr(StateGrossIsValid.PadRight(1), 1).ToCharArray
                            Else
                                .StateGrossIsValid = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If SuffixIsValid IsNot Nothing Then
                                .SuffixIsValid = TELTANORNetBase.QSSHPNET.VBStrToHPStr(SuffixIsValid.PadRight(1), 1).ToCharArray
                            Else
                                .SuffixIsValid = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If SuppressW2Print IsNot Nothing Then
                                .SuppressW2Print = TELTANORNetBase.QSSHPNET.VBStrToHPStr(SuppressW2Print.PadRight(1), 1).ToCharArray
                            Else
                                .SuppressW2Print = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If SsnChgFlag IsNot Nothing Then
                                .SsnChgFlag = TELTANORNetBase.QSSHPNET.VBStrToHPStr(SsnChgFlag.PadRight(1), 1).ToCharArray
                            Else
                                .SsnChgFlag = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            ' FlagRfu is nine characters in both layouts. A value of four
                            ' characters, for example, gains five trailing blanks.
                            If FlagRfu IsNot Nothing Then
                                .FlagRfu = TELTANORNetBase.QSSHPNET.VBStrToHPStr(FlagRfu.PadRight(9), 9).ToCharArray
                            Else
                                .FlagRfu = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(9), 9).ToCharArray
                            End If
                            ' Amounts go through VarToQDBISignedNum here too, so the host line
                            ' uses the same signed amount form as the database line.
                            .FedGross = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(FedGross, 7, 2).ToCharArray
                            ' The host branch makes the same 62 amount calls with 7 and 2 as the
                            ' database branch, in the same order. A member added to one amount
                            ' list needs the same line in the other.
                            .FicaGross = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(FicaGross, 7, 2).ToCharArray
                            .Fica = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Fica, 7, 2).ToCharArray
                            .MedicareGross = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(MedicareGross, 7, 2).ToCharArray
                            .Medicare = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Medicare, 7, 2).ToCharArray
                            .Fit = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Fit, 7, 2).ToCharArray
                            .Sit = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Sit, 7, 2).ToCharArray
                            .Sdi = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Sdi, 7, 2).ToCharArray
                            .Eic = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Eic, 7, 2).ToCharArray
                            .CarAmount = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(CarAmount, 7, 2).ToCharArray
                            .FringeOther = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(FringeOther, 7, 2).ToCharArray
                            .NtxGross = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(NtxGross, 7, 2).ToCharArray
                            .Gli = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Gli, 7, 2).ToCharArray
                            .Sui = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Sui, 7, 2).ToCharArray
                            .NqpNon457 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(NqpNon457, 7, 2).ToCharArray
                            .Nqp457 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Nqp457, 7, 2).ToCharArray
                            .Eme = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Eme, 7, 2).ToCharArray
                            ' StateGross is encoded regardless of StateGrossIsValid in this layout
                            ' as well.
                            .StateGross = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(StateGross, 7, 2).ToCharArray
                            .RetAddBack = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(RetAddBack, 7, 2).ToCharArray
                            .DepCare = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(DepCare, 7, 2).ToCharArray
                            .LocalGross1 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(LocalGross1, 7, 2).ToCharArray
                            .LocalTax1 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(LocalTax1, 7, 2).ToCharArray
                            .LocalGross2 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(LocalGross2, 7, 2).ToCharArray
                            .LocalTax2 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(LocalTax2, 7, 2).ToCharArray
                            ' As in the database branch, the local codes follow the four local
                            ' amounts.
                            If LocalCode1 IsNot Nothing Then
                                .LocalCode1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LocalCode1.PadRight(2), 2).ToCharArray
                            Else
                                .LocalCode1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                            End If
                            If LocalCode2 IsNot Nothing Then
                                .LocalCode2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(LocalCode2.PadRight(2), 2).ToCharArray
                            Else
                                .LocalCode2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                            End If
                            ' The four code-and-amount groups, DcCode and AddDcCode1 to
                            ' AddDcCode3, keep the same one-character code followed by employee
                            ' and employer amounts.
                            If DcCode IsNot Nothing Then
                                .DcCode = TELTANORNetBase.QSSHPNET.VBStrToHPStr(DcCode.PadRight(1), 1).ToCharArray
                            Else
                                .DcCode = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            .DcEmpe = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(DcEmpe, 7, 2).ToCharArray
                            .DcEmpr = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(DcEmpr, 7, 2).ToCharArray
                            If AddDcCode1 IsNot Nothing Then
                                .AddDcCode1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(AddDcCode1.PadRight(1), 1).ToCharArray
                            Else
                                .AddDcCode1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            .AddDcEmpe1 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(AddDcEmpe1, 7, 2).ToCharArray
                            .AddDcEmpr1 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(AddDcEmpr1, 7, 2).ToCharArray
                            If AddDcCode2 IsNot Nothing Then
                                .AddDcCode2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(AddDcCode2.PadRight(1), 1).ToCharArray
                            Else
                                .AddDcCode2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            .AddDcEmpe2 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(AddDcEmpe2, 7, 2).ToCharArray
                            .AddDcEmpr2 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(AddDcEmpr2, 7, 2).ToCharArray
                            If AddDcCode3 IsNot Nothing Then
                                .AddDcCode3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(AddDcCode3.PadRight(1), 1).ToCharArray
                            Else
                                .AddDcCode3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            .AddDcEmpe3 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(AddDcEmpe3, 7, 2).ToCharArray
                            .AddDcEmpr3 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(AddDcEmpr3, 7, 2).ToCharArray
                            ' This starts the same eight-amount run, SickPay through UncollMedi,
                            ' as in the database branch.
                            .SickPay = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(SickPay, 7, 2).ToCharArray
                            .Ret1Ts = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Ret1Ts, 7, 2).ToCharArray
                            .Ret2Ts = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Ret2Ts, 7, 2).ToCharArray
                            .Ret3Ts = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Ret3Ts, 7, 2).ToCharArray
                            .Section125 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Section125, 7, 2).ToCharArray
                            .OtherNtx = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(OtherNtx, 7, 2).ToCharArray
                            .UncollOasdi = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(UncollOasdi, 7, 2).ToCharArray
                            .UncollMedi = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(UncollMedi, 7, 2).ToCharArray
                            ' The city codes precede the city amounts here too, the opposite of
                            ' the local group's order.
                            If CityCode1 IsNot Nothing Then
                                .CityCode1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(CityCode1.PadRight(2), 2).ToCharArray
                            Else
                                .CityCode1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                            End If
                            If CityCode2 IsNot Nothing Then
                                .CityCode2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(CityCode2.PadRight(2), 2).ToCharArray
                            Else
                                .CityCode2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                            End If
                            .CityGross1 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(CityGross1, 7, 2).ToCharArray
                            .CityTax1 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(CityTax1, 7, 2).ToCharArray
                            .CityGross2 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(CityGross2, 7, 2).ToCharArray
                            .CityTax2 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(CityTax2, 7, 2).ToCharArray
                            ' The final fourteen named amounts, FitAddbackGross through
                            ' StateOtherNtx, match the database branch one for one.
                            .FitAddbackGross = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(FitAddbackGross, 7, 2).ToCharArray
                            .EmployerHsa = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(EmployerHsa, 7, 2).ToCharArray
                            .SitAddbackGross = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(SitAddbackGross, 7, 2).ToCharArray
                            .Roth401k = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Roth401k, 7, 2).ToCharArray
                            .Roth403b = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Roth403b, 7, 2).ToCharArray
                            .EmployerMsa = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(EmployerMsa, 7, 2).ToCharArray
                            .Seber = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Seber, 7, 2).ToCharArray
                            .AdoptionBen = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(AdoptionBen, 7, 2).ToCharArray
                            .HireExemWages = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(HireExemWages, 7, 2).ToCharArray
                            .EmployerHealth = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(EmployerHealth, 7, 2).ToCharArray
                            .Roth457b = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Roth457b, 7, 2).ToCharArray
                            .EmployerHealthAdj = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(EmployerHealthAdj, 7, 2).ToCharArray
                            .StateNtxGross = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(StateNtxGross, 7, 2).ToCharArray
                            .StateOtherNtx = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(StateOtherNtx, 7, 2).ToCharArray
                            ' The same four-element requirement on RfuAmt applies in this branch.
                            .RfuAmt_1 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(RfuAmt(0), 7, 2).ToCharArray
                            ' The index mapping is the same here: RfuAmt_2 through RfuAmt_4 read
                            ' elements 1 to 3, and later elements are ignored.
                            .RfuAmt_2 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(RfuAmt(1), 7, 2).ToCharArray
                            .RfuAmt_3 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(RfuAmt(2), 7, 2).ToCharArray
                            .RfuAmt_4 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(RfuAmt(3), 7, 2).ToCharArray
                            ' SsnChgDiSsn stays twelve characters of text in the host layout,
                            ' padded on the right.
                            If SsnChgDiSsn IsNot Nothing Then
                                .SsnChgDiSsn = TELTANORNetBase.QSSHPNET.VBStrToHPStr(SsnChgDiSsn.PadRight(12), 12).ToCharArray
                            Else
                                .SsnChgDiSsn = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(12), 12).ToCharArray
                            End If
                            ' ActualSsn uses the nine-digit unsigned call here too, independent of
                            ' the Ssn value encoded near the top of this branch.
                            .ActualSsn = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(ActualSsn, 9, 0).ToCharArray
                            ' The 75-character foreign address group is filled on every call in
                            ' the host layout as well, whatever FaUseFlag holds.
                            If FaUseFlag IsNot Nothing Then
                                .FaUseFlag = TELTANORNetBase.QSSHPNET.VBStrToHPStr(FaUseFlag.PadRight(1), 1).ToCharArray
                            Else
                                .FaUseFlag = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If
                            If FaStateProvince IsNot Nothing Then
                                ' Example: a ten-character FaStateProvince gains thirteen trailing
                                ' blanks, as in the database branch.
                                .FaStateProvince = TELTANORNetBase.QSSHPNET.VBStrToHPStr(FaStateProvince.PadRight(23), 23).ToCharArray
                            Else
                                .FaStateProvince = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(23), 23).ToCharArray
                            End If
                            If FaPostalCode IsNot Nothing Then
                                .FaPostalCode = TELTANORNetBase.QSSHPNET.VBStrToHPStr(FaPostalCode.PadRight(15), 15).ToCharArray
                            Else
                                .FaPostalCode = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(15), 15).ToCharArray
                            End If
                            If FaCountryCode IsNot Nothing Then
                                .FaCountryCode = TELTANORNetBase.QSSHPNET.VBStrToHPStr(FaCountryCode.PadRight(2), 2).ToCharArray
                            Else
                                .FaCountryCode = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                            End If
                            If FaCountryName IsNot Nothing Then
                                ' FaCountryName is the last field before Rfu and keeps its
                                ' 34-character width in both layouts.
                                .FaCountryName = TELTANORNetBase.QSSHPNET.VBStrToHPStr(FaCountryName.PadRight(34), 34).ToCharArray
                            Else
                                .FaCountryName = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(34), 34).ToCharArray
                            End If
                            ' In this layout Rfu is the widest field at 83 characters. Nothing
                            ' writes 83 blanks, and a non-null value is padded to 83 before
                            ' encoding.
                            If Rfu IsNot Nothing Then
                                ' Example: an Rfu of ten characters gains 73 trailing blanks, so
                                ' VBStrToHPStr receives exactly 83 characters. A value longer than
                                ' 83 is left at full length by PadRight.
                                .Rfu = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Rfu.PadRight(83), 83).ToCharArray
                            Else
                                ' Space(83) matches both the PadRight count above and the width
                                ' argument, so a Nothing Rfu and an empty Rfu both give 83 blanks.
                                .Rfu = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(83), 83).ToCharArray
                            End If
                            ' As in the database branch, this is reached only when every field
                            ' encoded without error.
                            sRet = sHPInt.AsString
                        End With
                    Catch ex As Exception
                        ' This is the same modal message and wait as in the database branch; the
                        ' rethrow follows only after OK.
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>W2REC20.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString(), vbOKOnly)
                        ' As above, the original exception survives only as text in the message.
                        Throw New System.ApplicationException("Error in public AsString.  Class>PERPAY and structure>W2REC20.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    End Try
            End Select

            ' sRet is assigned in both branches before this point, and every failure leaves by
            ' exception. Return therefore never sees sRet unassigned.
            Return sRet
        End Function


    End Structure
End Class
