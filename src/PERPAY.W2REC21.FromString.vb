Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY
    Partial Public Structure W2REC21
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Builds a new W2REC21 from one fixed-width record in one of two layouts. The converted
        ''' values go only into the returned structure, so callers must use the return value. As a
        ''' side effect, the raw parsed layout is also kept in this instance.
        ''' </summary>
        Public Overloads Function FromString(ByVal str As String, ByVal DataFormatString As String) As W2REC21
            Try
                ' retVal is a separate value from Me, and fields are written only to it. Any field
                ' the chosen branch does not assign keeps what this constructor gives it.
                Dim retVal As PERPAY.W2REC21 = New PERPAY.W2REC21(Nothing)

                ' Matching is on the trimmed upper-case format name, so "qdbi" and " QDBI " both
                ' take the QDBI branch.
                Select Case Trim(UCase(DataFormatString))

                    ' The raw layout is stored in Me.sQDBIInt before any field is converted. If a
                    ' later conversion throws, this instance already holds the new raw record, but
                    ' no W2REC21 is returned.
                    Case "QDBI"
                        '  Assign to defined data structure
                        Me.sQDBIInt = Me.sQDBIInt.FromString(str)

                        ' Convert to real vb data field thru designer declared name field
                        retVal.DiNo = QSSHPNET.DeflateString(New String(Me.sQDBIInt.DiNo), 2, "0", True)
                        ' Ssn, ExtrefNo, ControlDi and ActualSsn are read as unsigned numbers with
                        ' argument 0. SsnChgDiSsn is read as text. When a field moves between
                        ' these groups, switch its converter with it.
                        retVal.Ssn = QSSHPNET.HPUnsignedNumToVar(New String(Me.sQDBIInt.Ssn), 0)
                        ' EmpType stays a string, like every field passed to HPStrToVBStr. The
                        ' converter chosen on each line, not the raw field, decides the form of
                        ' the result, so changing one converter changes what every caller of that
                        ' field receives.
                        retVal.EmpType = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.EmpType))
                        ' ExtrefNo sits between two text fields but goes through
                        ' HPUnsignedNumToVar with 0, the same call as Ssn. Keep it on that call in
                        ' both branches so both layouts give it the same form.
                        retVal.ExtrefNo = QSSHPNET.HPUnsignedNumToVar(New String(Me.sQDBIInt.ExtrefNo), 0)
                        ' TaxYear is kept as text rather than a number, so any arithmetic or
                        ' comparison on retVal.TaxYear works on the string form. BirthYear below
                        ' is handled the same way.
                        retVal.TaxYear = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.TaxYear))
                        ' DateChanged is the only field turned into a date, using the same
                        ' converter in both layouts. A value it cannot turn into a date fails the
                        ' whole record through the Catch.
                        retVal.DateChanged = QSSHPNET.HPUnsignedNumToVBDate(New String(Me.sQDBIInt.DateChanged))
                        ' Each name and address field from LastName to ZipExt is converted on its
                        ' own. The zip code stays split into ZipCode, ZipDash and ZipExt, and
                        ' nothing here joins them.
                        retVal.LastName = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.LastName))
                        retVal.FirstName = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.FirstName))
                        retVal.Mi = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.Mi))
                        retVal.Suffix = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.Suffix))
                        retVal.Street = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.Street))
                        retVal.City = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.City))
                        retVal.State = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.State))
                        retVal.ZipCode = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.ZipCode))
                        retVal.ZipDash = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.ZipDash))
                        retVal.ZipExt = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.ZipExt))
                        ' PcNo through EmpInfoRfu are plain text conversions with no cross-checks,
                        ' and no value here is compared with any other field of the record.
                        retVal.PcNo = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.PcNo))
                        retVal.RetSystem = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.RetSystem))
                        retVal.PayLoc = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.PayLoc))
                        retVal.PayLoc2 = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.PayLoc2))
                        ' BirthYear is text like TaxYear, so it is not checked against any range
                        ' in this method.
                        retVal.BirthYear = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.BirthYear))
                        retVal.ExemSit = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.ExemSit))
                        retVal.EmpInfoRfu = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.EmpInfoRfu))
                        ' ControlDi is read as a number, while ControlSeq on the next line is read
                        ' as text. The two control fields therefore come back in different forms
                        ' and should not be joined or compared as if they shared one.
                        retVal.ControlDi = QSSHPNET.HPUnsignedNumToVar(New String(Me.sQDBIInt.ControlDi), 0)
                        retVal.ControlSeq = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.ControlSeq))
                        retVal.StateCode = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.StateCode))
                        ' The flag fields from HandEnteredFlag to FlagRfu are taken as plain text.
                        ' Nothing here checks a flag against a set of allowed values, so what
                        ' reaches retVal is whatever HPStrToVBStr returns for those characters.
                        retVal.HandEnteredFlag = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.HandEnteredFlag))
                        retVal.RetFlag = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.RetFlag))
                        retVal.SsnFlag = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.SsnFlag))
                        retVal.W23pSlFlag = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.W23pSlFlag))
                        retVal.RetplanFlag = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.RetplanFlag))
                        retVal.StatEmployee = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.StatEmployee))
                        retVal.RecordSource = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.RecordSource))
                        ' StateGrossIsValid and SuffixIsValid come back as strings, not Booleans.
                        ' This method does not use them to decide whether StateGross or Suffix is
                        ' read, and both of those are converted whatever these flags hold.
                        retVal.StateGrossIsValid = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.StateGrossIsValid))
                        retVal.SuffixIsValid = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.SuffixIsValid))
                        retVal.SuppressW2Print = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.SuppressW2Print))
                        retVal.SsnChgFlag = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.SsnChgFlag))
                        retVal.FlagRfu = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.FlagRfu))
                        retVal.FedGross = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.FedGross), 2))
                        ' Every amount passes through Double, which holds most two-decimal values
                        ' only approximately (0.10, for example). Round totals built from these
                        ' fields before comparing or printing them.
                        retVal.FicaGross = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.FicaGross), 2))
                        retVal.Fica = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.Fica), 2))
                        retVal.MedicareGross = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.MedicareGross), 2))
                        retVal.Medicare = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.Medicare), 2))
                        retVal.Fit = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.Fit), 2))
                        retVal.Sit = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.Sit), 2))
                        retVal.Sdi = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.Sdi), 2))
                        retVal.Eic = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.Eic), 2))
                        retVal.CarAmount = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.CarAmount), 2))
                        retVal.FringeOther = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.FringeOther), 2))
                        retVal.NtxGross = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.NtxGross), 2))
                        retVal.Gli = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.Gli), 2))
                        retVal.Sui = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.Sui), 2))
                        ' NqpNon457 and Nqp457 are stored as two separate amounts. This method
                        ' neither adds nor nets them.
                        retVal.NqpNon457 = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.NqpNon457), 2))
                        retVal.Nqp457 = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.Nqp457), 2))
                        retVal.Eme = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.Eme), 2))
                        retVal.StateGross = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.StateGross), 2))
                        retVal.RetAddBack = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.RetAddBack), 2))
                        retVal.DepCare = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.DepCare), 2))
                        ' Each line reads one field by name from sQDBIInt, so the order of these
                        ' assignments does not depend on where the fields sit in the raw record.
                        ' Here the local gross and tax pairs come before LocalCode1 and
                        ' LocalCode2. Order matters only for which field's error is reported when
                        ' several would fail, because the first failure ends the branch.
                        retVal.LocalGross1 = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.LocalGross1), 2))
                        retVal.LocalTax1 = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.LocalTax1), 2))
                        retVal.LocalGross2 = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.LocalGross2), 2))
                        retVal.LocalTax2 = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.LocalTax2), 2))
                        retVal.LocalCode1 = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.LocalCode1))
                        retVal.LocalCode2 = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.LocalCode2))
                        retVal.DcCode = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.DcCode))
                        ' DcEmpe and DcEmpr pair with DcCode above, and the three AddDc sets below
                        ' repeat that code, employee and employer shape. Each set is converted on
                        ' its own, so a code with zero amounts, or amounts next to any code,
                        ' passes through as read.
                        retVal.DcEmpe = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.DcEmpe), 2))
                        retVal.DcEmpr = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.DcEmpr), 2))
                        retVal.AddDcCode1 = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AddDcCode1))
                        retVal.AddDcEmpe1 = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.AddDcEmpe1), 2))
                        retVal.AddDcEmpr1 = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.AddDcEmpr1), 2))
                        retVal.AddDcCode2 = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AddDcCode2))
                        retVal.AddDcEmpe2 = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.AddDcEmpe2), 2))
                        retVal.AddDcEmpr2 = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.AddDcEmpr2), 2))
                        retVal.AddDcCode3 = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AddDcCode3))
                        retVal.AddDcEmpe3 = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.AddDcEmpe3), 2))
                        retVal.AddDcEmpr3 = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.AddDcEmpr3), 2))
                        ' SickPay through UncollMedi follow the same two-step amount conversion.
                        ' None depends on another, so removing or moving one line affects only
                        ' that field.
                        retVal.SickPay = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.SickPay), 2))
                        retVal.Ret1Ts = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.Ret1Ts), 2))
                        retVal.Ret2Ts = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.Ret2Ts), 2))
                        retVal.Ret3Ts = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.Ret3Ts), 2))
                        retVal.Section125 = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.Section125), 2))
                        retVal.OtherNtx = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.OtherNtx), 2))
                        retVal.UncollOasdi = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.UncollOasdi), 2))
                        retVal.UncollMedi = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.UncollMedi), 2))
                        ' Here the city codes come before their gross and tax amounts, the reverse
                        ' of the local block above. As with that block, the order of these lines
                        ' has no effect on what is read.
                        retVal.CityCode1 = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.CityCode1))
                        retVal.CityCode2 = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.CityCode2))
                        retVal.CityGross1 = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.CityGross1), 2))
                        retVal.CityTax1 = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.CityTax1), 2))
                        retVal.CityGross2 = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.CityGross2), 2))
                        retVal.CityTax2 = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.CityTax2), 2))
                        retVal.FitAddbackGross = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.FitAddbackGross), 2))
                        retVal.EmployerHsa = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.EmployerHsa), 2))
                        retVal.SitAddbackGross = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.SitAddbackGross), 2))
                        ' Roth457b is assigned further down, after EmployerHealth. Keep each Roth
                        ' line where its twin sits in the other branch so the two lists can still
                        ' be compared line by line.
                        retVal.Roth401k = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.Roth401k), 2))
                        retVal.Roth403b = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.Roth403b), 2))
                        retVal.EmployerMsa = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.EmployerMsa), 2))
                        retVal.Seber = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.Seber), 2))
                        retVal.AdoptionBen = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.AdoptionBen), 2))
                        retVal.HireExemWages = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.HireExemWages), 2))
                        retVal.EmployerHealth = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.EmployerHealth), 2))
                        retVal.Roth457b = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.Roth457b), 2))
                        retVal.EmployerHealthAdj = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.EmployerHealthAdj), 2))
                        retVal.StateNtxGross = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.StateNtxGross), 2))
                        retVal.StateOtherNtx = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.StateOtherNtx), 2))
                        ' The raw fields count from 1 and the array counts from 0, so RfuAmt_1 to
                        ' RfuAmt_4 land in RfuAmt(0) to RfuAmt(3). RfuAmt must already hold at
                        ' least four elements here. Otherwise the write throws and the record
                        ' fails in the Catch.
                        retVal.RfuAmt(0) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.RfuAmt_1), 2))
                        ' RfuAmt(1) to RfuAmt(3) go into the same array as RfuAmt(0). If the array
                        ' were too short, the earlier slots would already be written when the
                        ' throw happens, but retVal is then dropped by the Catch and never
                        ' returned.
                        retVal.RfuAmt(1) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.RfuAmt_2), 2))
                        retVal.RfuAmt(2) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.RfuAmt_3), 2))
                        retVal.RfuAmt(3) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.RfuAmt_4), 2))
                        retVal.SsnChgDiSsn = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.SsnChgDiSsn))
                        ' ActualSsn and Ssn are read from the same record with the same call. This
                        ' method does not choose between them or compare them, so a record can
                        ' carry two different values and both reach retVal.
                        retVal.ActualSsn = QSSHPNET.HPUnsignedNumToVar(New String(Me.sQDBIInt.ActualSsn), 0)
                        ' The Fa fields form an address block separate from Street, City, State
                        ' and ZipCode. FaUseFlag is only copied as text and is not used to choose
                        ' which block to fill, so both blocks are converted whatever its value.
                        retVal.FaUseFlag = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.FaUseFlag))
                        retVal.FaStateProvince = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.FaStateProvince))
                        retVal.FaPostalCode = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.FaPostalCode))
                        retVal.FaCountryCode = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.FaCountryCode))
                        retVal.FaCountryName = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.FaCountryName))
                        ' Rfu is the last field of this branch. Control then leaves the Select
                        ' Case and reaches the Return with every QDBI field assigned.
                        retVal.Rfu = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.Rfu))


                    ' Every value other than "QDBI" lands here, including a misspelt or unknown
                    ' format name, and no error is raised for it. Like the QDBI branch, Me.sHPInt
                    ' is replaced before any conversion, so a failure part way still leaves the
                    ' new raw record on this instance. This branch assigns the same fields as the
                    ' QDBI branch, in the same order, plus Filler. When a field is added to one
                    ' layout, add it to the other as well. Otherwise records read through the
                    ' other layout leave that field at whatever the constructor set.
                    Case Else
                        '  Assign to defined data structure
                        Me.sHPInt = Me.sHPInt.FromString(str)
                        ' Convert to real vb data field thru designer declared name field
                        retVal.DiNo = QSSHPNET.HPUnsignedNumToVar(New String(Me.sHPInt.DiNo), 0)
                        ' DiNo is converted by different functions in the two layouts. Here it is
                        ' read as an unsigned number with argument 0, while the QDBI branch passes
                        ' it through DeflateString with 2, "0" and True. Do not assume DiNo has
                        ' the same form from both layouts when comparing or matching on it. Filler
                        ' is set only in this branch, so after a QDBI read it keeps the
                        ' constructor's value.
                        retVal.Filler = QSSHPNET.HPUnsignedNumToVar(New String(Me.sHPInt.Filler), 0)
                        ' From here the HP branch repeats the QDBI field list against Me.sHPInt.
                        ' Only the source layout field changes on each line, and every converter
                        ' call and argument matches its QDBI twin except DiNo's.
                        retVal.Ssn = QSSHPNET.HPUnsignedNumToVar(New String(Me.sHPInt.Ssn), 0)
                        retVal.EmpType = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.EmpType))
                        retVal.ExtrefNo = QSSHPNET.HPUnsignedNumToVar(New String(Me.sHPInt.ExtrefNo), 0)
                        retVal.TaxYear = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.TaxYear))
                        retVal.DateChanged = QSSHPNET.HPUnsignedNumToVBDate(New String(Me.sHPInt.DateChanged))
                        retVal.LastName = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.LastName))
                        retVal.FirstName = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.FirstName))
                        retVal.Mi = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.Mi))
                        retVal.Suffix = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.Suffix))
                        retVal.Street = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.Street))
                        retVal.City = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.City))
                        retVal.State = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.State))
                        retVal.ZipCode = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.ZipCode))
                        retVal.ZipDash = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.ZipDash))
                        retVal.ZipExt = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.ZipExt))
                        retVal.PcNo = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.PcNo))
                        retVal.RetSystem = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.RetSystem))
                        retVal.PayLoc = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.PayLoc))
                        retVal.PayLoc2 = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.PayLoc2))
                        retVal.BirthYear = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.BirthYear))
                        retVal.ExemSit = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.ExemSit))
                        retVal.EmpInfoRfu = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.EmpInfoRfu))
                        ' ControlDi and ControlSeq keep the same split as in the QDBI branch: a
                        ' number first, then text.
                        retVal.ControlDi = QSSHPNET.HPUnsignedNumToVar(New String(Me.sHPInt.ControlDi), 0)
                        retVal.ControlSeq = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.ControlSeq))
                        retVal.StateCode = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.StateCode))
                        retVal.HandEnteredFlag = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.HandEnteredFlag))
                        retVal.RetFlag = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.RetFlag))
                        retVal.SsnFlag = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.SsnFlag))
                        retVal.W23pSlFlag = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.W23pSlFlag))
                        retVal.RetplanFlag = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.RetplanFlag))
                        retVal.StatEmployee = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.StatEmployee))
                        retVal.RecordSource = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.RecordSource))
                        retVal.StateGrossIsValid = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.StateGrossIsValid))
                        retVal.SuffixIsValid = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.SuffixIsValid))
                        retVal.SuppressW2Print = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.SuppressW2Print))
                        retVal.SsnChgFlag = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.SsnChgFlag))
                        retVal.FlagRfu = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.FlagRfu))
                        ' Amounts in this layout are also converted by QDBISignedNumToVar with 2,
                        ' the same function as in the QDBI branch. Both layouts therefore have to
                        ' encode signed amounts in a form that one function accepts.
                        retVal.FedGross = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(Me.sHPInt.FedGross), 2))
                        retVal.FicaGross = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(Me.sHPInt.FicaGross), 2))
                        retVal.Fica = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(Me.sHPInt.Fica), 2))
                        retVal.MedicareGross = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(Me.sHPInt.MedicareGross), 2))
                        retVal.Medicare = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(Me.sHPInt.Medicare), 2))
                        retVal.Fit = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(Me.sHPInt.Fit), 2))
                        retVal.Sit = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(Me.sHPInt.Sit), 2))
                        retVal.Sdi = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(Me.sHPInt.Sdi), 2))
                        retVal.Eic = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(Me.sHPInt.Eic), 2))
                        retVal.CarAmount = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(Me.sHPInt.CarAmount), 2))
                        retVal.FringeOther = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(Me.sHPInt.FringeOther), 2))
                        retVal.NtxGross = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(Me.sHPInt.NtxGross), 2))
                        retVal.Gli = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(Me.sHPInt.Gli), 2))
                        retVal.Sui = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(Me.sHPInt.Sui), 2))
                        retVal.NqpNon457 = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(Me.sHPInt.NqpNon457), 2))
                        retVal.Nqp457 = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(Me.sHPInt.Nqp457), 2))
                        retVal.Eme = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(Me.sHPInt.Eme), 2))
                        retVal.StateGross = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(Me.sHPInt.StateGross), 2))
                        ' RetAddBack and DepCare are not combined with any gross figure here, and
                        ' each is stored exactly as converted.
                        retVal.RetAddBack = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(Me.sHPInt.RetAddBack), 2))
                        retVal.DepCare = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(Me.sHPInt.DepCare), 2))
                        retVal.LocalGross1 = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(Me.sHPInt.LocalGross1), 2))
                        retVal.LocalTax1 = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(Me.sHPInt.LocalTax1), 2))
                        retVal.LocalGross2 = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(Me.sHPInt.LocalGross2), 2))
                        retVal.LocalTax2 = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(Me.sHPInt.LocalTax2), 2))
                        retVal.LocalCode1 = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.LocalCode1))
                        retVal.LocalCode2 = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.LocalCode2))
                        ' DcCode and the three AddDc sets keep the code, employee and employer
                        ' order used in the QDBI branch, so the two branches still line up when
                        ' compared.
                        retVal.DcCode = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.DcCode))
                        retVal.DcEmpe = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(Me.sHPInt.DcEmpe), 2))
                        retVal.DcEmpr = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(Me.sHPInt.DcEmpr), 2))
                        retVal.AddDcCode1 = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AddDcCode1))
                        retVal.AddDcEmpe1 = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(Me.sHPInt.AddDcEmpe1), 2))
                        retVal.AddDcEmpr1 = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(Me.sHPInt.AddDcEmpr1), 2))
                        retVal.AddDcCode2 = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AddDcCode2))
                        retVal.AddDcEmpe2 = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(Me.sHPInt.AddDcEmpe2), 2))
                        retVal.AddDcEmpr2 = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(Me.sHPInt.AddDcEmpr2), 2))
                        retVal.AddDcCode3 = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AddDcCode3))
                        retVal.AddDcEmpe3 = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(Me.sHPInt.AddDcEmpe3), 2))
                        retVal.AddDcEmpr3 = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(Me.sHPInt.AddDcEmpr3), 2))
                        retVal.SickPay = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(Me.sHPInt.SickPay), 2))

                        ' From SickPay on, the order here mirrors the QDBI branch. When adding an
                        ' amount, insert it at the same relative place in both branches so a
                        ' side-by-side check of the two lists still lines up.
                        retVal.Ret1Ts = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(Me.sHPInt.Ret1Ts), 2))
                        retVal.Ret2Ts = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(Me.sHPInt.Ret2Ts), 2))
                        retVal.Ret3Ts = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(Me.sHPInt.Ret3Ts), 2))
                        retVal.Section125 = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(Me.sHPInt.Section125), 2))
                        retVal.OtherNtx = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(Me.sHPInt.OtherNtx), 2))
                        retVal.UncollOasdi = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(Me.sHPInt.UncollOasdi), 2))
                        retVal.UncollMedi = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(Me.sHPInt.UncollMedi), 2))
                        retVal.CityCode1 = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.CityCode1))
                        retVal.CityCode2 = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.CityCode2))
                        ' CityGross and CityTax follow their codes here just as they do in the
                        ' QDBI branch.
                        retVal.CityGross1 = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(Me.sHPInt.CityGross1), 2))
                        retVal.CityTax1 = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(Me.sHPInt.CityTax1), 2))
                        retVal.CityGross2 = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(Me.sHPInt.CityGross2), 2))
                        retVal.CityTax2 = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(Me.sHPInt.CityTax2), 2))
                        retVal.FitAddbackGross = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(Me.sHPInt.FitAddbackGross), 2))
                        retVal.EmployerHsa = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(Me.sHPInt.EmployerHsa), 2))
                        retVal.SitAddbackGross = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(Me.sHPInt.SitAddbackGross), 2))
                        retVal.Roth401k = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(Me.sHPInt.Roth401k), 2))
                        retVal.Roth403b = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(Me.sHPInt.Roth403b), 2))
                        retVal.EmployerMsa = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(Me.sHPInt.EmployerMsa), 2))
                        retVal.Seber = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(Me.sHPInt.Seber), 2))
                        retVal.AdoptionBen = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(Me.sHPInt.AdoptionBen), 2))
                        retVal.HireExemWages = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(Me.sHPInt.HireExemWages), 2))
                        retVal.EmployerHealth = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(Me.sHPInt.EmployerHealth), 2))
                        retVal.Roth457b = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(Me.sHPInt.Roth457b), 2))
                        retVal.EmployerHealthAdj = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(Me.sHPInt.EmployerHealthAdj), 2))
                        retVal.StateNtxGross = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(Me.sHPInt.StateNtxGross), 2))
                        retVal.StateOtherNtx = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(Me.sHPInt.StateOtherNtx), 2))
                        ' Both branches write all four RfuAmt slots, so after a successful read
                        ' none of them keeps the value the constructor gave it.
                        retVal.RfuAmt(0) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(Me.sHPInt.RfuAmt_1), 2))
                        retVal.RfuAmt(1) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(Me.sHPInt.RfuAmt_2), 2))
                        retVal.RfuAmt(2) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(Me.sHPInt.RfuAmt_3), 2))
                        retVal.RfuAmt(3) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(Me.sHPInt.RfuAmt_4), 2))
                        retVal.SsnChgDiSsn = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.SsnChgDiSsn))
                        retVal.ActualSsn = QSSHPNET.HPUnsignedNumToVar(New String(Me.sHPInt.ActualSsn), 0)
                        ' The Fa fields close the list as they do in the QDBI branch. A field
                        ' added before Rfu belongs at this point here and at the same point in the
                        ' QDBI branch.
                        retVal.FaUseFlag = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.FaUseFlag))
                        retVal.FaStateProvince = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.FaStateProvince))
                        retVal.FaPostalCode = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.FaPostalCode))
                        retVal.FaCountryCode = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.FaCountryCode))
                        retVal.FaCountryName = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.FaCountryName))
                        ' Rfu ends this branch too. After it, both branches fall through to the
                        ' shared Return, so anything added after End Select applies to both
                        ' layouts.
                        retVal.Rfu = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.Rfu))

                End Select
                ' This is reached only when every conversion in the chosen branch succeeded, so
                ' callers never receive a partly filled record.
                Return retVal

            Catch ex As Exception
                ' MsgBox is modal. The exception below is not thrown until the box is closed, so
                ' every record that fails to read waits on the user first.
                MsgBox("Error in Public FromString." & _
                        "  Class>PERPAY and structure>W2REC21." & _
                        "  message>" & ex.Message.ToString & _
                        "<stacktrace>" & ex.StackTrace.ToString)
                ' The new ApplicationException carries the original message and stack trace only
                ' as text. The original exception is not attached as InnerException, so callers
                ' can catch only ApplicationException here, not the original exception type.
                Throw New ApplicationException("Error in Public FromString." & _
                        "  Class>PERPAY and structure>W2REC21." & _
                        "  message>" & ex.Message.ToString & _
                        "<stacktrace>" & ex.StackTrace.ToString)
            End Try

        End Function   ' fromstring

    End Structure   'w2rec21

End Class
