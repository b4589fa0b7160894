' Converts one raw record string into a filled W2REC16 by picking a source layout from a format
' name and copying each parsed field through a conversion helper. The string is first split by the
' FromString of an intermediate layout member: sQDBIInt for the QDBI format, sHPInt for any other
' name. Each of that member's fields is then converted into the matching structure field. Text
' goes through HPStrToVBStr, numeric identifiers through HPUnsignedNumToVar, the change date
' through HPUnsignedNumToVBDate, and amounts through QDBISignedNumToVar. Apart from DiNo and
' Filler, both branches assign the same fields in the same order, and any exception is shown in a
' message box and then rethrown as an ApplicationException.
Imports LorroZo.TELTANORNetDatabase
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetFTS



Partial Public Class PERPAY



    Partial Public Structure W2REC16
        Implements TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Returns a new record instead of filling the instance it is called on; the only side
        ''' effect is the reassignment of the intermediate layout member. Nothing here checks that
        ''' str really matches the layout named by DataFormatString, so the caller must pass the
        ''' format the string was written in.
        ''' </summary>
        Public Function FromString(str As String, DataFormatString As String) As W2REC16
            ' The Try wraps the parse and every field conversion, so a failure in any one field
            ' aborts the whole call and no partly filled record is returned.
            Try

                ' HOLDS STARTING VALUES LOADED FROM STRING FOR A SINGLE RECORD
                Dim [structure] As New W2REC16(Nothing)

                ' HOLDS ON TO DATA FORMAT FOR WHERE TO PARSE AND INSERT.
                Select Case Trim(UCase(DataFormatString))
                    ' The match runs on the trimmed, upper-cased name, so " qdbi " selects this
                    ' branch. "HP", an empty string or any unknown name falls through to Case Else
                    ' rather than being rejected.
                    Case "QDBI"
                        ' sQDBIInt is not declared in this method, so the parsed layout outlives
                        ' the call in that outer member and is overwritten by the next QDBI call.
                        ' It must be parsed before any of the assignments below read from it.
                        sQDBIInt = sQDBIInt.FromString(str)
                        ' In this branch DiNo goes through DeflateString with 2, "0" and True,
                        ' whereas the Else branch uses HPUnsignedNumToVar with 0. The value stored
                        ' in DiNo therefore depends on which format was named, and code that
                        ' compares DiNo across sources has to allow for both conversions.
                        [structure].DiNo = QSSHPNET.DeflateString(sQDBIInt.DiNo, 2, "0", True)
                        ' Ssn, ExtrefNo, ControlDi and ActualSsn are the fields converted with
                        ' HPUnsignedNumToVar and argument 0, in both branches.
                        [structure].Ssn = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.Ssn, 0)
                        ' The remaining identity fields are plain text passed through
                        ' HPStrToVBStr, so this method applies no length or content rule to them.
                        [structure].EmpType = QSSHPNET.HPStrToVBStr(sQDBIInt.EmpType)
                        [structure].ExtrefNo = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.ExtrefNo, 0)
                        [structure].TaxYear = QSSHPNET.HPStrToVBStr(sQDBIInt.TaxYear)
                        ' DateChanged is the only field converted with HPUnsignedNumToVBDate; its
                        ' source value is an unsigned number, not text.
                        [structure].DateChanged = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.DateChanged)
                        ' Name and address parts are kept as separate text fields. ZipCode,
                        ' ZipDash and ZipExt stay three fields here and are not joined into one
                        ' postal code.
                        [structure].LastName = QSSHPNET.HPStrToVBStr(sQDBIInt.LastName)
                        [structure].FirstName = QSSHPNET.HPStrToVBStr(sQDBIInt.FirstName)
                        [structure].Mi = QSSHPNET.HPStrToVBStr(sQDBIInt.Mi)
                        [structure].Suffix = QSSHPNET.HPStrToVBStr(sQDBIInt.Suffix)
                        [structure].Street = QSSHPNET.HPStrToVBStr(sQDBIInt.Street)
                        [structure].City = QSSHPNET.HPStrToVBStr(sQDBIInt.City)
                        [structure].State = QSSHPNET.HPStrToVBStr(sQDBIInt.State)
                        [structure].ZipCode = QSSHPNET.HPStrToVBStr(sQDBIInt.ZipCode)
                        [structure].ZipDash = QSSHPNET.HPStrToVBStr(sQDBIInt.ZipDash)
                        [structure].ZipExt = QSSHPNET.HPStrToVBStr(sQDBIInt.ZipExt)
                        [structure].PcNo = QSSHPNET.HPStrToVBStr(sQDBIInt.PcNo)
                        [structure].RetSystem = QSSHPNET.HPStrToVBStr(sQDBIInt.RetSystem)
                        [structure].PayLoc = QSSHPNET.HPStrToVBStr(sQDBIInt.PayLoc)
                        [structure].PayLoc2 = QSSHPNET.HPStrToVBStr(sQDBIInt.PayLoc2)
                        [structure].BirthYear = QSSHPNET.HPStrToVBStr(sQDBIInt.BirthYear)
                        [structure].ExemSit = QSSHPNET.HPStrToVBStr(sQDBIInt.ExemSit)
                        'Next 41
                        [structure].EmpInfoRfu = QSSHPNET.HPStrToVBStr(sQDBIInt.EmpInfoRfu)
                        ' ControlDi is numeric while its companion ControlSeq below stays text, so
                        ' the two cannot be treated as one value without a conversion.
                        [structure].ControlDi = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.ControlDi, 0)
                        [structure].ControlSeq = QSSHPNET.HPStrToVBStr(sQDBIInt.ControlSeq)
                        [structure].StateCode = QSSHPNET.HPStrToVBStr(sQDBIInt.StateCode)
                        [structure].HandEnteredFlag = QSSHPNET.HPStrToVBStr(sQDBIInt.HandEnteredFlag)
                        ' The flag fields are copied as text without checking their values, so any
                        ' character found in the source reaches the record unchanged.
                        [structure].RetFlag = QSSHPNET.HPStrToVBStr(sQDBIInt.RetFlag)
                        [structure].SsnFlag = QSSHPNET.HPStrToVBStr(sQDBIInt.SsnFlag)
                        [structure].W23pSlFlag = QSSHPNET.HPStrToVBStr(sQDBIInt.W23pSlFlag)
                        [structure].RetplanFlag = QSSHPNET.HPStrToVBStr(sQDBIInt.RetplanFlag)
                        [structure].StatEmployee = QSSHPNET.HPStrToVBStr(sQDBIInt.StatEmployee)
                        'Next 42
                        [structure].RecordSource = QSSHPNET.HPStrToVBStr(sQDBIInt.RecordSource)
                        ' The validity and suppress-print markers are likewise text copies; any
                        ' meaning given to their values lives in code that reads the record.
                        [structure].StateGrossIsValid = QSSHPNET.HPStrToVBStr(sQDBIInt.StateGrossIsValid)
                        [structure].SuffixIsValid = QSSHPNET.HPStrToVBStr(sQDBIInt.SuffixIsValid)
                        [structure].SuppressW2Print = QSSHPNET.HPStrToVBStr(sQDBIInt.SuppressW2Print)
                        [structure].SsnChgFlag = QSSHPNET.HPStrToVBStr(sQDBIInt.SsnChgFlag)
                        [structure].FlagRfu = QSSHPNET.HPStrToVBStr(sQDBIInt.FlagRfu)


                        'Next Section
                        [structure].FedGross = QSSHPNET.QDBISignedNumToVar(sQDBIInt.FedGross, 2)
                        ' From here, every money field uses QDBISignedNumToVar with argument 2,
                        ' the same call the Else branch makes. Amounts are therefore converted the
                        ' same way whichever format name was given.
                        [structure].FicaGross = QSSHPNET.QDBISignedNumToVar(sQDBIInt.FicaGross, 2)
                        [structure].Fica = QSSHPNET.QDBISignedNumToVar(sQDBIInt.Fica, 2)
                        [structure].MedicareGross = QSSHPNET.QDBISignedNumToVar(sQDBIInt.MedicareGross, 2)
                        [structure].Medicare = QSSHPNET.QDBISignedNumToVar(sQDBIInt.Medicare, 2)
                        [structure].Fit = QSSHPNET.QDBISignedNumToVar(sQDBIInt.Fit, 2)
                        [structure].Sit = QSSHPNET.QDBISignedNumToVar(sQDBIInt.Sit, 2)
                        [structure].Sdi = QSSHPNET.QDBISignedNumToVar(sQDBIInt.Sdi, 2)
                        [structure].Eic = QSSHPNET.QDBISignedNumToVar(sQDBIInt.Eic, 2)
                        [structure].CarAmount = QSSHPNET.QDBISignedNumToVar(sQDBIInt.CarAmount, 2)
                        [structure].FringeOther = QSSHPNET.QDBISignedNumToVar(sQDBIInt.FringeOther, 2)
                        [structure].NtxGross = QSSHPNET.QDBISignedNumToVar(sQDBIInt.NtxGross, 2)
                        [structure].Gli = QSSHPNET.QDBISignedNumToVar(sQDBIInt.Gli, 2)
                        [structure].Sui = QSSHPNET.QDBISignedNumToVar(sQDBIInt.Sui, 2)
                        [structure].NqpNon457 = QSSHPNET.QDBISignedNumToVar(sQDBIInt.NqpNon457, 2)
                        [structure].Nqp457 = QSSHPNET.QDBISignedNumToVar(sQDBIInt.Nqp457, 2)
                        [structure].Eme = QSSHPNET.QDBISignedNumToVar(sQDBIInt.Eme, 2)
                        [structure].StateGross = QSSHPNET.QDBISignedNumToVar(sQDBIInt.StateGross, 2)
                        [structure].RetAddBack = QSSHPNET.QDBISignedNumToVar(sQDBIInt.RetAddBack, 2)
                        [structure].DepCare = QSSHPNET.QDBISignedNumToVar(sQDBIInt.DepCare, 2)
                        ' Each local item has a gross and a tax amount; their codes, LocalCode1
                        ' and LocalCode2, are set after all four amounts.
                        [structure].LocalGross1 = QSSHPNET.QDBISignedNumToVar(sQDBIInt.LocalGross1, 2)
                        [structure].LocalTax1 = QSSHPNET.QDBISignedNumToVar(sQDBIInt.LocalTax1, 2)
                        [structure].LocalGross2 = QSSHPNET.QDBISignedNumToVar(sQDBIInt.LocalGross2, 2)
                        [structure].LocalTax2 = QSSHPNET.QDBISignedNumToVar(sQDBIInt.LocalTax2, 2)
                        [structure].LocalCode1 = QSSHPNET.HPStrToVBStr(sQDBIInt.LocalCode1)
                        [structure].LocalCode2 = QSSHPNET.HPStrToVBStr(sQDBIInt.LocalCode2)
                        [structure].DcCode = QSSHPNET.HPStrToVBStr(sQDBIInt.DcCode)
                        ' DcCode with DcEmpe and DcEmpr forms a code-plus-two-amounts group that
                        ' AddDc 1 to 3 repeat. Adding another group means adding the same three
                        ' assignments to both branches.
                        [structure].DcEmpe = QSSHPNET.QDBISignedNumToVar(sQDBIInt.DcEmpe, 2)
                        [structure].DcEmpr = QSSHPNET.QDBISignedNumToVar(sQDBIInt.DcEmpr, 2)
                        [structure].AddDcCode1 = QSSHPNET.HPStrToVBStr(sQDBIInt.AddDcCode1)
                        [structure].AddDcEmpe1 = QSSHPNET.QDBISignedNumToVar(sQDBIInt.AddDcEmpe1, 2)
                        [structure].AddDcEmpr1 = QSSHPNET.QDBISignedNumToVar(sQDBIInt.AddDcEmpr1, 2)
                        [structure].AddDcCode2 = QSSHPNET.HPStrToVBStr(sQDBIInt.AddDcCode2)
                        [structure].AddDcEmpe2 = QSSHPNET.QDBISignedNumToVar(sQDBIInt.AddDcEmpe2, 2)
                        [structure].AddDcEmpr2 = QSSHPNET.QDBISignedNumToVar(sQDBIInt.AddDcEmpr2, 2)
                        [structure].AddDcCode3 = QSSHPNET.HPStrToVBStr(sQDBIInt.AddDcCode3)
                        [structure].AddDcEmpe3 = QSSHPNET.QDBISignedNumToVar(sQDBIInt.AddDcEmpe3, 2)
                        [structure].AddDcEmpr3 = QSSHPNET.QDBISignedNumToVar(sQDBIInt.AddDcEmpr3, 2)
                        'Next section
                        [structure].SickPay = QSSHPNET.QDBISignedNumToVar(sQDBIInt.SickPay, 2)
                        ' Ret1Ts to Ret3Ts are three separate scalar fields, unlike RfuAmt further
                        ' down, which is an indexed array.
                        [structure].Ret1Ts = QSSHPNET.QDBISignedNumToVar(sQDBIInt.Ret1Ts, 2)
                        [structure].Ret2Ts = QSSHPNET.QDBISignedNumToVar(sQDBIInt.Ret2Ts, 2)
                        [structure].Ret3Ts = QSSHPNET.QDBISignedNumToVar(sQDBIInt.Ret3Ts, 2)
                        [structure].Section125 = QSSHPNET.QDBISignedNumToVar(sQDBIInt.Section125, 2)
                        [structure].OtherNtx = QSSHPNET.QDBISignedNumToVar(sQDBIInt.OtherNtx, 2)
                        [structure].UncollOasdi = QSSHPNET.QDBISignedNumToVar(sQDBIInt.UncollOasdi, 2)
                        [structure].UncollMedi = QSSHPNET.QDBISignedNumToVar(sQDBIInt.UncollMedi, 2)
                        ' CityCode1 and CityCode2 are text and come before their gross and tax
                        ' amounts, the reverse of the local code ordering above.
                        [structure].CityCode1 = QSSHPNET.HPStrToVBStr(sQDBIInt.CityCode1)
                        [structure].CityCode2 = QSSHPNET.HPStrToVBStr(sQDBIInt.CityCode2)
                        [structure].CityGross1 = QSSHPNET.QDBISignedNumToVar(sQDBIInt.CityGross1, 2)
                        [structure].CityTax1 = QSSHPNET.QDBISignedNumToVar(sQDBIInt.CityTax1, 2)
                        [structure].CityGross2 = QSSHPNET.QDBISignedNumToVar(sQDBIInt.CityGross2, 2)
                        [structure].CityTax2 = QSSHPNET.QDBISignedNumToVar(sQDBIInt.CityTax2, 2)
                        ' The addback grosses and employer benefit amounts follow the same signed
                        ' conversion; no totals are computed from them here.
                        [structure].FitAddbackGross = QSSHPNET.QDBISignedNumToVar(sQDBIInt.FitAddbackGross, 2)
                        [structure].EmployerHsa = QSSHPNET.QDBISignedNumToVar(sQDBIInt.EmployerHsa, 2)
                        [structure].SitAddbackGross = QSSHPNET.QDBISignedNumToVar(sQDBIInt.SitAddbackGross, 2)
                        [structure].Roth401k = QSSHPNET.QDBISignedNumToVar(sQDBIInt.Roth401k, 2)
                        [structure].Roth403b = QSSHPNET.QDBISignedNumToVar(sQDBIInt.Roth403b, 2)
                        [structure].EmployerMsa = QSSHPNET.QDBISignedNumToVar(sQDBIInt.EmployerMsa, 2)
                        [structure].Seber = QSSHPNET.QDBISignedNumToVar(sQDBIInt.Seber, 2)
                        [structure].AdoptionBen = QSSHPNET.QDBISignedNumToVar(sQDBIInt.AdoptionBen, 2)
                        [structure].HireExemWages = QSSHPNET.QDBISignedNumToVar(sQDBIInt.HireExemWages, 2)
                        [structure].EmployerHealth = QSSHPNET.QDBISignedNumToVar(sQDBIInt.EmployerHealth, 2)
                        [structure].Roth457b = QSSHPNET.QDBISignedNumToVar(sQDBIInt.Roth457b, 2)
                        [structure].EmployerHealthAdj = QSSHPNET.QDBISignedNumToVar(sQDBIInt.EmployerHealthAdj, 2)
                        ' The source's one-based suffixes map to zero-based indexes, so RfuAmt_1
                        ' fills RfuAmt(0) and, for example, RfuAmt_4 fills RfuAmt(3). This relies
                        ' on the array made by New W2REC16(Nothing) having at least six slots;
                        ' otherwise an IndexOutOfRangeException reaches the Catch and the whole
                        ' call fails.
                        [structure].RfuAmt(0) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.RfuAmt_1, 2)
                        [structure].RfuAmt(1) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.RfuAmt_2, 2)
                        [structure].RfuAmt(2) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.RfuAmt_3, 2)
                        [structure].RfuAmt(3) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.RfuAmt_4, 2)
                        [structure].RfuAmt(4) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.RfuAmt_5, 2)
                        [structure].RfuAmt(5) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.RfuAmt_6, 2)

                        'Next Section
                        [structure].SsnChgDiSsn = QSSHPNET.HPStrToVBStr(sQDBIInt.SsnChgDiSsn)
                        ' ActualSsn is numeric like Ssn, while SsnChgDiSsn just above it is kept
                        ' as text.
                        [structure].ActualSsn = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.ActualSsn, 0)
                        ' The Fa fields are copied as text whatever FaUseFlag holds; this method
                        ' does not use the flag to decide whether the other Fa fields are filled.
                        [structure].FaUseFlag = QSSHPNET.HPStrToVBStr(sQDBIInt.FaUseFlag)
                        [structure].FaStateProvince = QSSHPNET.HPStrToVBStr(sQDBIInt.FaStateProvince)
                        [structure].FaPostalCode = QSSHPNET.HPStrToVBStr(sQDBIInt.FaPostalCode)
                        [structure].FaCountryCode = QSSHPNET.HPStrToVBStr(sQDBIInt.FaCountryCode)
                        [structure].FaCountryName = QSSHPNET.HPStrToVBStr(sQDBIInt.FaCountryName)
                        ' Rfu is the last field copied; after it, control leaves the Select and
                        ' reaches the shared Return.
                        [structure].Rfu = QSSHPNET.HPStrToVBStr(sQDBIInt.Rfu)

                    ' This branch also covers an empty or mistyped format name, so such input is
                    ' parsed with the sHPInt layout instead of raising an error.
                    Case Else
                        ' As with sQDBIInt, sHPInt is an outer member, so the parsed layout stays
                        ' there after the call. A QDBI call leaves it untouched, and an Else call
                        ' leaves sQDBIInt untouched.
                        sHPInt = sHPInt.FromString(str)
                        ' DiNo here is converted numerically with 0, unlike the DeflateString call
                        ' in the QDBI branch.
                        [structure].DiNo = QSSHPNET.HPUnsignedNumToVar(sHPInt.DiNo, 0)
                        ' Filler is assigned only in this branch; after a QDBI parse it keeps
                        ' whatever New W2REC16(Nothing) gave it.
                        [structure].Filler = QSSHPNET.HPUnsignedNumToVar(sHPInt.Filler, 0)
                        [structure].Ssn = QSSHPNET.HPUnsignedNumToVar(sHPInt.Ssn, 0)
                        [structure].EmpType = QSSHPNET.HPStrToVBStr(sHPInt.EmpType)
                        [structure].ExtrefNo = QSSHPNET.HPUnsignedNumToVar(sHPInt.ExtrefNo, 0)
                        [structure].TaxYear = QSSHPNET.HPStrToVBStr(sHPInt.TaxYear)
                        ' The change date takes the same HPUnsignedNumToVBDate path as in the QDBI
                        ' branch, so both sources yield the same kind of value.
                        [structure].DateChanged = QSSHPNET.HPUnsignedNumToVBDate(sHPInt.DateChanged)
                        [structure].LastName = QSSHPNET.HPStrToVBStr(sHPInt.LastName)
                        [structure].FirstName = QSSHPNET.HPStrToVBStr(sHPInt.FirstName)
                        [structure].Mi = QSSHPNET.HPStrToVBStr(sHPInt.Mi)
                        [structure].Suffix = QSSHPNET.HPStrToVBStr(sHPInt.Suffix)
                        [structure].Street = QSSHPNET.HPStrToVBStr(sHPInt.Street)
                        [structure].City = QSSHPNET.HPStrToVBStr(sHPInt.City)
                        [structure].State = QSSHPNET.HPStrToVBStr(sHPInt.State)
                        [structure].ZipCode = QSSHPNET.HPStrToVBStr(sHPInt.ZipCode)
                        [structure].ZipDash = QSSHPNET.HPStrToVBStr(sHPInt.ZipDash)
                        [structure].ZipExt = QSSHPNET.HPStrToVBStr(sHPInt.ZipExt)
                        [structure].PcNo = QSSHPNET.HPStrToVBStr(sHPInt.PcNo)
                        [structure].RetSystem = QSSHPNET.HPStrToVBStr(sHPInt.RetSystem)
                        [structure].PayLoc = QSSHPNET.HPStrToVBStr(sHPInt.PayLoc)
                        [structure].PayLoc2 = QSSHPNET.HPStrToVBStr(sHPInt.PayLoc2)
                        [structure].BirthYear = QSSHPNET.HPStrToVBStr(sHPInt.BirthYear)
                        [structure].ExemSit = QSSHPNET.HPStrToVBStr(sHPInt.ExemSit)
                        'Next 41
                        [structure].EmpInfoRfu = QSSHPNET.HPStrToVBStr(sHPInt.EmpInfoRfu)
                        ' ControlDi is again numeric and ControlSeq text, matching the QDBI branch
                        ' field for field.
                        [structure].ControlDi = QSSHPNET.HPUnsignedNumToVar(sHPInt.ControlDi, 0)
                        [structure].ControlSeq = QSSHPNET.HPStrToVBStr(sHPInt.ControlSeq)
                        [structure].StateCode = QSSHPNET.HPStrToVBStr(sHPInt.StateCode)
                        [structure].HandEnteredFlag = QSSHPNET.HPStrToVBStr(sHPInt.HandEnteredFlag)
                        [structure].RetFlag = QSSHPNET.HPStrToVBStr(sHPInt.RetFlag)
                        [structure].SsnFlag = QSSHPNET.HPStrToVBStr(sHPInt.SsnFlag)
                        [structure].W23pSlFlag = QSSHPNET.HPStrToVBStr(sHPInt.W23pSlFlag)
                        [structure].RetplanFlag = QSSHPNET.HPStrToVBStr(sHPInt.RetplanFlag)
                        [structure].StatEmployee = QSSHPNET.HPStrToVBStr(sHPInt.StatEmployee)
                        'Next 42
                        [structure].RecordSource = QSSHPNET.HPStrToVBStr(sHPInt.RecordSource)
                        ' The flag block is identical to the QDBI branch, so a change to one
                        ' branch's field list has to be repeated here to keep the two records
                        ' alike.
                        [structure].StateGrossIsValid = QSSHPNET.HPStrToVBStr(sHPInt.StateGrossIsValid)
                        [structure].SuffixIsValid = QSSHPNET.HPStrToVBStr(sHPInt.SuffixIsValid)
                        [structure].SuppressW2Print = QSSHPNET.HPStrToVBStr(sHPInt.SuppressW2Print)
                        [structure].SsnChgFlag = QSSHPNET.HPStrToVBStr(sHPInt.SsnChgFlag)
                        [structure].FlagRfu = QSSHPNET.HPStrToVBStr(sHPInt.FlagRfu)


                        'Next Section
                        [structure].FedGross = QSSHPNET.QDBISignedNumToVar(sHPInt.FedGross, 2)
                        [structure].FicaGross = QSSHPNET.QDBISignedNumToVar(sHPInt.FicaGross, 2)
                        [structure].Fica = QSSHPNET.QDBISignedNumToVar(sHPInt.Fica, 2)
                        [structure].MedicareGross = QSSHPNET.QDBISignedNumToVar(sHPInt.MedicareGross, 2)
                        [structure].Medicare = QSSHPNET.QDBISignedNumToVar(sHPInt.Medicare, 2)
                        [structure].Fit = QSSHPNET.QDBISignedNumToVar(sHPInt.Fit, 2)
                        [structure].Sit = QSSHPNET.QDBISignedNumToVar(sHPInt.Sit, 2)
                        [structure].Sdi = QSSHPNET.QDBISignedNumToVar(sHPInt.Sdi, 2)
                        [structure].Eic = QSSHPNET.QDBISignedNumToVar(sHPInt.Eic, 2)
                        [structure].CarAmount = QSSHPNET.QDBISignedNumToVar(sHPInt.CarAmount, 2)
                        [structure].FringeOther = QSSHPNET.QDBISignedNumToVar(sHPInt.FringeOther, 2)
                        [structure].NtxGross = QSSHPNET.QDBISignedNumToVar(sHPInt.NtxGross, 2)
                        [structure].Gli = QSSHPNET.QDBISignedNumToVar(sHPInt.Gli, 2)
                        [structure].Sui = QSSHPNET.QDBISignedNumToVar(sHPInt.Sui, 2)
                        [structure].NqpNon457 = QSSHPNET.QDBISignedNumToVar(sHPInt.NqpNon457, 2)
                        [structure].Nqp457 = QSSHPNET.QDBISignedNumToVar(sHPInt.Nqp457, 2)
                        [structure].Eme = QSSHPNET.QDBISignedNumToVar(sHPInt.Eme, 2)
                        [structure].StateGross = QSSHPNET.QDBISignedNumToVar(sHPInt.StateGross, 2)
                        [structure].RetAddBack = QSSHPNET.QDBISignedNumToVar(sHPInt.RetAddBack, 2)
                        [structure].DepCare = QSSHPNET.QDBISignedNumToVar(sHPInt.DepCare, 2)
                        [structure].LocalGross1 = QSSHPNET.QDBISignedNumToVar(sHPInt.LocalGross1, 2)
                        [structure].LocalTax1 = QSSHPNET.QDBISignedNumToVar(sHPInt.LocalTax1, 2)
                        [structure].LocalGross2 = QSSHPNET.QDBISignedNumToVar(sHPInt.LocalGross2, 2)
                        [structure].LocalTax2 = QSSHPNET.QDBISignedNumToVar(sHPInt.LocalTax2, 2)
                        [structure].LocalCode1 = QSSHPNET.HPStrToVBStr(sHPInt.LocalCode1)
                        [structure].LocalCode2 = QSSHPNET.HPStrToVBStr(sHPInt.LocalCode2)
                        [structure].DcCode = QSSHPNET.HPStrToVBStr(sHPInt.DcCode)
                        ' The deferred-compensation code and its two amounts keep the same
                        ' code-plus-two-amounts grouping as in the QDBI branch.
                        [structure].DcEmpe = QSSHPNET.QDBISignedNumToVar(sHPInt.DcEmpe, 2)
                        [structure].DcEmpr = QSSHPNET.QDBISignedNumToVar(sHPInt.DcEmpr, 2)
                        [structure].AddDcCode1 = QSSHPNET.HPStrToVBStr(sHPInt.AddDcCode1)
                        [structure].AddDcEmpe1 = QSSHPNET.QDBISignedNumToVar(sHPInt.AddDcEmpe1, 2)
                        [structure].AddDcEmpr1 = QSSHPNET.QDBISignedNumToVar(sHPInt.AddDcEmpr1, 2)
                        [structure].AddDcCode2 = QSSHPNET.HPStrToVBStr(sHPInt.AddDcCode2)
                        [structure].AddDcEmpe2 = QSSHPNET.QDBISignedNumToVar(sHPInt.AddDcEmpe2, 2)
                        [structure].AddDcEmpr2 = QSSHPNET.QDBISignedNumToVar(sHPInt.AddDcEmpr2, 2)
                        [structure].AddDcCode3 = QSSHPNET.HPStrToVBStr(sHPInt.AddDcCode3)
                        [structure].AddDcEmpe3 = QSSHPNET.QDBISignedNumToVar(sHPInt.AddDcEmpe3, 2)
                        [structure].AddDcEmpr3 = QSSHPNET.QDBISignedNumToVar(sHPInt.AddDcEmpr3, 2)
                        'Next section
                        [structure].SickPay = QSSHPNET.QDBISignedNumToVar(sHPInt.SickPay, 2)
                        [structure].Ret1Ts = QSSHPNET.QDBISignedNumToVar(sHPInt.Ret1Ts, 2)
                        [structure].Ret2Ts = QSSHPNET.QDBISignedNumToVar(sHPInt.Ret2Ts, 2)
                        [structure].Ret3Ts = QSSHPNET.QDBISignedNumToVar(sHPInt.Ret3Ts, 2)
                        [structure].Section125 = QSSHPNET.QDBISignedNumToVar(sHPInt.Section125, 2)
                        [structure].OtherNtx = QSSHPNET.QDBISignedNumToVar(sHPInt.OtherNtx, 2)
                        [structure].UncollOasdi = QSSHPNET.QDBISignedNumToVar(sHPInt.UncollOasdi, 2)
                        [structure].UncollMedi = QSSHPNET.QDBISignedNumToVar(sHPInt.UncollMedi, 2)
                        [structure].CityCode1 = QSSHPNET.HPStrToVBStr(sHPInt.CityCode1)
                        [structure].CityCode2 = QSSHPNET.HPStrToVBStr(sHPInt.CityCode2)
                        [structure].CityGross1 = QSSHPNET.QDBISignedNumToVar(sHPInt.CityGross1, 2)
                        [structure].CityTax1 = QSSHPNET.QDBISignedNumToVar(sHPInt.CityTax1, 2)
                        [structure].CityGross2 = QSSHPNET.QDBISignedNumToVar(sHPInt.CityGross2, 2)
                        [structure].CityTax2 = QSSHPNET.QDBISignedNumToVar(sHPInt.CityTax2, 2)
                        [structure].FitAddbackGross = QSSHPNET.QDBISignedNumToVar(sHPInt.FitAddbackGross, 2)
                        [structure].EmployerHsa = QSSHPNET.QDBISignedNumToVar(sHPInt.EmployerHsa, 2)
                        [structure].SitAddbackGross = QSSHPNET.QDBISignedNumToVar(sHPInt.SitAddbackGross, 2)
                        [structure].Roth401k = QSSHPNET.QDBISignedNumToVar(sHPInt.Roth401k, 2)
                        [structure].Roth403b = QSSHPNET.QDBISignedNumToVar(sHPInt.Roth403b, 2)
                        [structure].EmployerMsa = QSSHPNET.QDBISignedNumToVar(sHPInt.EmployerMsa, 2)
                        [structure].Seber = QSSHPNET.QDBISignedNumToVar(sHPInt.Seber, 2)
                        [structure].AdoptionBen = QSSHPNET.QDBISignedNumToVar(sHPInt.AdoptionBen, 2)
                        [structure].HireExemWages = QSSHPNET.QDBISignedNumToVar(sHPInt.HireExemWages, 2)
                        [structure].EmployerHealth = QSSHPNET.QDBISignedNumToVar(sHPInt.EmployerHealth, 2)
                        [structure].Roth457b = QSSHPNET.QDBISignedNumToVar(sHPInt.Roth457b, 2)
                        [structure].EmployerHealthAdj = QSSHPNET.QDBISignedNumToVar(sHPInt.EmployerHealthAdj, 2)
                        ' The same one-based to zero-based mapping applies: RfuAmt_1 to RfuAmt(0)
                        ' through RfuAmt_6 to RfuAmt(5), again needing six array slots.
                        [structure].RfuAmt(0) = QSSHPNET.QDBISignedNumToVar(sHPInt.RfuAmt_1, 2)
                        [structure].RfuAmt(1) = QSSHPNET.QDBISignedNumToVar(sHPInt.RfuAmt_2, 2)
                        [structure].RfuAmt(2) = QSSHPNET.QDBISignedNumToVar(sHPInt.RfuAmt_3, 2)
                        [structure].RfuAmt(3) = QSSHPNET.QDBISignedNumToVar(sHPInt.RfuAmt_4, 2)
                        [structure].RfuAmt(4) = QSSHPNET.QDBISignedNumToVar(sHPInt.RfuAmt_5, 2)
                        [structure].RfuAmt(5) = QSSHPNET.QDBISignedNumToVar(sHPInt.RfuAmt_6, 2)

                        'Next Section
                        [structure].SsnChgDiSsn = QSSHPNET.HPStrToVBStr(sHPInt.SsnChgDiSsn)
                        ' ActualSsn uses the same unsigned numeric conversion as Ssn, so both SSN
                        ' fields come out in the same form.
                        [structure].ActualSsn = QSSHPNET.HPUnsignedNumToVar(sHPInt.ActualSsn, 0)
                        [structure].FaUseFlag = QSSHPNET.HPStrToVBStr(sHPInt.FaUseFlag)
                        [structure].FaStateProvince = QSSHPNET.HPStrToVBStr(sHPInt.FaStateProvince)
                        [structure].FaPostalCode = QSSHPNET.HPStrToVBStr(sHPInt.FaPostalCode)
                        [structure].FaCountryCode = QSSHPNET.HPStrToVBStr(sHPInt.FaCountryCode)
                        [structure].FaCountryName = QSSHPNET.HPStrToVBStr(sHPInt.FaCountryName)
                        ' Rfu closes this branch; the field order from here back to DiNo mirrors
                        ' the QDBI branch except for the extra Filler.
                        [structure].Rfu = QSSHPNET.HPStrToVBStr(sHPInt.Rfu)

                End Select

                ' Both branches reach this single Return, so the record is handed back only after
                ' every field of the chosen layout converted without error.
                Return [structure]

            Catch ex As Exception
                ' MsgBox is modal, so the exception is thrown to the caller only after someone
                ' dismisses the box. The text includes the inner message and stack trace for
                ' diagnosis.
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>W2REC16.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                ' The new ApplicationException carries the original message and stack trace only
                ' as text, not as an InnerException. Callers therefore see ApplicationException
                ' whatever the underlying failure type was.
                Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>W2REC16.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function

    End Structure

End Class
