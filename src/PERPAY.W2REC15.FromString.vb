' Builds a W2REC15 value from one raw record string, reading it with one of two source layouts
' chosen by the format name passed in. The string is first split into fields by the FromString of
' a layout structure, either sQDBIInt or sHPInt, and that parsed value is kept in a member of the
' instance FromString is called on. A fresh W2REC15 is then filled field by field from it through
' the QSSHPNET converters, and returned. Any failure along the way is shown in a message box and
' then thrown to the caller as an ApplicationException.
Option Explicit On

Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetBase.DataTypes


Imports QSSNETSHARED
Partial Public Class PERPAY

#Region "Nested Type:  W2REC15"

    Partial Public Structure W2REC15
        Implements TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Returns a new record instead of filling Me. The only change to the receiver is the
        ''' layout member assigned in whichever branch runs, and the next call overwrites it.
        ''' Because W2REC15 is a structure, that assignment lands on the copy FromString was called
        ''' on, so calling it on a temporary value leaves the stored original untouched. str must
        ''' match the chosen layout. Only the layout parser and the converters check its length and
        ''' content, and any exception they raise ends in the Catch below.
        ''' </summary>
        Public Function FromString(str As String, DataFormatString As String) As W2REC15
            ' The Try wraps parsing, every conversion and the return, so a failure from any source
            ' reaches the caller the same way.
            Try
                ' z is built with the parameterized constructor rather than left as a default
                ' structure. The RfuAmt lines further down write to indexes 0 through 5, so the
                ' constructor must leave RfuAmt with at least six slots, or those lines throw and
                ' end in the Catch.
                Dim z As New W2REC15(Nothing)
                ' Matching ignores case and leading or trailing spaces, so " qdbi" and "QDBI" both
                ' take the first branch. Every other value, including a misspelt name, falls to
                ' Case Else and is read with the sHPInt layout. A wrong format name therefore
                ' raises nothing here but parses the string with the other layout.
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        ' Parses str into the QDBI layout and stores it on the receiver. The reads
                        ' below use SQDBIInt, which is the same member, because Visual Basic
                        ' identifiers are not case-sensitive. This line must stay first: every
                        ' line after it reads this freshly parsed value, and moving it down would
                        ' copy fields from the record parsed by an earlier call.
                        sQDBIInt = sQDBIInt.FromString(str)
                        ' DiNo is converted differently from the other branch. The raw field goes
                        ' through DeflateString with 2, "0" and True, and CInt turns the resulting
                        ' text into an Integer. CInt accepts only numeric text, so a non-numeric
                        ' result raises InvalidCastException and the call ends in the Catch.
                        z.DiNo = CInt(QSSHPNET.DeflateString(SQDBIInt.DiNo, 2, "0", True))
                        ' Numeric identifiers (Ssn, ExtrefNo, ControlDi) go through the unsigned
                        ' converter with 0 as the second argument, while every amount below passes
                        ' 2 to the signed converter. Keep that split when adding a field of either
                        ' kind.
                        z.Ssn = QSSHPNET.HPUnsignedNumToVar(SQDBIInt.Ssn, 0)
                        ' Text fields are copied one by one through HPStrToVBStr, in the record's
                        ' field order. The same list appears again in the Case Else branch, so a
                        ' field added to the structure needs a line in both branches, or it keeps
                        ' its constructor value for one of the formats.
                        z.EmpType = QSSHPNET.HPStrToVBStr(SQDBIInt.EmpType)
                        z.ExtrefNo = QSSHPNET.HPUnsignedNumToVar(SQDBIInt.ExtrefNo, 0)
                        z.TaxYear = QSSHPNET.HPStrToVBStr(SQDBIInt.TaxYear)
                        ' DateChanged is the only field read through HPUnsignedNumToVBDate.
                        ' Whatever that helper returns for an unset date goes straight into z,
                        ' with no check here.
                        z.DateChanged = QSSHPNET.HPUnsignedNumToVBDate(SQDBIInt.DateChanged)
                        z.LastName = QSSHPNET.HPStrToVBStr(SQDBIInt.LastName)
                        z.FirstName = QSSHPNET.HPStrToVBStr(SQDBIInt.FirstName)
                        z.Mi = QSSHPNET.HPStrToVBStr(SQDBIInt.Mi)
                        z.Suffix = QSSHPNET.HPStrToVBStr(SQDBIInt.Suffix)
                        z.Street = QSSHPNET.HPStrToVBStr(SQDBIInt.Street)
                        z.City = QSSHPNET.HPStrToVBStr(SQDBIInt.City)
                        z.State = QSSHPNET.HPStrToVBStr(SQDBIInt.State)
                        z.ZipCode = QSSHPNET.HPStrToVBStr(SQDBIInt.ZipCode)
                        z.ZipDash = QSSHPNET.HPStrToVBStr(SQDBIInt.ZipDash)
                        z.ZipExt = QSSHPNET.HPStrToVBStr(SQDBIInt.ZipExt)
                        z.PcNo = QSSHPNET.HPStrToVBStr(SQDBIInt.PcNo)
                        z.RetSystem = QSSHPNET.HPStrToVBStr(SQDBIInt.RetSystem)
                        z.PayLoc = QSSHPNET.HPStrToVBStr(SQDBIInt.PayLoc)
                        z.PayLoc2 = QSSHPNET.HPStrToVBStr(SQDBIInt.PayLoc2)
                        z.BirthYear = QSSHPNET.HPStrToVBStr(SQDBIInt.BirthYear)
                        z.ExemSit = QSSHPNET.HPStrToVBStr(SQDBIInt.ExemSit)
                        z.EmpInfoRfu = QSSHPNET.HPStrToVBStr(SQDBIInt.EmpInfoRfu)
                        ' ControlDi goes through the unsigned converter in both branches, unlike
                        ' DiNo in this branch.
                        z.ControlDi = QSSHPNET.HPUnsignedNumToVar(SQDBIInt.ControlDi, 0)
                        z.ControlSeq = QSSHPNET.HPStrToVBStr(SQDBIInt.ControlSeq)
                        z.StateCode = QSSHPNET.HPStrToVBStr(SQDBIInt.StateCode)
                        z.HandEnteredFlag = QSSHPNET.HPStrToVBStr(SQDBIInt.HandEnteredFlag)
                        z.RetFlag = QSSHPNET.HPStrToVBStr(SQDBIInt.RetFlag)
                        z.SsnFlag = QSSHPNET.HPStrToVBStr(SQDBIInt.SsnFlag)
                        z.W23pSlFlag = QSSHPNET.HPStrToVBStr(SQDBIInt.W23pSlFlag)
                        z.RetplanFlag = QSSHPNET.HPStrToVBStr(SQDBIInt.RetplanFlag)
                        z.StatEmployee = QSSHPNET.HPStrToVBStr(SQDBIInt.StatEmployee)
                        z.RecordSource = QSSHPNET.HPStrToVBStr(SQDBIInt.RecordSource)
                        z.StateGrossIsValid = QSSHPNET.HPStrToVBStr(SQDBIInt.StateGrossIsValid)
                        z.SuffixIsValid = QSSHPNET.HPStrToVBStr(SQDBIInt.SuffixIsValid)
                        z.SuppressW2Print = QSSHPNET.HPStrToVBStr(SQDBIInt.SuppressW2Print)
                        z.FlagRfu = QSSHPNET.HPStrToVBStr(SQDBIInt.FlagRfu)
                        z.FedGross = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(SQDBIInt.FedGross, 2))
                        z.FicaGross = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(SQDBIInt.FicaGross, 2))
                        z.Fica = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(SQDBIInt.Fica, 2))
                        z.MedicareGross = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(SQDBIInt.MedicareGross, 2))
                        z.Medicare = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(SQDBIInt.Medicare, 2))
                        z.Fit = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(SQDBIInt.Fit, 2))
                        z.Sit = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(SQDBIInt.Sit, 2))
                        z.Sdi = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(SQDBIInt.Sdi, 2))
                        z.Eic = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(SQDBIInt.Eic, 2))
                        z.CarAmount = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(SQDBIInt.CarAmount, 2))
                        z.FringeOther = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(SQDBIInt.FringeOther, 2))
                        z.NtxGross = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(SQDBIInt.NtxGross, 2))
                        z.Gli = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(SQDBIInt.Gli, 2))
                        z.Sui = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(SQDBIInt.Sui, 2))
                        z.NqpNon457 = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(SQDBIInt.NqpNon457, 2))
                        z.Nqp457 = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(SQDBIInt.Nqp457, 2))
                        z.Eme = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(SQDBIInt.Eme, 2))
                        z.StateGross = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(SQDBIInt.StateGross, 2))
                        z.RetAddBack = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(SQDBIInt.RetAddBack, 2))
                        z.DepCare = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(SQDBIInt.DepCare, 2))
                        z.LocalGross1 = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(SQDBIInt.LocalGross1, 2))
                        z.LocalTax1 = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(SQDBIInt.LocalTax1, 2))
                        z.LocalGross2 = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(SQDBIInt.LocalGross2, 2))
                        z.LocalTax2 = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(SQDBIInt.LocalTax2, 2))
                        ' The two local codes come after all four local amounts, following the
                        ' layout order, and are copied as text instead of through the signed
                        ' converter.
                        z.LocalCode1 = QSSHPNET.HPStrToVBStr(SQDBIInt.LocalCode1)
                        z.LocalCode2 = QSSHPNET.HPStrToVBStr(SQDBIInt.LocalCode2)
                        ' DcCode and each AddDcCode group pair one text code with an Empe and an
                        ' Empr amount, numbered 1 to 3 for the additional groups.
                        z.DcCode = QSSHPNET.HPStrToVBStr(SQDBIInt.DcCode)
                        z.DcEmpe = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(SQDBIInt.DcEmpe, 2))
                        z.DcEmpr = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(SQDBIInt.DcEmpr, 2))
                        z.AddDcCode1 = QSSHPNET.HPStrToVBStr(SQDBIInt.AddDcCode1)
                        z.AddDcEmpe1 = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(SQDBIInt.AddDcEmpe1, 2))
                        z.AddDcEmpr1 = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(SQDBIInt.AddDcEmpr1, 2))
                        z.AddDcCode2 = QSSHPNET.HPStrToVBStr(SQDBIInt.AddDcCode2)
                        z.AddDcEmpe2 = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(SQDBIInt.AddDcEmpe2, 2))
                        z.AddDcEmpr2 = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(SQDBIInt.AddDcEmpr2, 2))
                        z.AddDcCode3 = QSSHPNET.HPStrToVBStr(SQDBIInt.AddDcCode3)
                        z.AddDcEmpe3 = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(SQDBIInt.AddDcEmpe3, 2))
                        z.AddDcEmpr3 = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(SQDBIInt.AddDcEmpr3, 2))
                        z.SickPay = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(SQDBIInt.SickPay, 2))
                        z.Ret1Ts = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(SQDBIInt.Ret1Ts, 2))
                        z.Ret2Ts = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(SQDBIInt.Ret2Ts, 2))
                        z.Ret3Ts = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(SQDBIInt.Ret3Ts, 2))
                        z.Section125 = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(SQDBIInt.Section125, 2))
                        z.OtherNtx = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(SQDBIInt.OtherNtx, 2))
                        z.UncollOasdi = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(SQDBIInt.UncollOasdi, 2))
                        z.UncollMedi = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(SQDBIInt.UncollMedi, 2))
                        ' Here the two city codes come before their amounts, the reverse of the
                        ' local group above. The order of these lines does not affect the result,
                        ' because each reads its own named field.
                        z.CityCode1 = QSSHPNET.HPStrToVBStr(SQDBIInt.CityCode1)
                        z.CityCode2 = QSSHPNET.HPStrToVBStr(SQDBIInt.CityCode2)
                        z.CityGross1 = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(SQDBIInt.CityGross1, 2))
                        z.CityTax1 = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(SQDBIInt.CityTax1, 2))
                        z.CityGross2 = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(SQDBIInt.CityGross2, 2))
                        z.CityTax2 = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(SQDBIInt.CityTax2, 2))
                        z.FitAddbackGross = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(SQDBIInt.FitAddbackGross, 2))
                        z.EmployerHsa = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(SQDBIInt.EmployerHsa, 2))
                        z.SitAddbackGross = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(SQDBIInt.SitAddbackGross, 2))
                        z.Roth401k = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(SQDBIInt.Roth401k, 2))
                        z.Roth403b = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(SQDBIInt.Roth403b, 2))
                        z.EmployerMsa = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(SQDBIInt.EmployerMsa, 2))
                        z.Seber = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(SQDBIInt.Seber, 2))
                        z.AdoptionBen = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(SQDBIInt.AdoptionBen, 2))
                        z.HireExemWages = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(SQDBIInt.HireExemWages, 2))
                        z.EmployerHealth = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(SQDBIInt.EmployerHealth, 2))
                        z.Roth457b = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(SQDBIInt.Roth457b, 2))
                        z.EmployerHealthAdj = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(SQDBIInt.EmployerHealthAdj, 2))
                        ' The six RfuAmt amounts arrive as separate layout fields, RfuAmt_1 to
                        ' RfuAmt_6, and are stored zero-based: RfuAmt_1 goes to RfuAmt(0) and
                        ' RfuAmt_6 to RfuAmt(5). A seventh would need both a new layout field and
                        ' an array with room for index 6.
                        z.RfuAmt(0) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(SQDBIInt.RfuAmt_1, 2))
                        z.RfuAmt(1) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(SQDBIInt.RfuAmt_2, 2))
                        z.RfuAmt(2) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(SQDBIInt.RfuAmt_3, 2))
                        z.RfuAmt(3) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(SQDBIInt.RfuAmt_4, 2))
                        z.RfuAmt(4) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(SQDBIInt.RfuAmt_5, 2))
                        z.RfuAmt(5) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(SQDBIInt.RfuAmt_6, 2))
                        ' Rfu is copied as text last. This branch has no Filler line, so z.Filler
                        ' keeps whatever the constructor gave it for QDBI input.
                        z.Rfu = QSSHPNET.HPStrToVBStr(SQDBIInt.Rfu)
                    Case Else
                        ' Any format name other than QDBI lands here. str is parsed with the
                        ' sHPInt layout and kept on the receiver, as in the first branch. The
                        ' reads below use SHPInt, the same member spelt with a different case.
                        sHPInt = sHPInt.FromString(str)
                        ' Here DiNo goes through the unsigned converter with 0, like Ssn, instead
                        ' of the DeflateString and CInt path of the QDBI branch. The two formats
                        ' can therefore yield DiNo by different rules, and only the QDBI path can
                        ' fail on a non-numeric DiNo through CInt.
                        z.DiNo = QSSHPNET.HPUnsignedNumToVar(SHPInt.DiNo, 0)
                        ' Filler is set only in this branch.
                        z.Filler = QSSHPNET.HPUnsignedNumToVar(SHPInt.Filler, 0)
                        z.Ssn = QSSHPNET.HPUnsignedNumToVar(SHPInt.Ssn, 0)
                        z.EmpType = QSSHPNET.HPStrToVBStr(SHPInt.EmpType)
                        z.ExtrefNo = QSSHPNET.HPUnsignedNumToVar(SHPInt.ExtrefNo, 0)
                        z.TaxYear = QSSHPNET.HPStrToVBStr(SHPInt.TaxYear)
                        z.DateChanged = QSSHPNET.HPUnsignedNumToVBDate(SHPInt.DateChanged)
                        z.LastName = QSSHPNET.HPStrToVBStr(SHPInt.LastName)
                        z.FirstName = QSSHPNET.HPStrToVBStr(SHPInt.FirstName)
                        z.Mi = QSSHPNET.HPStrToVBStr(SHPInt.Mi)
                        z.Suffix = QSSHPNET.HPStrToVBStr(SHPInt.Suffix)
                        z.Street = QSSHPNET.HPStrToVBStr(SHPInt.Street)
                        z.City = QSSHPNET.HPStrToVBStr(SHPInt.City)
                        z.State = QSSHPNET.HPStrToVBStr(SHPInt.State)
                        z.ZipCode = QSSHPNET.HPStrToVBStr(SHPInt.ZipCode)
                        z.ZipDash = QSSHPNET.HPStrToVBStr(SHPInt.ZipDash)
                        z.ZipExt = QSSHPNET.HPStrToVBStr(SHPInt.ZipExt)
                        z.PcNo = QSSHPNET.HPStrToVBStr(SHPInt.PcNo)
                        z.RetSystem = QSSHPNET.HPStrToVBStr(SHPInt.RetSystem)
                        z.PayLoc = QSSHPNET.HPStrToVBStr(SHPInt.PayLoc)
                        z.PayLoc2 = QSSHPNET.HPStrToVBStr(SHPInt.PayLoc2)
                        z.BirthYear = QSSHPNET.HPStrToVBStr(SHPInt.BirthYear)
                        z.ExemSit = QSSHPNET.HPStrToVBStr(SHPInt.ExemSit)
                        z.EmpInfoRfu = QSSHPNET.HPStrToVBStr(SHPInt.EmpInfoRfu)
                        z.ControlDi = QSSHPNET.HPUnsignedNumToVar(SHPInt.ControlDi, 0)
                        z.ControlSeq = QSSHPNET.HPStrToVBStr(SHPInt.ControlSeq)
                        z.StateCode = QSSHPNET.HPStrToVBStr(SHPInt.StateCode)
                        z.HandEnteredFlag = QSSHPNET.HPStrToVBStr(SHPInt.HandEnteredFlag)
                        z.RetFlag = QSSHPNET.HPStrToVBStr(SHPInt.RetFlag)
                        z.SsnFlag = QSSHPNET.HPStrToVBStr(SHPInt.SsnFlag)
                        z.W23pSlFlag = QSSHPNET.HPStrToVBStr(SHPInt.W23pSlFlag)
                        z.RetplanFlag = QSSHPNET.HPStrToVBStr(SHPInt.RetplanFlag)
                        z.StatEmployee = QSSHPNET.HPStrToVBStr(SHPInt.StatEmployee)
                        z.RecordSource = QSSHPNET.HPStrToVBStr(SHPInt.RecordSource)
                        z.StateGrossIsValid = QSSHPNET.HPStrToVBStr(SHPInt.StateGrossIsValid)
                        z.SuffixIsValid = QSSHPNET.HPStrToVBStr(SHPInt.SuffixIsValid)
                        z.SuppressW2Print = QSSHPNET.HPStrToVBStr(SHPInt.SuppressW2Print)
                        z.FlagRfu = QSSHPNET.HPStrToVBStr(SHPInt.FlagRfu)
                        ' Amounts in this layout still use QDBISignedNumToVar with 2, so both
                        ' formats share one conversion rule for signed amounts. Changing that
                        ' helper or its second argument changes both branches at once.
                        z.FedGross = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(SHPInt.FedGross, 2))
                        z.FicaGross = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(SHPInt.FicaGross, 2))
                        z.Fica = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(SHPInt.Fica, 2))
                        z.MedicareGross = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(SHPInt.MedicareGross, 2))
                        z.Medicare = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(SHPInt.Medicare, 2))
                        z.Fit = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(SHPInt.Fit, 2))
                        z.Sit = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(SHPInt.Sit, 2))
                        z.Sdi = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(SHPInt.Sdi, 2))
                        z.Eic = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(SHPInt.Eic, 2))
                        z.CarAmount = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(SHPInt.CarAmount, 2))
                        z.FringeOther = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(SHPInt.FringeOther, 2))
                        z.NtxGross = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(SHPInt.NtxGross, 2))
                        z.Gli = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(SHPInt.Gli, 2))
                        z.Sui = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(SHPInt.Sui, 2))
                        z.NqpNon457 = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(SHPInt.NqpNon457, 2))
                        z.Nqp457 = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(SHPInt.Nqp457, 2))
                        z.Eme = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(SHPInt.Eme, 2))
                        z.StateGross = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(SHPInt.StateGross, 2))
                        z.RetAddBack = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(SHPInt.RetAddBack, 2))
                        z.DepCare = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(SHPInt.DepCare, 2))
                        z.LocalGross1 = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(SHPInt.LocalGross1, 2))
                        z.LocalTax1 = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(SHPInt.LocalTax1, 2))
                        z.LocalGross2 = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(SHPInt.LocalGross2, 2))
                        z.LocalTax2 = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(SHPInt.LocalTax2, 2))
                        z.LocalCode1 = QSSHPNET.HPStrToVBStr(SHPInt.LocalCode1)
                        z.LocalCode2 = QSSHPNET.HPStrToVBStr(SHPInt.LocalCode2)
                        z.DcCode = QSSHPNET.HPStrToVBStr(SHPInt.DcCode)
                        z.DcEmpe = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(SHPInt.DcEmpe, 2))
                        z.DcEmpr = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(SHPInt.DcEmpr, 2))
                        z.AddDcCode1 = QSSHPNET.HPStrToVBStr(SHPInt.AddDcCode1)
                        z.AddDcEmpe1 = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(SHPInt.AddDcEmpe1, 2))
                        z.AddDcEmpr1 = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(SHPInt.AddDcEmpr1, 2))
                        z.AddDcCode2 = QSSHPNET.HPStrToVBStr(SHPInt.AddDcCode2)
                        z.AddDcEmpe2 = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(SHPInt.AddDcEmpe2, 2))
                        z.AddDcEmpr2 = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(SHPInt.AddDcEmpr2, 2))
                        z.AddDcCode3 = QSSHPNET.HPStrToVBStr(SHPInt.AddDcCode3)
                        z.AddDcEmpe3 = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(SHPInt.AddDcEmpe3, 2))
                        z.AddDcEmpr3 = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(SHPInt.AddDcEmpr3, 2))
                        z.SickPay = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(SHPInt.SickPay, 2))
                        z.Ret1Ts = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(SHPInt.Ret1Ts, 2))
                        z.Ret2Ts = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(SHPInt.Ret2Ts, 2))
                        z.Ret3Ts = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(SHPInt.Ret3Ts, 2))
                        z.Section125 = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(SHPInt.Section125, 2))
                        z.OtherNtx = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(SHPInt.OtherNtx, 2))
                        z.UncollOasdi = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(SHPInt.UncollOasdi, 2))
                        z.UncollMedi = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(SHPInt.UncollMedi, 2))
                        z.CityCode1 = QSSHPNET.HPStrToVBStr(SHPInt.CityCode1)
                        z.CityCode2 = QSSHPNET.HPStrToVBStr(SHPInt.CityCode2)
                        z.CityGross1 = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(SHPInt.CityGross1, 2))
                        z.CityTax1 = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(SHPInt.CityTax1, 2))
                        z.CityGross2 = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(SHPInt.CityGross2, 2))
                        z.CityTax2 = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(SHPInt.CityTax2, 2))
                        z.FitAddbackGross = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(SHPInt.FitAddbackGross, 2))
                        z.EmployerHsa = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(SHPInt.EmployerHsa, 2))
                        z.SitAddbackGross = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(SHPInt.SitAddbackGross, 2))
                        z.Roth401k = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(SHPInt.Roth401k, 2))
                        z.Roth403b = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(SHPInt.Roth403b, 2))
                        z.EmployerMsa = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(SHPInt.EmployerMsa, 2))
                        z.Seber = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(SHPInt.Seber, 2))
                        z.AdoptionBen = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(SHPInt.AdoptionBen, 2))
                        z.HireExemWages = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(SHPInt.HireExemWages, 2))
                        z.EmployerHealth = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(SHPInt.EmployerHealth, 2))
                        z.Roth457b = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(SHPInt.Roth457b, 2))
                        z.EmployerHealthAdj = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(SHPInt.EmployerHealthAdj, 2))
                        ' The same zero-based mapping as in the QDBI branch: RfuAmt_1 through
                        ' RfuAmt_6 fill RfuAmt(0) through RfuAmt(5).
                        z.RfuAmt(0) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(SHPInt.RfuAmt_1, 2))
                        z.RfuAmt(1) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(SHPInt.RfuAmt_2, 2))
                        z.RfuAmt(2) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(SHPInt.RfuAmt_3, 2))
                        z.RfuAmt(3) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(SHPInt.RfuAmt_4, 2))
                        z.RfuAmt(4) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(SHPInt.RfuAmt_5, 2))
                        z.RfuAmt(5) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(SHPInt.RfuAmt_6, 2))
                        ' Rfu closes this mapping. Apart from DiNo and Filler, this branch sets
                        ' the same fields as the QDBI branch, through the same converters.
                        z.Rfu = QSSHPNET.HPStrToVBStr(SHPInt.Rfu)
                End Select
                ' The Return sits inside the Try, so the caller never gets a partly filled record:
                ' either every assignment above succeeded, or the Catch throws instead.
                Return z
            Catch ex As Exception
                ' The message box is modal, so the thread waits until the user dismisses it before
                ' the exception below is thrown. It shows the same text that is put into that
                ' exception.
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>W2REC15.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>W2REC15.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
            End Try
        End Function


    End Structure


#End Region

End Class
