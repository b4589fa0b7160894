Imports LorroZo.TELTANORNetBase
Partial Public Class PERPAY

    Partial Public Structure W2REC20
        Implements TELTANORNetBase.IMasterfileRetriever
        ''' <summary>
        ''' Returns a new W2REC20 built from one fixed-width line. The instance it is called on
        ''' keeps its own fields, except the layout field that each branch overwrites.
        ''' DataFormatString picks the layout: "QDBI" selects the newer one, and any other
        ''' value, an empty one included, selects the legacy one.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As W2REC20
            ' Turns one fixed-width text line into a filled W2REC20 record, using the layout the
            ' caller names. The line is first parsed by calling FromString on the sQDBIInt or
            ' sHPInt field. Each parsed piece is then copied out as a String and passed to a
            ' QSSHPNET helper chosen per field: HPStrToVBStr for text and flags,
            ' HPUnsignedNumToVar for identifiers, QDBISignedNumToVar for money,
            ' HPUnsignedNumToVBDate for the change date, and DeflateString for DiNo in the QDBI
            ' layout only. Nothing in either branch is conditional, so every record of one layout
            ' gets the same set of fields assigned. Any failure is shown in a message box and
            ' rethrown as an ApplicationException.
            Try

                ' A field that a branch does not assign keeps whatever New W2REC20(Nothing)
                ' gives it, as Filler does on the QDBI path. The RfuAmt assignments further
                ' down also depend on this constructor having created an array with at least
                ' four elements.
                Dim RetVal As New W2REC20(Nothing)

                ' Trim and UCase let values such as "qdbi" or " QDBI " select the newer
                ' layout.
                Select Case Trim(UCase(DataFormatString))
                    ' The match is made on the trimmed, upper-case copy, so only values that
                    ' reduce exactly to QDBI land here. For example, "QDBI " and "qdbi" both
                    ' match, while "QDBI2" or "Q DBI" fall through to Case Else. No layout name is
                    ' rejected: an unknown one simply takes the legacy path and is parsed as if it
                    ' were that layout.
                    Case "QDBI"
                        ' sQDBIInt is not a local, so each call replaces it and it still holds
                        ' the last parsed line after return. Every RetVal field below is read
                        ' from it, so this parse must come before any of them.
                        sQDBIInt = sQDBIInt.FromString(str)
                        ' DiNo is the only field read through DeflateString, and only in this
                        ' branch, while the legacy branch reads it as an unsigned number. Code
                        ' that compares DiNo across records of both layouts depends on these
                        ' two conversions giving the same form.
                        RetVal.DiNo = QSSHPNET.DeflateString(New String(sQDBIInt.DiNo), 2, "0", True)
                        ' Ssn, ExtrefNo, ControlDi and ActualSsn are read as unsigned numbers,
                        ' while the other identity and address fields stay text.
                        RetVal.Ssn = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.Ssn), 0)
                        ' EmpType is read as text even though it sits between Ssn and ExtrefNo,
                        ' which are numeric. Each line reads its own field of sQDBIInt and writes
                        ' its own field of RetVal, and no line reads a RetVal field set by
                        ' another. So the order of these assignments can change without changing
                        ' the result.
                        RetVal.EmpType = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EmpType))
                        RetVal.ExtrefNo = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.ExtrefNo), 0)
                        ' TaxYear goes through the text conversion and not a numeric one, as
                        ' BirthYear does further down. Callers therefore get the year in whatever
                        ' text form HPStrToVBStr returns and must convert it themselves before
                        ' doing arithmetic on it.
                        RetVal.TaxYear = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.TaxYear))
                        ' DateChanged is the only field turned into a date, and it comes from
                        ' an unsigned numeric field.
                        RetVal.DateChanged = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVBDate(New _
                            String(sQDBIInt.DateChanged))
                        ' LastName, FirstName, Mi and Suffix are kept as four separate fields and
                        ' are never joined here. SuffixIsValid is read from the line as its own
                        ' field and is not worked out from Suffix, so the two can disagree without
                        ' anything here noticing.
                        RetVal.LastName = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.LastName))
                        RetVal.FirstName = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FirstName))
                        RetVal.Mi = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Mi))
                        RetVal.Suffix = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Suffix))
                        ' Street, City and State are each converted on their own. Nothing compares
                        ' State with StateCode, which is read later from a separate field.
                        RetVal.Street = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Street))
                        RetVal.City = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.City))
                        RetVal.State = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.State))
                        ' The ZIP code arrives as three separate text pieces: ZipCode, ZipDash and
                        ' ZipExt. A caller that wants a single ZIP string has to join them itself,
                        ' because this method keeps them apart.
                        RetVal.ZipCode = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.ZipCode))
                        RetVal.ZipDash = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.ZipDash))
                        RetVal.ZipExt = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.ZipExt))
                        ' PcNo through EmpInfoRfu form an unbroken run of text conversions. Among
                        ' the fields in this run, only ControlDi further down returns to the
                        ' unsigned numeric conversion.
                        RetVal.PcNo = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PcNo))
                        RetVal.RetSystem = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.RetSystem))
                        RetVal.PayLoc = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PayLoc))
                        RetVal.PayLoc2 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PayLoc2))
                        RetVal.BirthYear = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BirthYear))
                        RetVal.ExemSit = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.ExemSit))
                        ' EmpInfoRfu, like FlagRfu and Rfu later, is copied through with the same
                        ' text conversion as any named field. Whatever the line holds in these
                        ' slots therefore reaches the caller rather than being dropped.
                        RetVal.EmpInfoRfu = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EmpInfoRfu))
                        ' ControlDi is converted as a number, but ControlSeq next to it stays
                        ' text.
                        RetVal.ControlDi = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.ControlDi), 0)
                        RetVal.ControlSeq = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.ControlSeq))
                        ' StateCode and the flag fields after it are independent one-line
                        ' conversions. None of them is tested here, so a flag such as
                        ' SuppressW2Print or HandEnteredFlag changes nothing about which other
                        ' fields are read or how they are converted.
                        RetVal.StateCode = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.StateCode))
                        RetVal.HandEnteredFlag = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.HandEnteredFlag))
                        RetVal.RetFlag = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.RetFlag))
                        RetVal.SsnFlag = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.SsnFlag))
                        RetVal.W23pSlFlag = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.W23pSlFlag))
                        RetVal.RetplanFlag = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.RetplanFlag))
                        RetVal.StatEmployee = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.StatEmployee))
                        RetVal.RecordSource = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.RecordSource))
                        ' The validity and print flags stay as the text that HPStrToVBStr
                        ' returns. Nothing here turns them into Boolean values, so callers
                        ' must test them as strings.
                        RetVal.StateGrossIsValid = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.StateGrossIsValid))
                        RetVal.SuffixIsValid = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.SuffixIsValid))
                        RetVal.SuppressW2Print = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.SuppressW2Print))
                        RetVal.SsnChgFlag = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.SsnChgFlag))
                        RetVal.FlagRfu = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FlagRfu))
                        ' Every money amount, in both branches, goes through
                        ' QDBISignedNumToVar with 2 as its second argument. Identifiers such
                        ' as Ssn and ControlDi use the unsigned conversion with 0. A new
                        ' amount field should follow the same pattern so it converts like its
                        ' neighbours.
                        RetVal.FedGross = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.FedGross), 2)
                        ' Where a gross and its tax both exist, they are read as separate amounts:
                        ' FicaGross then Fica, and MedicareGross then Medicare. Nothing compares
                        ' one with the other, so a record whose tax exceeds its gross passes
                        ' through unchanged.
                        RetVal.FicaGross = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.FicaGross), 2)
                        RetVal.Fica = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Fica), 2)
                        RetVal.MedicareGross = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.MedicareGross), 2)
                        RetVal.Medicare = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Medicare), 2)
                        RetVal.Fit = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Fit), 2)
                        RetVal.Sit = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Sit), 2)
                        RetVal.Sdi = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Sdi), 2)
                        RetVal.Eic = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Eic), 2)
                        RetVal.CarAmount = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.CarAmount), 2)
                        RetVal.FringeOther = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.FringeOther), 2)
                        RetVal.NtxGross = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.NtxGross), 2)
                        RetVal.Gli = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Gli), 2)
                        RetVal.Sui = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Sui), 2)
                        RetVal.NqpNon457 = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.NqpNon457), 2)
                        RetVal.Nqp457 = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Nqp457), 2)
                        RetVal.Eme = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Eme), 2)
                        RetVal.StateGross = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.StateGross), 2)
                        RetVal.RetAddBack = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.RetAddBack), 2)
                        RetVal.DepCare = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.DepCare), 2)
                        ' The local amounts come as two numbered pairs, LocalGross1 with LocalTax1
                        ' and LocalGross2 with LocalTax2. The two LocalCode text fields are
                        ' assigned only after both pairs. A third local slot would need a gross
                        ' line, a tax line and a code line added to both branches.
                        RetVal.LocalGross1 = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.LocalGross1), 2)
                        RetVal.LocalTax1 = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.LocalTax1), 2)
                        RetVal.LocalGross2 = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.LocalGross2), 2)
                        RetVal.LocalTax2 = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.LocalTax2), 2)
                        RetVal.LocalCode1 = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.LocalCode1))
                        RetVal.LocalCode2 = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.LocalCode2))
                        ' DcCode with DcEmpe and DcEmpr, and then AddDcCode1 to AddDcCode3 with
                        ' their Empe and Empr amounts, form four groups. Each group is one text
                        ' code followed by two signed amounts. A code and its amounts are
                        ' converted independently, so a blank code does not stop its amounts being
                        ' read.
                        RetVal.DcCode = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.DcCode))
                        RetVal.DcEmpe = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.DcEmpe), 2)
                        RetVal.DcEmpr = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.DcEmpr), 2)
                        RetVal.AddDcCode1 = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.AddDcCode1))
                        RetVal.AddDcEmpe1 = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.AddDcEmpe1), 2)
                        RetVal.AddDcEmpr1 = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.AddDcEmpr1), 2)
                        RetVal.AddDcCode2 = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.AddDcCode2))
                        RetVal.AddDcEmpe2 = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.AddDcEmpe2), 2)
                        RetVal.AddDcEmpr2 = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.AddDcEmpr2), 2)
                        RetVal.AddDcCode3 = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.AddDcCode3))
                        RetVal.AddDcEmpe3 = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.AddDcEmpe3), 2)
                        RetVal.AddDcEmpr3 = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.AddDcEmpr3), 2)
                        ' Ret1Ts, Ret2Ts and Ret3Ts are three separately named fields and not an
                        ' array, unlike RfuAmt below. Each one must therefore be assigned by name
                        ' in both branches.
                        RetVal.SickPay = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.SickPay), 2)
                        RetVal.Ret1Ts = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Ret1Ts), 2)
                        RetVal.Ret2Ts = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Ret2Ts), 2)
                        RetVal.Ret3Ts = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Ret3Ts), 2)
                        RetVal.Section125 = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Section125), 2)
                        RetVal.OtherNtx = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.OtherNtx), 2)
                        RetVal.UncollOasdi = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.UncollOasdi), 2)
                        RetVal.UncollMedi = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.UncollMedi), 2)
                        ''New added statement for record u2one99
                        RetVal.CityCode1 = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.CityCode1))
                        ' CityCode1 and CityCode2 are set before their CityGross and CityTax
                        ' amounts, which is the reverse of the LocalCode lines above. As with
                        ' every assignment here, this order has no effect on the record that is
                        ' returned.
                        RetVal.CityCode2 = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.CityCode2))
                        RetVal.CityGross1 = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.CityGross1), 2)
                        RetVal.CityTax1 = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.CityTax1), 2)
                        RetVal.CityGross2 = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.CityGross2), 2)
                        RetVal.CityTax2 = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.CityTax2), 2)

                        ' FitAddbackGross and SitAddbackGross are stored as separate amounts. They
                        ' are not added into FedGross or StateGross here, so any combining is left
                        ' to the code that uses the record.
                        RetVal.FitAddbackGross = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.FitAddbackGross), 2)
                        RetVal.EmployerHsa = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.EmployerHsa), 2)
                        RetVal.SitAddbackGross = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.SitAddbackGross), 2)
                        ' The Roth amounts are not adjacent: Roth401k and Roth403b are here, but
                        ' Roth457b follows EmployerHealth. Anyone looking for every Roth field
                        ' must not stop at Roth403b.
                        RetVal.Roth401k = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Roth401k), 2)
                        RetVal.Roth403b = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Roth403b), 2)
                        RetVal.EmployerMsa = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.EmployerMsa), 2)
                        RetVal.Seber = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Seber), 2)
                        RetVal.AdoptionBen = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.AdoptionBen), 2)
                        RetVal.HireExemWages = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.HireExemWages), 2)
                        ' EmployerHealthAdj is read as its own signed amount and is not applied to
                        ' EmployerHealth. Callers receive the two values side by side and must
                        ' combine them themselves.
                        RetVal.EmployerHealth = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.EmployerHealth), 2)
                        RetVal.Roth457b = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Roth457b), 2)
                        RetVal.EmployerHealthAdj = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.EmployerHealthAdj), 2)
                        ' StateNtxGross and StateOtherNtx are read separately from NtxGross and
                        ' OtherNtx, which appear earlier. Nothing here copies one set into the
                        ' other when a value is missing.
                        RetVal.StateNtxGross = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.StateNtxGross), 2)
                        RetVal.StateOtherNtx = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.StateOtherNtx), 2)
                        'New constants for record u299
                        RetVal.RfuAmt(0) = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.RfuAmt_1), 2)
                        ' The layout calls these fields RfuAmt_1 to RfuAmt_4, but RetVal stores
                        ' them at indexes 0 to 3. For example, RfuAmt_3 from the line ends up in
                        ' RfuAmt(2), so code that goes by the layout number must subtract one to
                        ' get the index.
                        RetVal.RfuAmt(1) = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.RfuAmt_2), 2)
                        RetVal.RfuAmt(2) = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.RfuAmt_3), 2)
                        RetVal.RfuAmt(3) = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.RfuAmt_4), 2)
                        'New constants for record u2g1
                        RetVal.SsnChgDiSsn = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.SsnChgDiSsn))
                        ' ActualSsn goes through the same unsigned conversion as Ssn, while
                        ' SsnChgDiSsn just above it stays text.
                        RetVal.ActualSsn = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar( _
                            New String(sQDBIInt.ActualSsn), 0)
                        ' FaUseFlag and the four Fa text fields after it are all copied
                        ' unconditionally. FaUseFlag is not consulted, so FaStateProvince,
                        ' FaPostalCode, FaCountryCode and FaCountryName are filled whether or not
                        ' the flag is set.
                        RetVal.FaUseFlag = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FaUseFlag))
                        RetVal.FaStateProvince = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FaStateProvince))
                        RetVal.FaPostalCode = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FaPostalCode))
                        RetVal.FaCountryCode = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FaCountryCode))
                        RetVal.FaCountryName = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FaCountryName))
                        ' Rfu is the last field assigned in this branch. A field added to the QDBI
                        ' layout after it needs its own line here and a matching line in Case
                        ' Else.
                        RetVal.Rfu = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Rfu))

                    ' Legacy layout. Apart from DiNo and Filler, this branch sets the same
                    ' fields with the same conversions as the QDBI branch. A field added to
                    ' one layout needs the matching line in the other, or records read through
                    ' that layout keep the value the constructor gave that field.
                    Case Else
                        ' As in the QDBI branch, sHPInt is overwritten on each call and must
                        ' be filled before the field reads that follow.
                        sHPInt = sHPInt.FromString(str)
                        RetVal.DiNo = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.DiNo), 0)
                        ' Filler is read only in the legacy layout.
                        RetVal.Filler = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.Filler), 0)
                        ' From Ssn onward the assignments also come in the same order as in the
                        ' QDBI branch. That keeps the two blocks easy to compare line by line when
                        ' a field is added or its conversion changes.
                        RetVal.Ssn = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.Ssn), 0)
                        RetVal.EmpType = QSSHPNET.HPStrToVBStr(New String(sHPInt.EmpType))
                        RetVal.ExtrefNo = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.ExtrefNo), 0)
                        ' TaxYear is read as text here as well, so records from both layouts give
                        ' callers the year in the same form.
                        RetVal.TaxYear = QSSHPNET.HPStrToVBStr(New String(sHPInt.TaxYear))
                        ' Uses the same date conversion as the QDBI branch.
                        RetVal.DateChanged = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVBDate(New String(sHPInt.DateChanged))
                        ' As in the QDBI branch, the name, address and ZIP parts are converted one
                        ' field at a time. None of them is joined, trimmed further or checked for
                        ' being blank by this method.
                        RetVal.LastName = QSSHPNET.HPStrToVBStr(New String(sHPInt.LastName))
                        RetVal.FirstName = QSSHPNET.HPStrToVBStr(New String(sHPInt.FirstName))
                        RetVal.Mi = QSSHPNET.HPStrToVBStr(New String(sHPInt.Mi))
                        RetVal.Suffix = QSSHPNET.HPStrToVBStr(New String(sHPInt.Suffix))
                        RetVal.Street = QSSHPNET.HPStrToVBStr(New String(sHPInt.Street))
                        RetVal.City = QSSHPNET.HPStrToVBStr(New String(sHPInt.City))
                        RetVal.State = QSSHPNET.HPStrToVBStr(New String(sHPInt.State))
                        RetVal.ZipCode = QSSHPNET.HPStrToVBStr(New String(sHPInt.ZipCode))
                        RetVal.ZipDash = QSSHPNET.HPStrToVBStr(New String(sHPInt.ZipDash))
                        RetVal.ZipExt = QSSHPNET.HPStrToVBStr(New String(sHPInt.ZipExt))
                        RetVal.PcNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.PcNo))
                        RetVal.RetSystem = QSSHPNET.HPStrToVBStr(New String(sHPInt.RetSystem))
                        RetVal.PayLoc = QSSHPNET.HPStrToVBStr(New String(sHPInt.PayLoc))
                        RetVal.PayLoc2 = QSSHPNET.HPStrToVBStr(New String(sHPInt.PayLoc2))
                        RetVal.BirthYear = QSSHPNET.HPStrToVBStr(New String(sHPInt.BirthYear))
                        RetVal.ExemSit = QSSHPNET.HPStrToVBStr(New String(sHPInt.ExemSit))
                        RetVal.EmpInfoRfu = QSSHPNET.HPStrToVBStr(New String(sHPInt.EmpInfoRfu))
                        ' ControlDi is numeric and ControlSeq is text here too, so the pair has
                        ' the same shape from either layout.
                        RetVal.ControlDi = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.ControlDi), 0)
                        RetVal.ControlSeq = QSSHPNET.HPStrToVBStr(New String(sHPInt.ControlSeq))
                        RetVal.StateCode = QSSHPNET.HPStrToVBStr(New String(sHPInt.StateCode))
                        RetVal.HandEnteredFlag = QSSHPNET.HPStrToVBStr(New String(sHPInt.HandEnteredFlag))
                        RetVal.RetFlag = QSSHPNET.HPStrToVBStr(New String(sHPInt.RetFlag))
                        RetVal.SsnFlag = QSSHPNET.HPStrToVBStr(New String(sHPInt.SsnFlag))
                        RetVal.W23pSlFlag = QSSHPNET.HPStrToVBStr(New String(sHPInt.W23pSlFlag))
                        RetVal.RetplanFlag = QSSHPNET.HPStrToVBStr(New String(sHPInt.RetplanFlag))
                        RetVal.StatEmployee = QSSHPNET.HPStrToVBStr(New String(sHPInt.StatEmployee))
                        RetVal.RecordSource = QSSHPNET.HPStrToVBStr(New String(sHPInt.RecordSource))
                        ' These flags reach the caller as text in the legacy layout as well. A
                        ' test written for QDBI records works unchanged on legacy ones.
                        RetVal.StateGrossIsValid = QSSHPNET.HPStrToVBStr(New String(sHPInt.StateGrossIsValid))
                        RetVal.SuffixIsValid = QSSHPNET.HPStrToVBStr(New String(sHPInt.SuffixIsValid))
                        RetVal.SuppressW2Print = QSSHPNET.HPStrToVBStr(New String(sHPInt.SuppressW2Print))
                        RetVal.SsnChgFlag = QSSHPNET.HPStrToVBStr(New String(sHPInt.SsnChgFlag))
                        RetVal.FlagRfu = QSSHPNET.HPStrToVBStr(New String(sHPInt.FlagRfu))

                        ' The legacy amounts use the same signed conversion and argument as
                        ' the newer layout, so the legacy amount fields must be in the form
                        ' that this conversion reads.
                        RetVal.FedGross = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sHPInt.FedGross), 2)
                        RetVal.FicaGross = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sHPInt.FicaGross), 2)
                        RetVal.Fica = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sHPInt.Fica), 2)
                        RetVal.MedicareGross = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sHPInt.MedicareGross), 2)
                        RetVal.Medicare = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sHPInt.Medicare), 2)
                        RetVal.Fit = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sHPInt.Fit), 2)
                        RetVal.Sit = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sHPInt.Sit), 2)
                        RetVal.Sdi = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sHPInt.Sdi), 2)
                        RetVal.Eic = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sHPInt.Eic), 2)
                        RetVal.CarAmount = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sHPInt.CarAmount), 2)
                        RetVal.FringeOther = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sHPInt.FringeOther), 2)
                        RetVal.NtxGross = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sHPInt.NtxGross), 2)
                        RetVal.Gli = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sHPInt.Gli), 2)
                        RetVal.Sui = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sHPInt.Sui), 2)
                        RetVal.NqpNon457 = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sHPInt.NqpNon457), 2)
                        RetVal.Nqp457 = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sHPInt.Nqp457), 2)
                        RetVal.Eme = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sHPInt.Eme), 2)
                        RetVal.StateGross = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sHPInt.StateGross), 2)
                        RetVal.RetAddBack = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sHPInt.RetAddBack), 2)
                        RetVal.DepCare = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sHPInt.DepCare), 2)
                        ' The LocalGross and LocalTax pairs again come before LocalCode1 and
                        ' LocalCode2, mirroring the QDBI block.
                        RetVal.LocalGross1 = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sHPInt.LocalGross1), 2)
                        RetVal.LocalTax1 = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sHPInt.LocalTax1), 2)
                        RetVal.LocalGross2 = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sHPInt.LocalGross2), 2)
                        RetVal.LocalTax2 = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sHPInt.LocalTax2), 2)
                        RetVal.LocalCode1 = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.LocalCode1))
                        RetVal.LocalCode2 = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.LocalCode2))
                        RetVal.DcCode = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.DcCode))
                        ' These are the same four code-and-two-amounts groups as in the QDBI
                        ' branch: DcCode first, then AddDcCode1 to AddDcCode3. Each code is
                        ' converted independently of its amounts.
                        RetVal.DcEmpe = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sHPInt.DcEmpe), 2)
                        RetVal.DcEmpr = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sHPInt.DcEmpr), 2)
                        RetVal.AddDcCode1 = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.AddDcCode1))
                        RetVal.AddDcEmpe1 = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sHPInt.AddDcEmpe1), 2)
                        RetVal.AddDcEmpr1 = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sHPInt.AddDcEmpr1), 2)
                        RetVal.AddDcCode2 = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.AddDcCode2))
                        RetVal.AddDcEmpe2 = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sHPInt.AddDcEmpe2), 2)
                        RetVal.AddDcEmpr2 = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sHPInt.AddDcEmpr2), 2)
                        RetVal.AddDcCode3 = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.AddDcCode3))
                        RetVal.AddDcEmpe3 = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sHPInt.AddDcEmpe3), 2)
                        RetVal.AddDcEmpr3 = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sHPInt.AddDcEmpr3), 2)
                        RetVal.SickPay = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sHPInt.SickPay), 2)
                        ' Ret1Ts to Ret3Ts are assigned by name here as well. A fourth one would
                        ' need a line in both branches.
                        RetVal.Ret1Ts = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sHPInt.Ret1Ts), 2)
                        RetVal.Ret2Ts = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sHPInt.Ret2Ts), 2)
                        RetVal.Ret3Ts = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sHPInt.Ret3Ts), 2)
                        RetVal.Section125 = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sHPInt.Section125), 2)
                        RetVal.OtherNtx = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sHPInt.OtherNtx), 2)
                        RetVal.UncollOasdi = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sHPInt.UncollOasdi), 2)
                        RetVal.UncollMedi = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sHPInt.UncollMedi), 2)


                        ' CityCode1 and CityCode2 precede their gross and tax amounts, as in the
                        ' QDBI branch.
                        RetVal.CityCode1 = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.CityCode1))
                        RetVal.CityCode2 = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.CityCode2))
                        RetVal.CityGross1 = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sHPInt.CityGross1), 2)
                        RetVal.CityTax1 = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sHPInt.CityTax1), 2)
                        RetVal.CityGross2 = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sHPInt.CityGross2), 2)
                        RetVal.CityTax2 = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sHPInt.CityTax2), 2)
                        'should be +02 -- not +01
                        RetVal.FitAddbackGross = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sHPInt.FitAddbackGross), 2)
                        ' EmployerHsa, the Roth amounts, EmployerHealth and EmployerHealthAdj are
                        ' separate signed amounts here too, with no field adjusted by another.
                        RetVal.EmployerHsa = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sHPInt.EmployerHsa), 2)
                        RetVal.SitAddbackGross = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sHPInt.SitAddbackGross), 2)
                        RetVal.Roth401k = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sHPInt.Roth401k), 2)
                        RetVal.Roth403b = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sHPInt.Roth403b), 2)
                        RetVal.EmployerMsa = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sHPInt.EmployerMsa), 2)
                        RetVal.Seber = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sHPInt.Seber), 2)
                        RetVal.AdoptionBen = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sHPInt.AdoptionBen), 2)
                        RetVal.HireExemWages = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sHPInt.HireExemWages), 2)
                        RetVal.EmployerHealth = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sHPInt.EmployerHealth), 2)
                        RetVal.Roth457b = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sHPInt.Roth457b), 2)
                        RetVal.EmployerHealthAdj = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sHPInt.EmployerHealthAdj), 2)
                        RetVal.StateNtxGross = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sHPInt.StateNtxGross), 2)
                        RetVal.StateOtherNtx = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sHPInt.StateOtherNtx), 2)
                        'New constants for record u299
                        RetVal.RfuAmt(0) = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sHPInt.RfuAmt_1), 2)
                        ' The same index shift as in the QDBI branch applies: RfuAmt_1 goes to
                        ' RfuAmt(0) and RfuAmt_4 to RfuAmt(3).
                        RetVal.RfuAmt(1) = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sHPInt.RfuAmt_2), 2)
                        RetVal.RfuAmt(2) = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sHPInt.RfuAmt_3), 2)
                        RetVal.RfuAmt(3) = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sHPInt.RfuAmt_4), 2)
                        'New constants for record u2g1
                        RetVal.SsnChgDiSsn = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.SsnChgDiSsn))
                        ' Uses the same unsigned conversion as ActualSsn in the QDBI branch.
                        RetVal.ActualSsn = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.ActualSsn), 0)
                        ' created 10/21/15 for FATCA
                        RetVal.FaUseFlag = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.FaUseFlag))
                        ' The Fa text fields are copied whatever FaUseFlag holds, exactly as in
                        ' the QDBI branch.
                        RetVal.FaStateProvince = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.FaStateProvince))
                        RetVal.FaPostalCode = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.FaPostalCode))
                        RetVal.FaCountryCode = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.FaCountryCode))
                        RetVal.FaCountryName = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.FaCountryName))
                        ' should be "rfu" -- not rfub  created 4/5/2015
                        RetVal.Rfu = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.Rfu))

                End Select

                ' Reached only when every conversion in the chosen branch has succeeded. A
                ' failure in any single field discards the partly filled record.
                Return RetVal

            Catch ex As Exception
                ' MsgBox shows the error and waits until the user closes it, and only then
                ' does the exception go on to the caller.
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>W2REC20.  message>" &
                    ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                ' Callers always get an ApplicationException, whatever failed. The original
                ' exception is not attached as InnerException; only its message and stack
                ' trace text are copied into the new message, so the new exception's own stack
                ' trace starts here.
                Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>W2REC20.  message>" &
                    ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function
    End Structure
End Class
