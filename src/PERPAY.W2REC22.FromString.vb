Partial Public Class PERPAY

    Partial Public Structure W2REC22
        Implements TELTANORNetBase.IMasterfileRetriever
        ''' <param name="DataFormatString">Used To Specify Various Data Formats </param>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As PERPAY.W2REC22 _

            ' Converts one fixed-layout text record into a W2REC22. The format string picks
            ' the layout: QDBI uses sQDBIInt, and any other value uses sHPInt. Both branches
            ' fill the same fields in the same order, except DiNo and Filler. A new field must
            ' be added to both branches, or one format will leave it at the constructor's
            ' value.
            Try
                ' A new record is built on every call, so nothing from an earlier read carries
                ' over. Any field the chosen branch does not assign keeps the value set by
                ' this constructor.
                Dim rec As New PERPAY.W2REC22(Nothing)
                ' The format name is upper-cased and trimmed before matching, so "qdbi" and "
                ' QDBI " select the same layout as "QDBI".
                Select Case Trim(UCase(DataFormatString))
                    ' The parentheses around the literal change nothing. This case is taken only
                    ' when the trimmed, upper-cased format text is exactly QDBI, and every other
                    ' value goes to Case Else below.
                    Case ("QDBI")
                        ' The parsed layout is stored back into the field sQDBIInt rather than
                        ' a local, so afterwards that field holds the last QDBI input read
                        ' through this instance. How str is cut into fields, and what happens
                        ' when it is too short or too long, is decided by the layout's own
                        ' FromString. Any exception it raises ends in the Catch block.
                        sQDBIInt = sQDBIInt.FromString(str)
                        ' The two branches convert DiNo by different routines. QDBI passes it
                        ' through DeflateString with 2, "0" and True, while the HP branch
                        ' reads it with HPUnsignedNumToVar and 0 decimals. Code that compares
                        ' or keys on DiNo across the two formats relies on both routines
                        ' producing matching values.
                        rec.DiNo = TELTANORNetBase.QSSHPNET.DeflateString(New String(sQDBIInt.DiNo), 2, "0", True)
                        ' Every assignment in both branches targets the local rec, not Me. Apart
                        ' from the layout field refreshed above, the instance this method runs on
                        ' keeps its own values, so callers must use the returned record. From Ssn
                        ' on, the QDBI lines follow the same field order as the HP branch, so the
                        ' two can be compared line by line.
                        rec.Ssn = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.Ssn), 0)
                        ' Each layout member is passed to New String, which builds a String from
                        ' its characters before conversion. Text fields such as EmpType go through
                        ' HPStrToVBStr with no second argument, so no digit count applies to them.
                        rec.EmpType = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EmpType))
                        ' ExtrefNo is read like Ssn, through the unsigned-number converter with 0.
                        ' It reaches rec as whatever that converter returns rather than as the raw
                        ' characters.
                        rec.ExtrefNo = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.ExtrefNo), 0)
                        ' TaxYear is read as text in both branches and never passes through the
                        ' unsigned-number converter. Code that compares or adds to tax years has
                        ' to convert the value itself.
                        rec.TaxYear = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.TaxYear))
                        ' DateChanged is the only date field. In both branches it is built
                        ' from the field's unsigned-number text by HPUnsignedNumToVBDate.
                        rec.DateChanged = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.DateChanged))
                        ' The name is split into LastName, FirstName, Mi and Suffix, each from its
                        ' own layout field. This method never joins them, so whoever reads rec has
                        ' to assemble a full name.
                        rec.LastName = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.LastName))
                        rec.FirstName = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FirstName))
                        rec.Mi = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Mi))
                        rec.Suffix = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Suffix))
                        ' Street, City and State are separate text fields with no checks between
                        ' them. A blank or odd address part is passed on as HPStrToVBStr returns
                        ' it, and no error is raised here.
                        rec.Street = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Street))
                        rec.City = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.City))
                        rec.State = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.State))
                        ' ZipCode, ZipDash and ZipExt stay three separate text values. A caller
                        ' that prints a single ZIP string must join them itself.
                        rec.ZipCode = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.ZipCode))
                        rec.ZipDash = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.ZipDash))
                        rec.ZipExt = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.ZipExt))
                        ' PcNo, RetSystem, PayLoc and PayLoc2 are copied as text. This method does
                        ' no lookup or validation on them.
                        rec.PcNo = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PcNo))
                        rec.RetSystem = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.RetSystem))
                        rec.PayLoc = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PayLoc))
                        rec.PayLoc2 = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PayLoc2))
                        ' BirthYear, like TaxYear, is kept as text rather than as a number.
                        rec.BirthYear = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BirthYear))
                        rec.ExemSit = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.ExemSit))
                        rec.EmpInfoRfu = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EmpInfoRfu))
                        ' ControlDi is read as a number with 0, but ControlSeq on the next line
                        ' stays text. The two control fields therefore reach rec as different
                        ' kinds of value.
                        rec.ControlDi = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.ControlDi), 0)
                        rec.ControlSeq = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.ControlSeq))
                        rec.StateCode = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.StateCode))
                        ' From HandEnteredFlag through FlagRfu, every flag stays a string and none
                        ' becomes a Boolean. Tests on these flags must compare their text.
                        rec.HandEnteredFlag = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.HandEnteredFlag))
                        rec.RetFlag = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.RetFlag))
                        rec.SsnFlag = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.SsnFlag))
                        rec.W23pSlFlag = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.W23pSlFlag))
                        rec.RetplanFlag = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.RetplanFlag))
                        rec.StatEmployee = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.StatEmployee))
                        ' RecordSource sits among the flags and is read the same way, as text.
                        rec.RecordSource = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.RecordSource))
                        ' StateGrossIsValid and SuffixIsValid are plain text, like the other
                        ' flags. This method never consults them, so StateGross and Suffix are
                        ' converted whatever these flags hold.
                        rec.StateGrossIsValid = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.StateGrossIsValid))
                        rec.SuffixIsValid = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.SuffixIsValid))
                        rec.SuppressW2Print = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.SuppressW2Print))
                        rec.SsnChgFlag = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.SsnChgFlag))
                        rec.FlagRfu = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FlagRfu))
                        ' Every money field passes 2 to its converter, and every numeric
                        ' identifier passes 0 (Ssn, ExtrefNo, ControlDi, ActualSsn). Keep that
                        ' pairing when adding fields. The same characters read with a
                        ' different second argument give a different value.
                        rec.FedGross = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.FedGross), 2)
                        ' FicaGross and Fica, and MedicareGross and Medicare below, are each read
                        ' from their own field. Nothing here checks a tax against its gross, so a
                        ' mismatched pair passes through unchanged.
                        rec.FicaGross = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.FicaGross), 2)
                        rec.Fica = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Fica), 2)
                        rec.MedicareGross = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.MedicareGross), 2)
                        rec.Medicare = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Medicare), 2)
                        ' Fit, Sit, Sdi and Eic use the same converter and argument as the gross
                        ' amounts. Any sign in the record reaches rec exactly as that converter
                        ' reads it.
                        rec.Fit = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Fit), 2)
                        rec.Sit = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Sit), 2)
                        rec.Sdi = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Sdi), 2)
                        rec.Eic = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Eic), 2)
                        rec.CarAmount = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.CarAmount), 2)
                        rec.FringeOther = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.FringeOther), 2)
                        rec.NtxGross = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.NtxGross), 2)
                        rec.Gli = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Gli), 2)
                        rec.Sui = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Sui), 2)
                        ' NqpNon457 and Nqp457 come from two separate fields, and neither is
                        ' derived from the other.
                        rec.NqpNon457 = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.NqpNon457), 2)
                        rec.Nqp457 = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Nqp457), 2)
                        rec.Eme = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Eme), 2)
                        ' StateGross is converted on every call, whatever StateGrossIsValid held a
                        ' few lines above.
                        rec.StateGross = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.StateGross), 2)
                        rec.RetAddBack = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.RetAddBack), 2)
                        rec.DepCare = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.DepCare), 2)
                        ' LocalGross1 through LocalTax2 are amounts, while LocalCode1 and
                        ' LocalCode2 follow as text. In this stretch the converter changes from
                        ' line to line, so each field must keep its own converter when lines are
                        ' edited or moved.
                        rec.LocalGross1 = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.LocalGross1), 2)
                        rec.LocalTax1 = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.LocalTax1), 2)
                        rec.LocalGross2 = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.LocalGross2), 2)
                        rec.LocalTax2 = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.LocalTax2), 2)
                        rec.LocalCode1 = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.LocalCode1))
                        rec.LocalCode2 = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.LocalCode2))
                        ' DcCode is text, and its two amounts DcEmpe and DcEmpr follow it. The
                        ' three AddDc groups below repeat this code-then-two-amounts pattern as
                        ' separate scalar fields, not as an array like RfuAmt.
                        rec.DcCode = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.DcCode))
                        rec.DcEmpe = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.DcEmpe), 2)
                        rec.DcEmpr = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.DcEmpr), 2)
                        ' A fourth AddDc group would need new members in rec, in both layouts and
                        ' in both branches. No loop here picks up extra groups.
                        rec.AddDcCode1 = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.AddDcCode1))
                        rec.AddDcEmpe1 = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.AddDcEmpe1), 2)
                        rec.AddDcEmpr1 = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.AddDcEmpr1), 2)
                        rec.AddDcCode2 = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.AddDcCode2))
                        rec.AddDcEmpe2 = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.AddDcEmpe2), 2)
                        rec.AddDcEmpr2 = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.AddDcEmpr2), 2)
                        rec.AddDcCode3 = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.AddDcCode3))
                        rec.AddDcEmpe3 = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.AddDcEmpe3), 2)
                        rec.AddDcEmpr3 = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.AddDcEmpr3), 2)
                        ' SickPay through UncollMedi are all amounts read with 2. The three Ret*Ts
                        ' fields are separate values and are not summed here.
                        rec.SickPay = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.SickPay), 2)
                        rec.Ret1Ts = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Ret1Ts), 2)
                        rec.Ret2Ts = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Ret2Ts), 2)
                        rec.Ret3Ts = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Ret3Ts), 2)
                        rec.Section125 = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Section125), 2)
                        rec.OtherNtx = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.OtherNtx), 2)
                        rec.UncollOasdi = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.UncollOasdi), 2)
                        rec.UncollMedi = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.UncollMedi), 2)
                        ' CityCode1 and CityCode2 are read before the city amounts, while
                        ' LocalCode1 and LocalCode2 come after the local amounts. The order only
                        ' mirrors the layout; each assignment is independent, so within this
                        ' method the order does not change the result.
                        rec.CityCode1 = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.CityCode1))
                        rec.CityCode2 = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.CityCode2))
                        rec.CityGross1 = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.CityGross1), 2)
                        rec.CityTax1 = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.CityTax1), 2)
                        rec.CityGross2 = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.CityGross2), 2)
                        rec.CityTax2 = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.CityTax2), 2)
                        ' FitAddbackGross and SitAddbackGross are read separately from RetAddBack
                        ' above. All three are plain amounts and are not combined.
                        rec.FitAddbackGross = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.FitAddbackGross), 2)
                        rec.EmployerHsa = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.EmployerHsa), 2)
                        rec.SitAddbackGross = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.SitAddbackGross), 2)
                        rec.Roth401k = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Roth401k), 2)
                        rec.Roth403b = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Roth403b), 2)
                        rec.EmployerMsa = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.EmployerMsa), 2)
                        rec.Seber = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Seber), 2)
                        rec.AdoptionBen = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.AdoptionBen), 2)
                        rec.HireExemWages = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.HireExemWages), 2)
                        rec.EmployerHealth = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.EmployerHealth), 2)
                        rec.Roth457b = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Roth457b), 2)
                        rec.EmployerHealthAdj = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.EmployerHealthAdj), 2)
                        ' StateNtxGross and StateOtherNtx are read independently of NtxGross and
                        ' OtherNtx. No state value is derived from its federal counterpart here.
                        rec.StateNtxGross = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.StateNtxGross), 2)
                        rec.StateOtherNtx = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.StateOtherNtx), 2)
                        ' The layout fields are numbered from 1 and the array from 0, so
                        ' RfuAmt_1 through RfuAmt_4 land in RfuAmt(0) through RfuAmt(3).
                        ' rec.RfuAmt must already hold at least four elements once the record
                        ' is built. Otherwise these assignments throw and the whole read fails
                        ' through the Catch block.
                        rec.RfuAmt(0) = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.RfuAmt_1), 2)
                        rec.RfuAmt(1) = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.RfuAmt_2), 2)
                        rec.RfuAmt(2) = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.RfuAmt_3), 2)
                        ' RfuAmt(3) is the last index assigned. If rec.RfuAmt holds more than four
                        ' elements, the extra ones keep the constructor's values.
                        rec.RfuAmt(3) = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.RfuAmt_4), 2)
                        ' SsnChgDiSsn is kept as text, unlike Ssn and ActualSsn, which both go
                        ' through the unsigned-number converter.
                        rec.SsnChgDiSsn = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.SsnChgDiSsn))
                        ' ActualSsn comes from its own layout field and uses the same converter
                        ' and 0 as Ssn. The method neither compares the two nor chooses between
                        ' them.
                        rec.ActualSsn = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.ActualSsn), 0)
                        ' FaUseFlag and the four Fa fields after it are all text. The foreign
                        ' address fields are copied whatever value FaUseFlag holds.
                        rec.FaUseFlag = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FaUseFlag))
                        rec.FaStateProvince = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FaStateProvince))
                        rec.FaPostalCode = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FaPostalCode))
                        rec.FaCountryCode = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FaCountryCode))
                        rec.FaCountryName = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FaCountryName))
                        ' Rfu is the last assignment in this branch. After it, control leaves the
                        ' Select and reaches the Return.
                        rec.Rfu = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Rfu))
                    ' Because this is Case Else and not a named case, a new format needs its own
                    ' Case placed above this line. Otherwise its records would be split by the HP
                    ' layout.
                    Case Else
                        ' Anything that does not trim and upper-case to QDBI lands here,
                        ' including an empty or misspelt format name. A wrong name is not
                        ' reported; the text is simply split by the HP layout.
                        sHPInt = sHPInt.FromString(str)
                        ' In this branch DiNo is read the same way as Ssn, ExtrefNo, ControlDi,
                        ' ActualSsn and Filler: through the unsigned-number converter with 0.
                        rec.DiNo = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.DiNo), 0)
                        ' Filler is set only in this branch. A QDBI record keeps whatever the
                        ' constructor gave Filler.
                        rec.Filler = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.Filler), 0)
                        ' From Ssn on, the HP branch repeats the QDBI assignments line for line
                        ' and differs only in reading from sHPInt. A change to any field's
                        ' converter or argument must be made in both branches.
                        rec.Ssn = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.Ssn), 0)
                        rec.EmpType = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.EmpType))
                        rec.ExtrefNo = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.ExtrefNo), 0)
                        rec.TaxYear = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.TaxYear))
                        ' The same date converter is used here as in the QDBI branch. If it throws
                        ' on this field, no record is returned and the Catch block takes over.
                        rec.DateChanged = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVBDate(New String(sHPInt.DateChanged))
                        ' The name parts are read as four separate text fields, exactly as in the
                        ' QDBI branch.
                        rec.LastName = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.LastName))
                        rec.FirstName = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.FirstName))
                        rec.Mi = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.Mi))
                        rec.Suffix = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.Suffix))
                        rec.Street = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.Street))
                        rec.City = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.City))
                        rec.State = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.State))
                        ' The three ZIP parts again stay separate text values.
                        rec.ZipCode = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.ZipCode))
                        rec.ZipDash = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.ZipDash))
                        rec.ZipExt = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.ZipExt))
                        rec.PcNo = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.PcNo))
                        rec.RetSystem = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.RetSystem))
                        rec.PayLoc = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.PayLoc))
                        rec.PayLoc2 = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.PayLoc2))
                        rec.BirthYear = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.BirthYear))
                        rec.ExemSit = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.ExemSit))
                        rec.EmpInfoRfu = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.EmpInfoRfu))
                        ' As in the QDBI branch, ControlDi is numeric and ControlSeq is text.
                        rec.ControlDi = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.ControlDi), 0)
                        rec.ControlSeq = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.ControlSeq))
                        rec.StateCode = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.StateCode))
                        ' The flags from HandEnteredFlag through FlagRfu stay strings in this
                        ' branch too.
                        rec.HandEnteredFlag = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.HandEnteredFlag))
                        rec.RetFlag = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.RetFlag))
                        rec.SsnFlag = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.SsnFlag))
                        rec.W23pSlFlag = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.W23pSlFlag))
                        rec.RetplanFlag = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.RetplanFlag))
                        rec.StatEmployee = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.StatEmployee))
                        rec.RecordSource = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.RecordSource))
                        rec.StateGrossIsValid = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.StateGrossIsValid))
                        rec.SuffixIsValid = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.SuffixIsValid))
                        rec.SuppressW2Print = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.SuppressW2Print))
                        rec.SsnChgFlag = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.SsnChgFlag))
                        rec.FlagRfu = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.FlagRfu))
                        ' The HP branch decodes amounts with the same QDBISignedNumToVar
                        ' routine and the same argument 2 as the QDBI branch. Both formats
                        ' therefore have to store money fields in the form that routine reads.
                        rec.FedGross = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sHPInt.FedGross), 2)
                        ' Each gross and its tax, such as FicaGross and Fica, is read
                        ' independently, with no consistency check.
                        rec.FicaGross = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sHPInt.FicaGross), 2)
                        rec.Fica = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sHPInt.Fica), 2)
                        rec.MedicareGross = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sHPInt.MedicareGross), 2)
                        rec.Medicare = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sHPInt.Medicare), 2)
                        rec.Fit = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sHPInt.Fit), 2)
                        rec.Sit = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sHPInt.Sit), 2)
                        rec.Sdi = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sHPInt.Sdi), 2)
                        rec.Eic = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sHPInt.Eic), 2)
                        rec.CarAmount = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sHPInt.CarAmount), 2)
                        rec.FringeOther = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sHPInt.FringeOther), 2)
                        rec.NtxGross = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sHPInt.NtxGross), 2)
                        rec.Gli = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sHPInt.Gli), 2)
                        rec.Sui = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sHPInt.Sui), 2)
                        ' NqpNon457 and Nqp457 remain two independent amounts.
                        rec.NqpNon457 = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sHPInt.NqpNon457), 2)
                        rec.Nqp457 = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sHPInt.Nqp457), 2)
                        rec.Eme = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sHPInt.Eme), 2)
                        rec.StateGross = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sHPInt.StateGross), 2)
                        rec.RetAddBack = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sHPInt.RetAddBack), 2)
                        rec.DepCare = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sHPInt.DepCare), 2)
                        ' The local amounts and their codes alternate converters here just as in
                        ' the QDBI branch.
                        rec.LocalGross1 = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sHPInt.LocalGross1), 2)
                        rec.LocalTax1 = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sHPInt.LocalTax1), 2)
                        rec.LocalGross2 = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sHPInt.LocalGross2), 2)
                        rec.LocalTax2 = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sHPInt.LocalTax2), 2)
                        rec.LocalCode1 = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.LocalCode1))
                        rec.LocalCode2 = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.LocalCode2))
                        ' DcCode and the AddDc codes are text, and the amounts between them use 2,
                        ' following the same pattern as the QDBI branch.
                        rec.DcCode = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.DcCode))
                        rec.DcEmpe = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sHPInt.DcEmpe), 2)
                        rec.DcEmpr = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sHPInt.DcEmpr), 2)
                        rec.AddDcCode1 = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.AddDcCode1))
                        rec.AddDcEmpe1 = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sHPInt.AddDcEmpe1), 2)
                        rec.AddDcEmpr1 = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sHPInt.AddDcEmpr1), 2)
                        rec.AddDcCode2 = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.AddDcCode2))
                        rec.AddDcEmpe2 = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sHPInt.AddDcEmpe2), 2)
                        rec.AddDcEmpr2 = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sHPInt.AddDcEmpr2), 2)
                        rec.AddDcCode3 = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.AddDcCode3))
                        rec.AddDcEmpe3 = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sHPInt.AddDcEmpe3), 2)
                        rec.AddDcEmpr3 = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sHPInt.AddDcEmpr3), 2)
                        ' SickPay through UncollMedi use the same converter and argument as their
                        ' QDBI counterparts.
                        rec.SickPay = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sHPInt.SickPay), 2)
                        rec.Ret1Ts = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sHPInt.Ret1Ts), 2)
                        rec.Ret2Ts = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sHPInt.Ret2Ts), 2)
                        rec.Ret3Ts = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sHPInt.Ret3Ts), 2)
                        rec.Section125 = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sHPInt.Section125), 2)
                        rec.OtherNtx = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sHPInt.OtherNtx), 2)
                        rec.UncollOasdi = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sHPInt.UncollOasdi), 2)
                        rec.UncollMedi = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sHPInt.UncollMedi), 2)
                        ' The city codes come before their amounts here as well.
                        rec.CityCode1 = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.CityCode1))
                        rec.CityCode2 = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.CityCode2))
                        rec.CityGross1 = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sHPInt.CityGross1), 2)
                        rec.CityTax1 = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sHPInt.CityTax1), 2)
                        rec.CityGross2 = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sHPInt.CityGross2), 2)
                        rec.CityTax2 = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sHPInt.CityTax2), 2)
                        ' From FitAddbackGross through StateOtherNtx, each line mirrors the QDBI
                        ' branch with only the source field changed.
                        rec.FitAddbackGross = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sHPInt.FitAddbackGross), 2)
                        rec.EmployerHsa = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sHPInt.EmployerHsa), 2)
                        rec.SitAddbackGross = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sHPInt.SitAddbackGross), 2)
                        rec.Roth401k = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sHPInt.Roth401k), 2)
                        rec.Roth403b = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sHPInt.Roth403b), 2)
                        rec.EmployerMsa = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sHPInt.EmployerMsa), 2)
                        rec.Seber = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sHPInt.Seber), 2)
                        rec.AdoptionBen = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sHPInt.AdoptionBen), 2)
                        rec.HireExemWages = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sHPInt.HireExemWages), 2)
                        rec.EmployerHealth = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sHPInt.EmployerHealth), 2)
                        rec.Roth457b = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sHPInt.Roth457b), 2)
                        rec.EmployerHealthAdj = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sHPInt.EmployerHealthAdj), 2)
                        rec.StateNtxGross = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sHPInt.StateNtxGross), 2)
                        rec.StateOtherNtx = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sHPInt.StateOtherNtx), 2)
                        ' RfuAmt_1 through RfuAmt_4 again go to indexes 0 through 3. rec.RfuAmt
                        ' needs those four slots here just as in the QDBI branch.
                        rec.RfuAmt(0) = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sHPInt.RfuAmt_1), 2)
                        rec.RfuAmt(1) = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sHPInt.RfuAmt_2), 2)
                        rec.RfuAmt(2) = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sHPInt.RfuAmt_3), 2)
                        rec.RfuAmt(3) = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sHPInt.RfuAmt_4), 2)
                        ' SsnChgDiSsn stays text here too, while ActualSsn on the next line is
                        ' converted as a number with 0.
                        rec.SsnChgDiSsn = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.SsnChgDiSsn))
                        rec.ActualSsn = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.ActualSsn), 0)
                        ' The foreign address fields are copied as text whatever FaUseFlag holds.
                        rec.FaUseFlag = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.FaUseFlag))
                        rec.FaStateProvince = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.FaStateProvince))
                        rec.FaPostalCode = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.FaPostalCode))
                        rec.FaCountryCode = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.FaCountryCode))
                        rec.FaCountryName = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.FaCountryName))
                        ' Rfu is the final field in both branches. Because W2REC22 is a structure,
                        ' the Return below hands the caller a copy of rec, not a shared reference.
                        rec.Rfu = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.Rfu))
                End Select
                ' This line is reached only when every conversion in the chosen branch
                ' succeeded, so a partly filled record is never returned.
                Return rec
            Catch ex As Exception
                ' Every failure ends here, whether it comes from the layout split or from any
                ' single converter. The dialog is modal, so the exception below is not raised
                ' until the user dismisses it.
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>W2REC22.  message>" _
                                       & ex.Message.ToString _
                                       & "<stacktrace>" _
                                       & ex.StackTrace.ToString _
                                       , MsgBoxStyle.OkOnly)
                ' The original message and stack trace survive here only as text. The caught
                ' exception is not attached as InnerException, so callers always receive an
                ' ApplicationException, whatever the cause, and cannot catch by the original
                ' type.
                Throw New ApplicationException _
                ("Error in Public FromString.  Class>PERPAY and structure>W2REC22.  message>" _
                                       & ex.Message.ToString _
                                       & "<stacktrace>" _
                                       & ex.StackTrace.ToString)

            End Try
        End Function


    End Structure


End Class
