Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY
    Partial Public Structure W2REC23
        Implements TELTANORNetBase.IMasterfileRetriever
        ''' <summary>
        ''' Builds a new W2REC23 from one fixed-width record in str, using the layout named by
        ''' DataFormatString. Apart from the returned record, the only state it changes is the
        ''' parsed-layout member of the branch taken. Any failure is shown in a message box and
        ''' rethrown as ApplicationException, so a partly filled record is never returned.
        ''' </summary>
        Public Function FromString(str As String, DataFormatString As String) As W2REC23
            ' RETVAL is declared outside the Try so that the Return after End Try can reach it. It
            ' is a structure, so it is never Nothing, and it receives data only through the single
            ' assignment from Record at the end of the Try block.
            Dim RETVAL As W2REC23
            ' The Try covers the layout parse as well as every field conversion. An exception from
            ' the layout's FromString or from any conversion helper therefore ends up in the one
            ' Catch below and is reported under this method's name.
            Try
                ' Fields that the chosen branch does not assign keep the value this constructor
                ' gives them. RfuAmt is written by index 0 to 3 further down, so the constructor
                ' must leave it sized for at least four elements or those assignments throw.
                Dim Record As New W2REC23(Nothing)
                ' Only the text "QDBI", in any letter case and with any surrounding spaces,
                ' selects the QDBI layout. Every other value, including a misspelled name, falls
                ' through to the HP layout with no error. A wrong format name therefore shows up
                ' as garbled fields, not as an exception.
                Select Case Trim(UCase(DataFormatString))
                    ' Both branches map the same record fields, each from its own layout. A field
                    ' added to W2REC23 must be filled in both branches, or it keeps the
                    ' constructor's value for one layout.
                    Case "QDBI"
                        ' The parsed layout goes into the member sQDBIInt, not a local, so it
                        ' outlives the call and is overwritten by every QDBI parse. Because
                        ' W2REC23 is a structure, that write lands on whichever copy the call was
                        ' made on.
                        sQDBIInt = sQDBIInt.FromString(str)
                        ' The two layouts fill DiNo through different conversions. QDBI text goes
                        ' through DeflateString, while the HP branch reads DiNo as an unsigned
                        ' number. Code that compares or formats DiNo should not assume both
                        ' layouts give the same form.
                        Record.DiNo = QSSHPNET.DeflateString(sQDBIInt.DiNo, 2, "0", True)
                        ' Apart from DiNo and Filler, each QDBI line below has an HP twin that
                        ' applies the same helper to the same-named layout field, so changing how
                        ' a record field is decoded normally means editing both lines. Ssn is one
                        ' of the fields read with the unsigned numeric helper and a second
                        ' argument of 0, while the amount fields pass 2.
                        Record.Ssn = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.Ssn, 0)
                        ' EmpType goes through HPStrToVBStr, the helper used for every field here
                        ' that is not an identifier number, an amount, a date or DiNo. Code that
                        ' needs it as a number must convert it itself.
                        Record.EmpType = QSSHPNET.HPStrToVBStr(sQDBIInt.EmpType)
                        ' ExtrefNo is the other identifier read with the unsigned numeric helper
                        ' at this point, so it arrives in the same form as Ssn rather than as its
                        ' raw characters.
                        Record.ExtrefNo = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.ExtrefNo, 0)
                        ' TaxYear goes through the text helper rather than the numeric one used
                        ' for Ssn. Its value is whatever that helper returns for the raw
                        ' characters, and any arithmetic on it needs a conversion by the caller.
                        Record.TaxYear = QSSHPNET.HPStrToVBStr(sQDBIInt.TaxYear)
                        ' DateChanged is the only field that passes through HPUnsignedNumToVBDate,
                        ' and it does so in both branches. A change to how dates are decoded
                        ' belongs in that helper, not here.
                        Record.DateChanged = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.DateChanged)
                        ' The name fields, LastName through Suffix, are each read on their own
                        ' with the text helper. Nothing here joins them, validates them or checks
                        ' that any is filled.
                        Record.LastName = QSSHPNET.HPStrToVBStr(sQDBIInt.LastName)
                        Record.FirstName = QSSHPNET.HPStrToVBStr(sQDBIInt.FirstName)
                        Record.Mi = QSSHPNET.HPStrToVBStr(sQDBIInt.Mi)
                        Record.Suffix = QSSHPNET.HPStrToVBStr(sQDBIInt.Suffix)
                        ' Street, City and State use the same text conversion. A blank layout
                        ' field therefore yields whatever HPStrToVBStr returns for blanks, and it
                        ' does so for both layouts alike.
                        Record.Street = QSSHPNET.HPStrToVBStr(sQDBIInt.Street)
                        Record.City = QSSHPNET.HPStrToVBStr(sQDBIInt.City)
                        Record.State = QSSHPNET.HPStrToVBStr(sQDBIInt.State)
                        ' ZipCode, ZipDash and ZipExt stay three separate record fields. A caller
                        ' that wants one postal code string has to join them itself.
                        Record.ZipCode = QSSHPNET.HPStrToVBStr(sQDBIInt.ZipCode)
                        Record.ZipDash = QSSHPNET.HPStrToVBStr(sQDBIInt.ZipDash)
                        Record.ZipExt = QSSHPNET.HPStrToVBStr(sQDBIInt.ZipExt)
                        ' PcNo, RetSystem, PayLoc and PayLoc2 are copied as text through the same
                        ' helper. Nothing here checks them against any list of allowed codes.
                        Record.PcNo = QSSHPNET.HPStrToVBStr(sQDBIInt.PcNo)
                        Record.RetSystem = QSSHPNET.HPStrToVBStr(sQDBIInt.RetSystem)
                        Record.PayLoc = QSSHPNET.HPStrToVBStr(sQDBIInt.PayLoc)
                        Record.PayLoc2 = QSSHPNET.HPStrToVBStr(sQDBIInt.PayLoc2)
                        ' BirthYear is handled as text like TaxYear, not through the numeric
                        ' helper used for Ssn and ExtrefNo.
                        Record.BirthYear = QSSHPNET.HPStrToVBStr(sQDBIInt.BirthYear)
                        Record.ExemSit = QSSHPNET.HPStrToVBStr(sQDBIInt.ExemSit)
                        ' EmpInfoRfu is copied like the other text fields, so whatever the
                        ' layout's reserved area holds reaches the record, changed only by the
                        ' helper's conversion.
                        Record.EmpInfoRfu = QSSHPNET.HPStrToVBStr(sQDBIInt.EmpInfoRfu)
                        ' ControlDi goes through the unsigned numeric helper with 0, while
                        ' ControlSeq on the next line goes through the text helper. The two
                        ' therefore come back in different forms.
                        Record.ControlDi = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.ControlDi, 0)
                        Record.ControlSeq = QSSHPNET.HPStrToVBStr(sQDBIInt.ControlSeq)
                        ' StateCode is kept apart from State above. Each is filled from its own
                        ' layout field, and nothing here checks that they agree.
                        Record.StateCode = QSSHPNET.HPStrToVBStr(sQDBIInt.StateCode)
                        ' Each flag from HandEnteredFlag to SsnChgFlag is a separate text
                        ' conversion. The method does no mapping of its own, so callers compare
                        ' against the characters the helper returns.
                        Record.HandEnteredFlag = QSSHPNET.HPStrToVBStr(sQDBIInt.HandEnteredFlag)
                        Record.RetFlag = QSSHPNET.HPStrToVBStr(sQDBIInt.RetFlag)
                        Record.SsnFlag = QSSHPNET.HPStrToVBStr(sQDBIInt.SsnFlag)
                        Record.W23pSlFlag = QSSHPNET.HPStrToVBStr(sQDBIInt.W23pSlFlag)
                        Record.RetplanFlag = QSSHPNET.HPStrToVBStr(sQDBIInt.RetplanFlag)
                        Record.StatEmployee = QSSHPNET.HPStrToVBStr(sQDBIInt.StatEmployee)
                        Record.RecordSource = QSSHPNET.HPStrToVBStr(sQDBIInt.RecordSource)
                        Record.StateGrossIsValid = QSSHPNET.HPStrToVBStr(sQDBIInt.StateGrossIsValid)
                        Record.SuffixIsValid = QSSHPNET.HPStrToVBStr(sQDBIInt.SuffixIsValid)
                        Record.SuppressW2Print = QSSHPNET.HPStrToVBStr(sQDBIInt.SuppressW2Print)
                        Record.SsnChgFlag = QSSHPNET.HPStrToVBStr(sQDBIInt.SsnChgFlag)
                        ' FlagRfu closes the block of flags and is copied as text, so unused flag
                        ' positions still reach the record.
                        Record.FlagRfu = QSSHPNET.HPStrToVBStr(sQDBIInt.FlagRfu)
                        Record.FedGross = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.FedGross, 2))
                        Record.FicaGross = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.FicaGross, 2))
                        Record.Fica = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.Fica, 2))
                        Record.MedicareGross = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.MedicareGross, 2))
                        Record.Medicare = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.Medicare, 2))
                        Record.Fit = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.Fit, 2))
                        Record.Sit = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.Sit, 2))
                        Record.Sdi = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.Sdi, 2))
                        ' Eic, like every amount in this block, is converted independently. No
                        ' amount is range-checked or compared with another, so for example Fica is
                        ' never compared with FicaGross here.
                        Record.Eic = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.Eic, 2))
                        Record.CarAmount = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.CarAmount, 2))
                        Record.FringeOther = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.FringeOther, 2))
                        Record.NtxGross = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.NtxGross, 2))
                        Record.Gli = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.Gli, 2))
                        Record.Sui = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.Sui, 2))
                        Record.NqpNon457 = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.NqpNon457, 2))
                        Record.Nqp457 = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.Nqp457, 2))
                        Record.Eme = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.Eme, 2))
                        ' StateGross is converted without looking at StateGrossIsValid, which was
                        ' read earlier as a separate text field. Callers that depend on that flag
                        ' have to check it themselves.
                        Record.StateGross = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.StateGross, 2))
                        Record.RetAddBack = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.RetAddBack, 2))
                        Record.DepCare = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.DepCare, 2))
                        Record.LocalGross1 = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.LocalGross1, 2))
                        Record.LocalTax1 = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.LocalTax1, 2))
                        Record.LocalGross2 = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.LocalGross2, 2))
                        Record.LocalTax2 = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.LocalTax2, 2))
                        ' LocalCode1 and LocalCode2 are text codes read after the two local gross
                        ' and tax pairs. Nothing here ties a code to its amounts beyond the
                        ' matching suffix in the names.
                        Record.LocalCode1 = QSSHPNET.HPStrToVBStr(sQDBIInt.LocalCode1)
                        Record.LocalCode2 = QSSHPNET.HPStrToVBStr(sQDBIInt.LocalCode2)
                        ' DcCode is a text code followed by its two amounts, DcEmpe and DcEmpr.
                        ' The three AddDc groups below repeat the same code-then-two-amounts
                        ' pattern with suffixes 1 to 3.
                        Record.DcCode = QSSHPNET.HPStrToVBStr(sQDBIInt.DcCode)
                        Record.DcEmpe = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.DcEmpe, 2))
                        Record.DcEmpr = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.DcEmpr, 2))
                        Record.AddDcCode1 = QSSHPNET.HPStrToVBStr(sQDBIInt.AddDcCode1)
                        Record.AddDcEmpe1 = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.AddDcEmpe1, 2))
                        Record.AddDcEmpr1 = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.AddDcEmpr1, 2))
                        Record.AddDcCode2 = QSSHPNET.HPStrToVBStr(sQDBIInt.AddDcCode2)
                        Record.AddDcEmpe2 = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.AddDcEmpe2, 2))
                        Record.AddDcEmpr2 = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.AddDcEmpr2, 2))
                        Record.AddDcCode3 = QSSHPNET.HPStrToVBStr(sQDBIInt.AddDcCode3)
                        Record.AddDcEmpe3 = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.AddDcEmpe3, 2))
                        Record.AddDcEmpr3 = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.AddDcEmpr3, 2))
                        ' SickPay through UncollMedi are further amounts in the same signed form,
                        ' and each is converted on its own.
                        Record.SickPay = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.SickPay, 2))
                        Record.Ret1Ts = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.Ret1Ts, 2))
                        Record.Ret2Ts = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.Ret2Ts, 2))
                        Record.Ret3Ts = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.Ret3Ts, 2))
                        Record.Section125 = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.Section125, 2))
                        Record.OtherNtx = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.OtherNtx, 2))
                        Record.UncollOasdi = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.UncollOasdi, 2))
                        Record.UncollMedi = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.UncollMedi, 2))
                        ' CityCode1 and CityCode2 come through the text helper, while the four
                        ' city gross and tax fields after them are amounts.
                        Record.CityCode1 = QSSHPNET.HPStrToVBStr(sQDBIInt.CityCode1)
                        Record.CityCode2 = QSSHPNET.HPStrToVBStr(sQDBIInt.CityCode2)
                        Record.CityGross1 = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.CityGross1, 2))
                        Record.CityTax1 = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.CityTax1, 2))
                        Record.CityGross2 = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.CityGross2, 2))
                        Record.CityTax2 = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.CityTax2, 2))
                        ' FitAddbackGross and SitAddbackGross are separate amounts from RetAddBack
                        ' above. Nothing here adds them to each other or into any gross.
                        Record.FitAddbackGross = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.FitAddbackGross, 2))
                        Record.EmployerHsa = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.EmployerHsa, 2))
                        Record.SitAddbackGross = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.SitAddbackGross, 2))
                        Record.Roth401k = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.Roth401k, 2))
                        Record.Roth403b = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.Roth403b, 2))
                        Record.EmployerMsa = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.EmployerMsa, 2))
                        Record.Seber = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.Seber, 2))
                        Record.AdoptionBen = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.AdoptionBen, 2))
                        Record.HireExemWages = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.HireExemWages, 2))
                        Record.EmployerHealth = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.EmployerHealth, 2))
                        ' Roth457b, like Roth401k and Roth403b, is converted on its own, and no
                        ' total across the three is computed here.
                        Record.Roth457b = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.Roth457b, 2))
                        Record.EmployerHealthAdj = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.EmployerHealthAdj, 2))
                        ' StateNtxGross and StateOtherNtx are stored apart from NtxGross and
                        ' OtherNtx above, and this method draws no link between the state and
                        ' non-state figures.
                        Record.StateNtxGross = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.StateNtxGross, 2))
                        Record.StateOtherNtx = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.StateOtherNtx, 2))
                        ' The layout names RfuAmt_1 to RfuAmt_4 are one-based and the array is
                        ' zero-based, so RfuAmt_1 goes to RfuAmt(0) and RfuAmt_4 to RfuAmt(3).
                        Record.RfuAmt(0) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.RfuAmt_1, 2))
                        ' Each RfuAmt element uses the same signed conversion with 2 as the named
                        ' amount fields, so reserved amounts come back in the same form.
                        Record.RfuAmt(1) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.RfuAmt_2, 2))
                        Record.RfuAmt(2) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.RfuAmt_3, 2))
                        Record.RfuAmt(3) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.RfuAmt_4, 2))
                        ' SsnChgDiSsn goes through the text helper, unlike Ssn and ActualSsn,
                        ' which are numeric. It therefore keeps whatever characters the layout
                        ' holds.
                        Record.SsnChgDiSsn = QSSHPNET.HPStrToVBStr(sQDBIInt.SsnChgDiSsn)
                        ' ActualSsn is read separately from Ssn, and nothing here checks one
                        ' against the other, so the two can hold different numbers.
                        Record.ActualSsn = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.ActualSsn, 0)
                        ' FaUseFlag and the Fa fields after it are all text. FaUseFlag is not
                        ' consulted here, so the Fa fields are filled whether the flag is set or
                        ' not.
                        Record.FaUseFlag = QSSHPNET.HPStrToVBStr(sQDBIInt.FaUseFlag)
                        Record.FaStateProvince = QSSHPNET.HPStrToVBStr(sQDBIInt.FaStateProvince)
                        Record.FaPostalCode = QSSHPNET.HPStrToVBStr(sQDBIInt.FaPostalCode)
                        Record.FaCountryCode = QSSHPNET.HPStrToVBStr(sQDBIInt.FaCountryCode)
                        Record.FaCountryName = QSSHPNET.HPStrToVBStr(sQDBIInt.FaCountryName)
                        ' Rfu is the last field read in this branch and is copied as text like the
                        ' other reserved fields. After it, control leaves the Select and goes to
                        ' the assignment into RETVAL.
                        Record.Rfu = QSSHPNET.HPStrToVBStr(sQDBIInt.Rfu)
                    ' Any format name other than QDBI, including an empty one, is read with the HP
                    ' layout.
                    Case Else
                        ' As in the QDBI branch, the parsed layout is kept in the member sHPInt
                        ' and replaced on every HP parse.
                        sHPInt = sHPInt.FromString(str)
                        ' In this branch DiNo goes through the unsigned numeric helper with 0,
                        ' like Ssn, instead of DeflateString.
                        Record.DiNo = QSSHPNET.HPUnsignedNumToVar(sHPInt.DiNo, 0)
                        ' Filler exists only in the HP layout. Records read as QDBI leave it at
                        ' the constructor's value.
                        Record.Filler = QSSHPNET.HPUnsignedNumToVar(sHPInt.Filler, 0)
                        ' From here to the end of the branch, each line mirrors its QDBI
                        ' counterpart above, with sHPInt as the source in place of sQDBIInt.
                        Record.Ssn = QSSHPNET.HPUnsignedNumToVar(sHPInt.Ssn, 0)
                        Record.EmpType = QSSHPNET.HPStrToVBStr(sHPInt.EmpType)
                        Record.ExtrefNo = QSSHPNET.HPUnsignedNumToVar(sHPInt.ExtrefNo, 0)
                        Record.TaxYear = QSSHPNET.HPStrToVBStr(sHPInt.TaxYear)
                        ' DateChanged again uses HPUnsignedNumToVBDate, so both layouts share one
                        ' date conversion.
                        Record.DateChanged = QSSHPNET.HPUnsignedNumToVBDate(sHPInt.DateChanged)
                        Record.LastName = QSSHPNET.HPStrToVBStr(sHPInt.LastName)
                        Record.FirstName = QSSHPNET.HPStrToVBStr(sHPInt.FirstName)
                        Record.Mi = QSSHPNET.HPStrToVBStr(sHPInt.Mi)
                        Record.Suffix = QSSHPNET.HPStrToVBStr(sHPInt.Suffix)
                        Record.Street = QSSHPNET.HPStrToVBStr(sHPInt.Street)
                        Record.City = QSSHPNET.HPStrToVBStr(sHPInt.City)
                        Record.State = QSSHPNET.HPStrToVBStr(sHPInt.State)
                        Record.ZipCode = QSSHPNET.HPStrToVBStr(sHPInt.ZipCode)
                        Record.ZipDash = QSSHPNET.HPStrToVBStr(sHPInt.ZipDash)
                        Record.ZipExt = QSSHPNET.HPStrToVBStr(sHPInt.ZipExt)
                        Record.PcNo = QSSHPNET.HPStrToVBStr(sHPInt.PcNo)
                        Record.RetSystem = QSSHPNET.HPStrToVBStr(sHPInt.RetSystem)
                        Record.PayLoc = QSSHPNET.HPStrToVBStr(sHPInt.PayLoc)
                        Record.PayLoc2 = QSSHPNET.HPStrToVBStr(sHPInt.PayLoc2)
                        Record.BirthYear = QSSHPNET.HPStrToVBStr(sHPInt.BirthYear)
                        Record.ExemSit = QSSHPNET.HPStrToVBStr(sHPInt.ExemSit)
                        Record.EmpInfoRfu = QSSHPNET.HPStrToVBStr(sHPInt.EmpInfoRfu)
                        ' As in the QDBI branch, ControlDi is numeric and ControlSeq is text.
                        Record.ControlDi = QSSHPNET.HPUnsignedNumToVar(sHPInt.ControlDi, 0)
                        Record.ControlSeq = QSSHPNET.HPStrToVBStr(sHPInt.ControlSeq)
                        Record.StateCode = QSSHPNET.HPStrToVBStr(sHPInt.StateCode)
                        Record.HandEnteredFlag = QSSHPNET.HPStrToVBStr(sHPInt.HandEnteredFlag)
                        Record.RetFlag = QSSHPNET.HPStrToVBStr(sHPInt.RetFlag)
                        Record.SsnFlag = QSSHPNET.HPStrToVBStr(sHPInt.SsnFlag)
                        Record.W23pSlFlag = QSSHPNET.HPStrToVBStr(sHPInt.W23pSlFlag)
                        Record.RetplanFlag = QSSHPNET.HPStrToVBStr(sHPInt.RetplanFlag)
                        Record.StatEmployee = QSSHPNET.HPStrToVBStr(sHPInt.StatEmployee)
                        Record.RecordSource = QSSHPNET.HPStrToVBStr(sHPInt.RecordSource)
                        Record.StateGrossIsValid = QSSHPNET.HPStrToVBStr(sHPInt.StateGrossIsValid)
                        Record.SuffixIsValid = QSSHPNET.HPStrToVBStr(sHPInt.SuffixIsValid)
                        Record.SuppressW2Print = QSSHPNET.HPStrToVBStr(sHPInt.SuppressW2Print)
                        Record.SsnChgFlag = QSSHPNET.HPStrToVBStr(sHPInt.SsnChgFlag)
                        ' FlagRfu ends the flags in this branch too. Every flag uses the text
                        ' helper in both branches, so no flag is decoded differently between the
                        ' two layouts.
                        Record.FlagRfu = QSSHPNET.HPStrToVBStr(sHPInt.FlagRfu)
                        ' The HP branch decodes amounts with the QDBI signed conversion too, so
                        ' changing how that conversion works changes HP amounts as well.
                        Record.FedGross = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sHPInt.FedGross, 2))
                        Record.FicaGross = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sHPInt.FicaGross, 2))
                        Record.Fica = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sHPInt.Fica, 2))
                        Record.MedicareGross = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sHPInt.MedicareGross, 2))
                        Record.Medicare = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sHPInt.Medicare, 2))
                        Record.Fit = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sHPInt.Fit, 2))
                        Record.Sit = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sHPInt.Sit, 2))
                        Record.Sdi = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sHPInt.Sdi, 2))
                        Record.Eic = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sHPInt.Eic, 2))
                        Record.CarAmount = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sHPInt.CarAmount, 2))
                        Record.FringeOther = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sHPInt.FringeOther, 2))
                        Record.NtxGross = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sHPInt.NtxGross, 2))
                        Record.Gli = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sHPInt.Gli, 2))
                        Record.Sui = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sHPInt.Sui, 2))
                        Record.NqpNon457 = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sHPInt.NqpNon457, 2))
                        Record.Nqp457 = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sHPInt.Nqp457, 2))
                        Record.Eme = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sHPInt.Eme, 2))
                        Record.StateGross = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sHPInt.StateGross, 2))
                        Record.RetAddBack = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sHPInt.RetAddBack, 2))
                        Record.DepCare = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sHPInt.DepCare, 2))
                        Record.LocalGross1 = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sHPInt.LocalGross1, 2))
                        Record.LocalTax1 = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sHPInt.LocalTax1, 2))
                        Record.LocalGross2 = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sHPInt.LocalGross2, 2))
                        Record.LocalTax2 = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sHPInt.LocalTax2, 2))
                        ' The local, city and DC codes in this branch use the text helper, just as
                        ' in the QDBI branch.
                        Record.LocalCode1 = QSSHPNET.HPStrToVBStr(sHPInt.LocalCode1)
                        Record.LocalCode2 = QSSHPNET.HPStrToVBStr(sHPInt.LocalCode2)
                        Record.DcCode = QSSHPNET.HPStrToVBStr(sHPInt.DcCode)
                        Record.DcEmpe = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sHPInt.DcEmpe, 2))
                        Record.DcEmpr = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sHPInt.DcEmpr, 2))
                        Record.AddDcCode1 = QSSHPNET.HPStrToVBStr(sHPInt.AddDcCode1)
                        Record.AddDcEmpe1 = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sHPInt.AddDcEmpe1, 2))
                        Record.AddDcEmpr1 = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sHPInt.AddDcEmpr1, 2))
                        Record.AddDcCode2 = QSSHPNET.HPStrToVBStr(sHPInt.AddDcCode2)
                        Record.AddDcEmpe2 = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sHPInt.AddDcEmpe2, 2))
                        Record.AddDcEmpr2 = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sHPInt.AddDcEmpr2, 2))
                        Record.AddDcCode3 = QSSHPNET.HPStrToVBStr(sHPInt.AddDcCode3)
                        Record.AddDcEmpe3 = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sHPInt.AddDcEmpe3, 2))
                        Record.AddDcEmpr3 = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sHPInt.AddDcEmpr3, 2))
                        Record.SickPay = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sHPInt.SickPay, 2))
                        Record.Ret1Ts = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sHPInt.Ret1Ts, 2))
                        Record.Ret2Ts = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sHPInt.Ret2Ts, 2))
                        Record.Ret3Ts = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sHPInt.Ret3Ts, 2))
                        Record.Section125 = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sHPInt.Section125, 2))
                        Record.OtherNtx = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sHPInt.OtherNtx, 2))
                        Record.UncollOasdi = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sHPInt.UncollOasdi, 2))
                        Record.UncollMedi = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sHPInt.UncollMedi, 2))
                        Record.CityCode1 = QSSHPNET.HPStrToVBStr(sHPInt.CityCode1)
                        Record.CityCode2 = QSSHPNET.HPStrToVBStr(sHPInt.CityCode2)
                        Record.CityGross1 = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sHPInt.CityGross1, 2))
                        Record.CityTax1 = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sHPInt.CityTax1, 2))
                        Record.CityGross2 = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sHPInt.CityGross2, 2))
                        Record.CityTax2 = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sHPInt.CityTax2, 2))
                        Record.FitAddbackGross = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sHPInt.FitAddbackGross, 2))
                        Record.EmployerHsa = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sHPInt.EmployerHsa, 2))
                        Record.SitAddbackGross = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sHPInt.SitAddbackGross, 2))
                        Record.Roth401k = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sHPInt.Roth401k, 2))
                        Record.Roth403b = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sHPInt.Roth403b, 2))
                        Record.EmployerMsa = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sHPInt.EmployerMsa, 2))
                        Record.Seber = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sHPInt.Seber, 2))
                        Record.AdoptionBen = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sHPInt.AdoptionBen, 2))
                        Record.HireExemWages = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sHPInt.HireExemWages, 2))
                        Record.EmployerHealth = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sHPInt.EmployerHealth, 2))
                        Record.Roth457b = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sHPInt.Roth457b, 2))
                        Record.EmployerHealthAdj = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sHPInt.EmployerHealthAdj, 2))
                        Record.StateNtxGross = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sHPInt.StateNtxGross, 2))
                        Record.StateOtherNtx = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sHPInt.StateOtherNtx, 2))
                        Record.RfuAmt(0) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sHPInt.RfuAmt_1, 2))
                        Record.RfuAmt(1) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sHPInt.RfuAmt_2, 2))
                        Record.RfuAmt(2) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sHPInt.RfuAmt_3, 2))
                        Record.RfuAmt(3) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sHPInt.RfuAmt_4, 2))
                        ' SsnChgDiSsn is text and ActualSsn is numeric here too, the same split as
                        ' in the QDBI branch.
                        Record.SsnChgDiSsn = QSSHPNET.HPStrToVBStr(sHPInt.SsnChgDiSsn)
                        Record.ActualSsn = QSSHPNET.HPUnsignedNumToVar(sHPInt.ActualSsn, 0)
                        Record.FaUseFlag = QSSHPNET.HPStrToVBStr(sHPInt.FaUseFlag)
                        Record.FaStateProvince = QSSHPNET.HPStrToVBStr(sHPInt.FaStateProvince)
                        Record.FaPostalCode = QSSHPNET.HPStrToVBStr(sHPInt.FaPostalCode)
                        Record.FaCountryCode = QSSHPNET.HPStrToVBStr(sHPInt.FaCountryCode)
                        ' FaCountryName, like the other Fa fields, is filled whatever the value of
                        ' FaUseFlag.
                        Record.FaCountryName = QSSHPNET.HPStrToVBStr(sHPInt.FaCountryName)
                        ' Rfu is the last field of the HP branch. Once it converts, control leaves
                        ' the Select and reaches the RETVAL assignment.
                        Record.Rfu = QSSHPNET.HPStrToVBStr(sHPInt.Rfu)
                End Select
                ' The record is copied into RETVAL only after every field has converted. A failure
                ' part way through throws before this line, so the Return below is reached only
                ' with a fully filled record.
                RETVAL = Record
            Catch ex As Exception
                ' The message box is modal, so this thread waits here until someone dismisses it,
                ' and only then is the exception rethrown.
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>W2REC23.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                ' The original exception is not kept as InnerException. Its message and stack
                ' trace survive only as text, so callers always get an ApplicationException
                ' whatever failed and cannot catch by the original type.
                Throw New System.ApplicationException("Error in Public FromString.  Class>PERPAY and structure>W2REC23.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
            End Try
            ' The Catch always ends in Throw, so this Return runs only after the Try has
            ' completed. The caller gets the structure by value, not a reference to any member of
            ' the instance the call was made on.
            Return RETVAL
        End Function

    End Structure
End Class
