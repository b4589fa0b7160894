' Turns one fixed-layout record string into a filled W2REC18 value, using one of two parse layouts
' chosen by the format name passed in. The raw string is first parsed into an intermediate layout
' value (sQDBIInt for "QDBI", sHPInt for anything else), whose own FromString splits it into
' fields. Each field is then run through a conversion helper chosen by its kind: text through
' HPStrToVBStr, unsigned keys through HPUnsignedNumToVar plus CInt, the change date through
' HPUnsignedNumToVBDate, and money amounts through QDBISignedNumToVar with 2. Both branches fill
' the same target fields in the same order, except that the default branch also sets Filler and
' reads DiNo differently. Any failure is shown in a message box and rethrown as an
' ApplicationException.
Imports LorroZo.TELTANORNetBase.QSSHPNET


Partial Public Class PERPAY
	
    Partial Public Structure W2REC18
        Implements TELTANORNetBase.IMasterfileRetriever
        ''' <summary>
        ''' Names the enclosing class in the error text built by the Catch block; it plays no part
        ''' in parsing.
        ''' </summary>
        Private Const msFile As String = "PERPAY"

        ''' <summary>
        ''' str is the whole raw record and DataFormatString only selects the layout. The result is
        ''' built in a fresh local value, retval. Besides that value, the only things written are
        ''' the layout variables sQDBIInt and sHPInt.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As W2REC18
            ' The whole conversion sits inside one Try, so a bad field anywhere aborts the record
            ' and no partly filled W2REC18 is returned.
            Try
                ' Fields that a branch does not assign keep whatever this constructor call gives
                ' them, for example Filler in the QDBI branch. RfuAmt is indexed below only after
                ' this call.
                Dim retval As W2REC18 = New W2REC18(Nothing)
                ' Matching ignores case and surrounding blanks, so " qdbi " picks the QDBI layout.
                ' Every other value, including an empty string, goes to Case Else.
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        ' The parsed layout is stored back into sQDBIInt, so that variable still
                        ' holds the last record read after this method returns, and the next call
                        ' overwrites it.
                        sQDBIInt = sQDBIInt.FromString(str)
                        ' DiNo is the only field in this branch read through DeflateString, with 2
                        ' as its second argument. The default branch reads the same field with
                        ' HPUnsignedNumToVar, so a change to one path is not reflected in the
                        ' other.
                        retval.DiNo = CInt(DeflateString(sQDBIInt.DiNo, 2))
                        ' CInt rounds a fractional result to the nearest even integer (2.5 becomes
                        ' 2). It throws OverflowException for values above 2,147,483,647, which
                        ' sends control to the Catch block.
                        retval.Ssn = CInt(HPUnsignedNumToVar(sQDBIInt.Ssn))
                        ' Text fields, including codes, flags and the zip parts, all use the
                        ' string helper. They stay strings even when their content is digits, as
                        ' with TaxYear or BirthYear.
                        retval.EmpType = HPStrToVBStr(sQDBIInt.EmpType)
                        retval.ExtrefNo = CInt(HPUnsignedNumToVar(sQDBIInt.ExtrefNo))
                        retval.TaxYear = HPStrToVBStr(sQDBIInt.TaxYear)
                        ' The only date field. HPUnsignedNumToVBDate turns the stored number into
                        ' a Date, and any exception it raises aborts the whole record.
                        retval.DateChanged = HPUnsignedNumToVBDate(sQDBIInt.DateChanged)
                        retval.LastName = HPStrToVBStr(sQDBIInt.LastName)
                        retval.FirstName = HPStrToVBStr(sQDBIInt.FirstName)
                        retval.Mi = HPStrToVBStr(sQDBIInt.Mi)
                        retval.Suffix = HPStrToVBStr(sQDBIInt.Suffix)
                        retval.Street = HPStrToVBStr(sQDBIInt.Street)
                        retval.City = HPStrToVBStr(sQDBIInt.City)
                        retval.State = HPStrToVBStr(sQDBIInt.State)
                        retval.ZipCode = HPStrToVBStr(sQDBIInt.ZipCode)
                        retval.ZipDash = HPStrToVBStr(sQDBIInt.ZipDash)
                        retval.ZipExt = HPStrToVBStr(sQDBIInt.ZipExt)
                        retval.PcNo = HPStrToVBStr(sQDBIInt.PcNo)
                        retval.RetSystem = HPStrToVBStr(sQDBIInt.RetSystem)
                        retval.PayLoc = HPStrToVBStr(sQDBIInt.PayLoc)
                        retval.PayLoc2 = HPStrToVBStr(sQDBIInt.PayLoc2)
                        retval.BirthYear = HPStrToVBStr(sQDBIInt.BirthYear)
                        retval.ExemSit = HPStrToVBStr(sQDBIInt.ExemSit)
                        retval.EmpInfoRfu = HPStrToVBStr(sQDBIInt.EmpInfoRfu)
                        ' ControlDi, like DiNo, Ssn, ExtrefNo and ActualSsn, is an integer key
                        ' read as unsigned and narrowed with CInt, so it has the same Int32 limit.
                        retval.ControlDi = CInt(HPUnsignedNumToVar(sQDBIInt.ControlDi))
                        ' ControlSeq is text even though it sits next to the numeric ControlDi, so
                        ' CInt never range-checks it.
                        retval.ControlSeq = HPStrToVBStr(sQDBIInt.ControlSeq)
                        retval.StateCode = HPStrToVBStr(sQDBIInt.StateCode)
                        retval.HandEnteredFlag = HPStrToVBStr(sQDBIInt.HandEnteredFlag)
                        retval.RetFlag = HPStrToVBStr(sQDBIInt.RetFlag)
                        retval.SsnFlag = HPStrToVBStr(sQDBIInt.SsnFlag)
                        retval.W23pSlFlag = HPStrToVBStr(sQDBIInt.W23pSlFlag)
                        retval.RetplanFlag = HPStrToVBStr(sQDBIInt.RetplanFlag)
                        retval.StatEmployee = HPStrToVBStr(sQDBIInt.StatEmployee)
                        retval.RecordSource = HPStrToVBStr(sQDBIInt.RecordSource)
                        retval.StateGrossIsValid = HPStrToVBStr(sQDBIInt.StateGrossIsValid)
                        retval.SuffixIsValid = HPStrToVBStr(sQDBIInt.SuffixIsValid)
                        retval.SuppressW2Print = HPStrToVBStr(sQDBIInt.SuppressW2Print)
                        retval.SsnChgFlag = HPStrToVBStr(sQDBIInt.SsnChgFlag)
                        retval.FlagRfu = HPStrToVBStr(sQDBIInt.FlagRfu)
                        ' From here on, money amounts go through QDBISignedNumToVar with the same
                        ' second argument, 2. A new amount field should follow this pattern in
                        ' both branches so the two layouts produce matching values.
                        retval.FedGross = QDBISignedNumToVar(sQDBIInt.FedGross, 2)
                        retval.FicaGross = QDBISignedNumToVar(sQDBIInt.FicaGross, 2)
                        retval.Fica = QDBISignedNumToVar(sQDBIInt.Fica, 2)
                        retval.MedicareGross = QDBISignedNumToVar(sQDBIInt.MedicareGross, 2)
                        retval.Medicare = QDBISignedNumToVar(sQDBIInt.Medicare, 2)
                        retval.Fit = QDBISignedNumToVar(sQDBIInt.Fit, 2)
                        retval.Sit = QDBISignedNumToVar(sQDBIInt.Sit, 2)
                        retval.Sdi = QDBISignedNumToVar(sQDBIInt.Sdi, 2)
                        retval.Eic = QDBISignedNumToVar(sQDBIInt.Eic, 2)
                        ' CarAmount alone is checked with IsZeroString first. When that is true,
                        ' the conversion helper is skipped and the amount is set to 0 directly,
                        ' whatever QDBISignedNumToVar would have returned for that text.
                        If sQDBIInt.CarAmount.IsZeroString Then
                            retval.CarAmount = 0
                        Else
                            retval.CarAmount = QDBISignedNumToVar(sQDBIInt.CarAmount, 2)
                        End If
                        retval.FringeOther = QDBISignedNumToVar(sQDBIInt.FringeOther, 2)
                        retval.NtxGross = QDBISignedNumToVar(sQDBIInt.NtxGross, 2)
                        retval.Gli = QDBISignedNumToVar(sQDBIInt.Gli, 2)
                        retval.Sui = QDBISignedNumToVar(sQDBIInt.Sui, 2)
                        retval.NqpNon457 = QDBISignedNumToVar(sQDBIInt.NqpNon457, 2)
                        retval.Nqp457 = QDBISignedNumToVar(sQDBIInt.Nqp457, 2)
                        retval.Eme = QDBISignedNumToVar(sQDBIInt.Eme, 2)
                        retval.StateGross = QDBISignedNumToVar(sQDBIInt.StateGross, 2)
                        retval.RetAddBack = QDBISignedNumToVar(sQDBIInt.RetAddBack, 2)
                        retval.DepCare = QDBISignedNumToVar(sQDBIInt.DepCare, 2)
                        retval.LocalGross1 = QDBISignedNumToVar(sQDBIInt.LocalGross1, 2)
                        retval.LocalTax1 = QDBISignedNumToVar(sQDBIInt.LocalTax1, 2)
                        retval.LocalGross2 = QDBISignedNumToVar(sQDBIInt.LocalGross2, 2)
                        retval.LocalTax2 = QDBISignedNumToVar(sQDBIInt.LocalTax2, 2)
                        ' These code fields sit between amount groups but are plain text, so they
                        ' use HPStrToVBStr rather than the signed-number helper.
                        retval.LocalCode1 = HPStrToVBStr(sQDBIInt.LocalCode1)
                        retval.LocalCode2 = HPStrToVBStr(sQDBIInt.LocalCode2)
                        retval.DcCode = HPStrToVBStr(sQDBIInt.DcCode)
                        ' Each DcCode or AddDcCode text field is followed by its DcEmpe and DcEmpr
                        ' amounts. The groups are copied in that order for the base entry and then
                        ' for three additional entries.
                        retval.DcEmpe = QDBISignedNumToVar(sQDBIInt.DcEmpe, 2)
                        retval.DcEmpr = QDBISignedNumToVar(sQDBIInt.DcEmpr, 2)
                        retval.AddDcCode1 = HPStrToVBStr(sQDBIInt.AddDcCode1)
                        retval.AddDcEmpe1 = QDBISignedNumToVar(sQDBIInt.AddDcEmpe1, 2)
                        retval.AddDcEmpr1 = QDBISignedNumToVar(sQDBIInt.AddDcEmpr1, 2)
                        retval.AddDcCode2 = HPStrToVBStr(sQDBIInt.AddDcCode2)
                        retval.AddDcEmpe2 = QDBISignedNumToVar(sQDBIInt.AddDcEmpe2, 2)
                        retval.AddDcEmpr2 = QDBISignedNumToVar(sQDBIInt.AddDcEmpr2, 2)
                        retval.AddDcCode3 = HPStrToVBStr(sQDBIInt.AddDcCode3)
                        retval.AddDcEmpe3 = QDBISignedNumToVar(sQDBIInt.AddDcEmpe3, 2)
                        retval.AddDcEmpr3 = QDBISignedNumToVar(sQDBIInt.AddDcEmpr3, 2)
                        retval.SickPay = QDBISignedNumToVar(sQDBIInt.SickPay, 2)
                        retval.Ret1Ts = QDBISignedNumToVar(sQDBIInt.Ret1Ts, 2)
                        retval.Ret2Ts = QDBISignedNumToVar(sQDBIInt.Ret2Ts, 2)
                        retval.Ret3Ts = QDBISignedNumToVar(sQDBIInt.Ret3Ts, 2)
                        retval.Section125 = QDBISignedNumToVar(sQDBIInt.Section125, 2)
                        retval.OtherNtx = QDBISignedNumToVar(sQDBIInt.OtherNtx, 2)
                        retval.UncollOasdi = QDBISignedNumToVar(sQDBIInt.UncollOasdi, 2)
                        retval.UncollMedi = QDBISignedNumToVar(sQDBIInt.UncollMedi, 2)
                        retval.CityCode1 = HPStrToVBStr(sQDBIInt.CityCode1)
                        retval.CityCode2 = HPStrToVBStr(sQDBIInt.CityCode2)
                        retval.CityGross1 = QDBISignedNumToVar(sQDBIInt.CityGross1, 2)
                        retval.CityTax1 = QDBISignedNumToVar(sQDBIInt.CityTax1, 2)
                        retval.CityGross2 = QDBISignedNumToVar(sQDBIInt.CityGross2, 2)
                        retval.CityTax2 = QDBISignedNumToVar(sQDBIInt.CityTax2, 2)
                        retval.FitAddbackGross = QDBISignedNumToVar(sQDBIInt.FitAddbackGross, 2)
                        retval.EmployerHsa = QDBISignedNumToVar(sQDBIInt.EmployerHsa, 2)
                        retval.SitAddbackGross = QDBISignedNumToVar(sQDBIInt.SitAddbackGross, 2)
                        retval.Roth401k = QDBISignedNumToVar(sQDBIInt.Roth401k, 2)
                        retval.Roth403b = QDBISignedNumToVar(sQDBIInt.Roth403b, 2)
                        retval.EmployerMsa = QDBISignedNumToVar(sQDBIInt.EmployerMsa, 2)
                        retval.Seber = QDBISignedNumToVar(sQDBIInt.Seber, 2)
                        retval.AdoptionBen = QDBISignedNumToVar(sQDBIInt.AdoptionBen, 2)
                        retval.HireExemWages = QDBISignedNumToVar(sQDBIInt.HireExemWages, 2)
                        retval.EmployerHealth = QDBISignedNumToVar(sQDBIInt.EmployerHealth, 2)
                        retval.Roth457b = QDBISignedNumToVar(sQDBIInt.Roth457b, 2)
                        retval.EmployerHealthAdj = QDBISignedNumToVar(sQDBIInt.EmployerHealthAdj, 2)
                        retval.StateNtxGross = QDBISignedNumToVar(sQDBIInt.StateNtxGross, 2)
                        retval.StateOtherNtx = QDBISignedNumToVar(sQDBIInt.StateOtherNtx, 2)
                        ' The layout has four one-based fields, RfuAmt_1 to RfuAmt_4, which are
                        ' copied into zero-based slots 0 to 3. RfuAmt must already have at least
                        ' four elements, otherwise this line throws and the Catch block reports
                        ' the error.
                        retval.RfuAmt(0) = QDBISignedNumToVar(sQDBIInt.RfuAmt_1, 2)
                        retval.RfuAmt(1) = QDBISignedNumToVar(sQDBIInt.RfuAmt_2, 2)
                        retval.RfuAmt(2) = QDBISignedNumToVar(sQDBIInt.RfuAmt_3, 2)
                        retval.RfuAmt(3) = QDBISignedNumToVar(sQDBIInt.RfuAmt_4, 2)
                        retval.SsnChgDiSsn = HPStrToVBStr(sQDBIInt.SsnChgDiSsn)
                        ' ActualSsn is read separately from Ssn with the same unsigned-plus-CInt
                        ' conversion. The two values are not compared or reconciled here.
                        retval.ActualSsn = CInt(HPUnsignedNumToVar(sQDBIInt.ActualSsn))
                        retval.FaUseFlag = HPStrToVBStr(sQDBIInt.FaUseFlag)
                        retval.FaStateProvince = HPStrToVBStr(sQDBIInt.FaStateProvince)
                        retval.FaPostalCode = HPStrToVBStr(sQDBIInt.FaPostalCode)
                        retval.FaCountryCode = HPStrToVBStr(sQDBIInt.FaCountryCode)
                        retval.FaCountryName = HPStrToVBStr(sQDBIInt.FaCountryName)
                        ' Rfu is the last field copied in this branch and ends the QDBI mapping.
                        retval.Rfu = HPStrToVBStr(sQDBIInt.Rfu)
                    ' Default layout, used for every format name other than QDBI.
                    Case Else
                        ' As with sQDBIInt above, sHPInt is overwritten by each call and keeps the
                        ' last parsed record afterwards.
                        sHPInt = sHPInt.FromString(str)
                        ' Here DiNo goes through HPUnsignedNumToVar and CInt, unlike the
                        ' DeflateString call in the QDBI branch.
                        retval.DiNo = CInt(HPUnsignedNumToVar(sHPInt.DiNo))
                        ' Filler is set only in this branch. After a QDBI parse it keeps the value
                        ' left by the constructor call at the top.
                        retval.Filler = CInt(HPUnsignedNumToVar(sHPInt.Filler))
                        retval.Ssn = CInt(HPUnsignedNumToVar(sHPInt.Ssn))
                        retval.EmpType = HPStrToVBStr(sHPInt.EmpType)
                        retval.ExtrefNo = CInt(HPUnsignedNumToVar(sHPInt.ExtrefNo))
                        retval.TaxYear = HPStrToVBStr(sHPInt.TaxYear)
                        retval.DateChanged = HPUnsignedNumToVBDate(sHPInt.DateChanged)
                        retval.LastName = HPStrToVBStr(sHPInt.LastName)
                        retval.FirstName = HPStrToVBStr(sHPInt.FirstName)
                        retval.Mi = HPStrToVBStr(sHPInt.Mi)
                        retval.Suffix = HPStrToVBStr(sHPInt.Suffix)
                        retval.Street = HPStrToVBStr(sHPInt.Street)
                        retval.City = HPStrToVBStr(sHPInt.City)
                        retval.State = HPStrToVBStr(sHPInt.State)
                        retval.ZipCode = HPStrToVBStr(sHPInt.ZipCode)
                        retval.ZipDash = HPStrToVBStr(sHPInt.ZipDash)
                        retval.ZipExt = HPStrToVBStr(sHPInt.ZipExt)
                        retval.PcNo = HPStrToVBStr(sHPInt.PcNo)
                        retval.RetSystem = HPStrToVBStr(sHPInt.RetSystem)
                        retval.PayLoc = HPStrToVBStr(sHPInt.PayLoc)
                        retval.PayLoc2 = HPStrToVBStr(sHPInt.PayLoc2)
                        retval.BirthYear = HPStrToVBStr(sHPInt.BirthYear)
                        retval.ExemSit = HPStrToVBStr(sHPInt.ExemSit)
                        retval.EmpInfoRfu = HPStrToVBStr(sHPInt.EmpInfoRfu)
                        retval.ControlDi = CInt(HPUnsignedNumToVar(sHPInt.ControlDi))
                        retval.ControlSeq = HPStrToVBStr(sHPInt.ControlSeq)
                        retval.StateCode = HPStrToVBStr(sHPInt.StateCode)
                        retval.HandEnteredFlag = HPStrToVBStr(sHPInt.HandEnteredFlag)
                        retval.RetFlag = HPStrToVBStr(sHPInt.RetFlag)
                        retval.SsnFlag = HPStrToVBStr(sHPInt.SsnFlag)
                        retval.W23pSlFlag = HPStrToVBStr(sHPInt.W23pSlFlag)
                        retval.RetplanFlag = HPStrToVBStr(sHPInt.RetplanFlag)
                        retval.StatEmployee = HPStrToVBStr(sHPInt.StatEmployee)
                        retval.RecordSource = HPStrToVBStr(sHPInt.RecordSource)
                        retval.StateGrossIsValid = HPStrToVBStr(sHPInt.StateGrossIsValid)
                        retval.SuffixIsValid = HPStrToVBStr(sHPInt.SuffixIsValid)
                        retval.SuppressW2Print = HPStrToVBStr(sHPInt.SuppressW2Print)
                        retval.SsnChgFlag = HPStrToVBStr(sHPInt.SsnChgFlag)
                        retval.FlagRfu = HPStrToVBStr(sHPInt.FlagRfu)
                        ' Amount fields of this layout are also decoded with QDBISignedNumToVar,
                        ' so both layouts share one signed-number conversion for money.
                        retval.FedGross = QDBISignedNumToVar(sHPInt.FedGross, 2)
                        retval.FicaGross = QDBISignedNumToVar(sHPInt.FicaGross, 2)
                        retval.Fica = QDBISignedNumToVar(sHPInt.Fica, 2)
                        retval.MedicareGross = QDBISignedNumToVar(sHPInt.MedicareGross, 2)
                        retval.Medicare = QDBISignedNumToVar(sHPInt.Medicare, 2)
                        retval.Fit = QDBISignedNumToVar(sHPInt.Fit, 2)
                        retval.Sit = QDBISignedNumToVar(sHPInt.Sit, 2)
                        retval.Sdi = QDBISignedNumToVar(sHPInt.Sdi, 2)
                        retval.Eic = QDBISignedNumToVar(sHPInt.Eic, 2)
                        ' Same zero check as in the QDBI branch. An IsZeroString car amount
                        ' becomes 0 without calling the conversion helper.
                        If sHPInt.CarAmount.IsZeroString Then
                            retval.CarAmount = 0
                        Else
                            retval.CarAmount = QDBISignedNumToVar(sHPInt.CarAmount, 2)
                        End If
                        retval.FringeOther = QDBISignedNumToVar(sHPInt.FringeOther, 2)
                        retval.NtxGross = QDBISignedNumToVar(sHPInt.NtxGross, 2)
                        retval.Gli = QDBISignedNumToVar(sHPInt.Gli, 2)
                        retval.Sui = QDBISignedNumToVar(sHPInt.Sui, 2)
                        retval.NqpNon457 = QDBISignedNumToVar(sHPInt.NqpNon457, 2)
                        retval.Nqp457 = QDBISignedNumToVar(sHPInt.Nqp457, 2)
                        retval.Eme = QDBISignedNumToVar(sHPInt.Eme, 2)
                        retval.StateGross = QDBISignedNumToVar(sHPInt.StateGross, 2)
                        retval.RetAddBack = QDBISignedNumToVar(sHPInt.RetAddBack, 2)
                        retval.DepCare = QDBISignedNumToVar(sHPInt.DepCare, 2)
                        retval.LocalGross1 = QDBISignedNumToVar(sHPInt.LocalGross1, 2)
                        retval.LocalTax1 = QDBISignedNumToVar(sHPInt.LocalTax1, 2)
                        retval.LocalGross2 = QDBISignedNumToVar(sHPInt.LocalGross2, 2)
                        retval.LocalTax2 = QDBISignedNumToVar(sHPInt.LocalTax2, 2)
                        retval.LocalCode1 = HPStrToVBStr(sHPInt.LocalCode1)
                        retval.LocalCode2 = HPStrToVBStr(sHPInt.LocalCode2)
                        retval.DcCode = HPStrToVBStr(sHPInt.DcCode)
                        retval.DcEmpe = QDBISignedNumToVar(sHPInt.DcEmpe, 2)
                        retval.DcEmpr = QDBISignedNumToVar(sHPInt.DcEmpr, 2)
                        retval.AddDcCode1 = HPStrToVBStr(sHPInt.AddDcCode1)
                        retval.AddDcEmpe1 = QDBISignedNumToVar(sHPInt.AddDcEmpe1, 2)
                        retval.AddDcEmpr1 = QDBISignedNumToVar(sHPInt.AddDcEmpr1, 2)
                        retval.AddDcCode2 = HPStrToVBStr(sHPInt.AddDcCode2)
                        retval.AddDcEmpe2 = QDBISignedNumToVar(sHPInt.AddDcEmpe2, 2)
                        retval.AddDcEmpr2 = QDBISignedNumToVar(sHPInt.AddDcEmpr2, 2)
                        retval.AddDcCode3 = HPStrToVBStr(sHPInt.AddDcCode3)
                        retval.AddDcEmpe3 = QDBISignedNumToVar(sHPInt.AddDcEmpe3, 2)
                        retval.AddDcEmpr3 = QDBISignedNumToVar(sHPInt.AddDcEmpr3, 2)
                        retval.SickPay = QDBISignedNumToVar(sHPInt.SickPay, 2)
                        retval.Ret1Ts = QDBISignedNumToVar(sHPInt.Ret1Ts, 2)
                        retval.Ret2Ts = QDBISignedNumToVar(sHPInt.Ret2Ts, 2)
                        retval.Ret3Ts = QDBISignedNumToVar(sHPInt.Ret3Ts, 2)
                        retval.Section125 = QDBISignedNumToVar(sHPInt.Section125, 2)
                        retval.OtherNtx = QDBISignedNumToVar(sHPInt.OtherNtx, 2)
                        retval.UncollOasdi = QDBISignedNumToVar(sHPInt.UncollOasdi, 2)
                        retval.UncollMedi = QDBISignedNumToVar(sHPInt.UncollMedi, 2)
                        retval.CityCode1 = HPStrToVBStr(sHPInt.CityCode1)
                        retval.CityCode2 = HPStrToVBStr(sHPInt.CityCode2)
                        retval.CityGross1 = QDBISignedNumToVar(sHPInt.CityGross1, 2)
                        retval.CityTax1 = QDBISignedNumToVar(sHPInt.CityTax1, 2)
                        retval.CityGross2 = QDBISignedNumToVar(sHPInt.CityGross2, 2)
                        retval.CityTax2 = QDBISignedNumToVar(sHPInt.CityTax2, 2)
                        retval.FitAddbackGross = QDBISignedNumToVar(sHPInt.FitAddbackGross, 2)
                        retval.EmployerHsa = QDBISignedNumToVar(sHPInt.EmployerHsa, 2)
                        retval.SitAddbackGross = QDBISignedNumToVar(sHPInt.SitAddbackGross, 2)
                        retval.Roth401k = QDBISignedNumToVar(sHPInt.Roth401k, 2)
                        retval.Roth403b = QDBISignedNumToVar(sHPInt.Roth403b, 2)
                        retval.EmployerMsa = QDBISignedNumToVar(sHPInt.EmployerMsa, 2)
                        retval.Seber = QDBISignedNumToVar(sHPInt.Seber, 2)
                        retval.AdoptionBen = QDBISignedNumToVar(sHPInt.AdoptionBen, 2)
                        retval.HireExemWages = QDBISignedNumToVar(sHPInt.HireExemWages, 2)
                        retval.EmployerHealth = QDBISignedNumToVar(sHPInt.EmployerHealth, 2)
                        retval.Roth457b = QDBISignedNumToVar(sHPInt.Roth457b, 2)
                        retval.EmployerHealthAdj = QDBISignedNumToVar(sHPInt.EmployerHealthAdj, 2)
                        retval.StateNtxGross = QDBISignedNumToVar(sHPInt.StateNtxGross, 2)
                        retval.StateOtherNtx = QDBISignedNumToVar(sHPInt.StateOtherNtx, 2)
                        ' Same one-based to zero-based copy as above, with the same requirement
                        ' that RfuAmt already holds four elements.
                        retval.RfuAmt(0) = QDBISignedNumToVar(sHPInt.RfuAmt_1, 2)
                        retval.RfuAmt(1) = QDBISignedNumToVar(sHPInt.RfuAmt_2, 2)
                        retval.RfuAmt(2) = QDBISignedNumToVar(sHPInt.RfuAmt_3, 2)
                        retval.RfuAmt(3) = QDBISignedNumToVar(sHPInt.RfuAmt_4, 2)
                        retval.SsnChgDiSsn = HPStrToVBStr(sHPInt.SsnChgDiSsn)
                        ' Same conversion as in the QDBI branch, so a value beyond the Int32 range
                        ' fails here too.
                        retval.ActualSsn = CInt(HPUnsignedNumToVar(sHPInt.ActualSsn))
                        retval.FaUseFlag = HPStrToVBStr(sHPInt.FaUseFlag)
                        retval.FaStateProvince = HPStrToVBStr(sHPInt.FaStateProvince)
                        retval.FaPostalCode = HPStrToVBStr(sHPInt.FaPostalCode)
                        retval.FaCountryCode = HPStrToVBStr(sHPInt.FaCountryCode)
                        retval.FaCountryName = HPStrToVBStr(sHPInt.FaCountryName)
                        ' Last field of the default layout. Control leaves the Select and reaches
                        ' the Return below.
                        retval.Rfu = HPStrToVBStr(sHPInt.Rfu)
                End Select

                ' This line is reached only if every field converted. retval is a structure, so
                ' the caller receives it by value.
                Return retval
            Catch ex As Exception
                ' The message box blocks until it is dismissed, so every failed record needs a
                ' user to respond before the caller sees the exception.
                MsgBox("Error in Public FromString.  Class>" & msFile & " and structure>W2REC18.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                ' The new exception carries the original message and stack trace only as text, not
                ' as InnerException. Callers therefore always see ApplicationException, whatever
                ' the original type was, such as OverflowException from CInt.
                Throw New System.ApplicationException("Error in Public FromString.  Class>" & msFile & " and structure>W2REC18.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function


    End Structure

End Class
