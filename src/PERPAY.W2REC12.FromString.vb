' Turns one raw row string into a filled W2REC12 value, picking one of two fixed layouts by the
' data format name. A QDBI row is first split by sQDBIInt.FromString and any other row by
' sHPInt.FromString. The method then copies each raw character field into a new W2REC12, turning
' text, whole numbers, the change date and signed amounts into usable values through the
' TELTANORNetBase helpers. Both branches fill the same target fields in the same order. They
' differ only in how DiNo and ControlDi are normalized and in Filler, which only the non-QDBI
' branch sets. Any failure is shown in a message box and then rethrown as an ApplicationException.
Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetBase.QSSHPNET

Partial Public Class PERPAY
    ' type PERPAY.W2REC12 - Encapsulates and contains all information of a single row from this datafile.
    '
#Region "Structure Definition - W2REC12"

    Partial Public Structure W2REC12
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

#Region "Marshaling Functions - W2REC12"

        ''' <summary>
        ''' Returns a new W2REC12 rather than filling the instance it is called on. Because W2REC12
        ''' is a structure, a caller writing rec.FromString(s, f) without keeping the result gets
        ''' nothing back in rec. DataFormatString only selects the raw layout. str must be a row of
        ''' the length and shape that the chosen layout's own FromString expects.
        ''' </summary>
        Public Function FromString(str As String, DataFormatString As String) As W2REC12
            ' The Try covers the layout split and every field conversion, so a bad field anywhere
            ' in the row ends in the single Catch below and no partly filled record is returned.
            Try
                ' Every field is written onto this fresh value, never onto the current instance.
                ' Any member that a branch does not assign keeps whatever this constructor gave
                ' it, such as Filler on the QDBI path. The RfuAmt assignments further down need
                ' the constructor to have created RfuAmt with at least six slots, indexes 0
                ' through 5.
                Dim rslt = New W2REC12(Nothing)
                ' The format name is uppercased and trimmed before the match, so " qdbi " and
                ' "Qdbi" both take the QDBI branch. "QDB", "HP" or any other text falls through to
                ' Case Else.
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        ' Replaces the sQDBIInt member with the split of str, so after the call it
                        ' still holds the raw fields of the last QDBI row parsed. Every read below
                        ' pulls its characters from this value. It must therefore be assigned
                        ' before any of them.
                        sQDBIInt = sQDBIInt.FromString(str)
                        ' In this layout DiNo goes through DeflateString with the arguments 2, "0"
                        ' and True. The HP branch passes the same raw field through HPStrToVBStr
                        ' instead, so the same row read in the two layouts may give different DiNo
                        ' text.
                        rslt.DiNo = DeflateString(New String(sQDBIInt.DiNo), 2, "0", True)
                        ' HPUnsignedNumToVar with 0 as its second argument returns a value that
                        ' CInt narrows to Integer, and Option Strict Off lets that conversion be
                        ' late bound. A nine-digit 999999999 fits below Int32.MaxValue
                        ' (2147483647). Anything larger raises OverflowException, which ends in
                        ' the Catch.
                        rslt.Ssn = CInt(HPUnsignedNumToVar(New String(sQDBIInt.Ssn), 0))
                        ' Plain text fields such as EmpType, the name and address parts, the codes
                        ' and the one-character flags all go through HPStrToVBStr. Each one is
                        ' built from its raw character array with New String first.
                        rslt.EmpType = HPStrToVBStr(New String(sQDBIInt.EmpType))
                        rslt.ExtrefNo = CInt(HPUnsignedNumToVar(New String(sQDBIInt.ExtrefNo), 0))
                        rslt.TaxYear = HPStrToVBStr(New String(sQDBIInt.TaxYear))
                        ' The change date is the one field converted straight to a date by
                        ' HPUnsignedNumToVBDate. A value that helper cannot read fails the whole
                        ' row, not just this field.
                        rslt.DateChanged = HPUnsignedNumToVBDate(New String(sQDBIInt.DateChanged))
                        rslt.LastName = HPStrToVBStr(New String(sQDBIInt.LastName))
                        rslt.FirstName = HPStrToVBStr(New String(sQDBIInt.FirstName))
                        rslt.Mi = HPStrToVBStr(New String(sQDBIInt.Mi))
                        rslt.Suffix = HPStrToVBStr(New String(sQDBIInt.Suffix))
                        rslt.Street = HPStrToVBStr(New String(sQDBIInt.Street))
                        rslt.City = HPStrToVBStr(New String(sQDBIInt.City))
                        rslt.State = HPStrToVBStr(New String(sQDBIInt.State))
                        rslt.ZipCode = HPStrToVBStr(New String(sQDBIInt.ZipCode))
                        rslt.ZipDash = HPStrToVBStr(New String(sQDBIInt.ZipDash))
                        rslt.ZipExt = HPStrToVBStr(New String(sQDBIInt.ZipExt))
                        rslt.PcNo = HPStrToVBStr(New String(sQDBIInt.PcNo))
                        rslt.RetSystem = HPStrToVBStr(New String(sQDBIInt.RetSystem))
                        rslt.PayLoc = HPStrToVBStr(New String(sQDBIInt.PayLoc))
                        rslt.PayLoc2 = HPStrToVBStr(New String(sQDBIInt.PayLoc2))
                        rslt.BirthYear = HPStrToVBStr(New String(sQDBIInt.BirthYear))
                        rslt.ExemSit = HPStrToVBStr(New String(sQDBIInt.ExemSit))
                        rslt.EmpInfoRfu = HPStrToVBStr(New String(sQDBIInt.EmpInfoRfu))
                        ' ControlDi gets the same DeflateString treatment as DiNo in this branch,
                        ' using the same three arguments. The HP branch again uses HPStrToVBStr
                        ' for it.
                        rslt.ControlDi = DeflateString(New String(sQDBIInt.ControlDi), 2, "0", True)
                        rslt.ControlSeq = HPStrToVBStr(New String(sQDBIInt.ControlSeq))
                        rslt.StateCode = HPStrToVBStr(New String(sQDBIInt.StateCode))
                        rslt.HandEnteredFlag = HPStrToVBStr(New String(sQDBIInt.HandEnteredFlag))
                        rslt.RetFlag = HPStrToVBStr(New String(sQDBIInt.RetFlag))
                        rslt.SsnFlag = HPStrToVBStr(New String(sQDBIInt.SsnFlag))
                        rslt.W23pSlFlag = HPStrToVBStr(New String(sQDBIInt.W23pSlFlag))
                        rslt.RetplanFlag = HPStrToVBStr(New String(sQDBIInt.RetplanFlag))
                        rslt.StatEmployee = HPStrToVBStr(New String(sQDBIInt.StatEmployee))
                        rslt.RecordSource = HPStrToVBStr(New String(sQDBIInt.RecordSource))
                        rslt.StateGrossIsValid = HPStrToVBStr(New String(sQDBIInt.StateGrossIsValid))
                        rslt.SuffixIsValid = HPStrToVBStr(New String(sQDBIInt.SuffixIsValid))
                        rslt.SuppressW2Print = HPStrToVBStr(New String(sQDBIInt.SuppressW2Print))
                        rslt.FlagRfu = HPStrToVBStr(New String(sQDBIInt.FlagRfu))
                        ' Every money field, from FedGross through EmployerHealthAdj and the six
                        ' RfuAmt slots, is read by QDBISignedNumToVar with 2 as the second
                        ' argument. The whole-number fields above use HPUnsignedNumToVar with 0
                        ' instead.
                        rslt.FedGross = QDBISignedNumToVar(New String(sQDBIInt.FedGross), 2)
                        rslt.FicaGross = QDBISignedNumToVar(New String(sQDBIInt.FicaGross), 2)
                        rslt.Fica = QDBISignedNumToVar(New String(sQDBIInt.Fica), 2)
                        rslt.MedicareGross = QDBISignedNumToVar(New String(sQDBIInt.MedicareGross), 2)
                        rslt.Medicare = QDBISignedNumToVar(New String(sQDBIInt.Medicare), 2)
                        rslt.Fit = QDBISignedNumToVar(New String(sQDBIInt.Fit), 2)
                        rslt.Sit = QDBISignedNumToVar(New String(sQDBIInt.Sit), 2)
                        rslt.Sdi = QDBISignedNumToVar(New String(sQDBIInt.Sdi), 2)
                        rslt.Eic = QDBISignedNumToVar(New String(sQDBIInt.Eic), 2)
                        rslt.CarAmount = QDBISignedNumToVar(New String(sQDBIInt.CarAmount), 2)
                        rslt.FringeOther = QDBISignedNumToVar(New String(sQDBIInt.FringeOther), 2)
                        rslt.NtxGross = QDBISignedNumToVar(New String(sQDBIInt.NtxGross), 2)
                        rslt.Gli = QDBISignedNumToVar(New String(sQDBIInt.Gli), 2)
                        rslt.Sui = QDBISignedNumToVar(New String(sQDBIInt.Sui), 2)
                        rslt.NqpNon457 = QDBISignedNumToVar(New String(sQDBIInt.NqpNon457), 2)
                        rslt.Nqp457 = QDBISignedNumToVar(New String(sQDBIInt.Nqp457), 2)
                        rslt.Eme = QDBISignedNumToVar(New String(sQDBIInt.Eme), 2)
                        rslt.StateGross = QDBISignedNumToVar(New String(sQDBIInt.StateGross), 2)
                        rslt.RetAddBack = QDBISignedNumToVar(New String(sQDBIInt.RetAddBack), 2)
                        rslt.DepCare = QDBISignedNumToVar(New String(sQDBIInt.DepCare), 2)
                        rslt.LocalGross1 = QDBISignedNumToVar(New String(sQDBIInt.LocalGross1), 2)
                        rslt.LocalTax1 = QDBISignedNumToVar(New String(sQDBIInt.LocalTax1), 2)
                        rslt.LocalGross2 = QDBISignedNumToVar(New String(sQDBIInt.LocalGross2), 2)
                        rslt.LocalTax2 = QDBISignedNumToVar(New String(sQDBIInt.LocalTax2), 2)
                        ' The local, city and deferred-compensation codes are text and use
                        ' HPStrToVBStr, even though they sit among signed amounts. Each code is
                        ' followed by the amounts that go with it.
                        rslt.LocalCode1 = HPStrToVBStr(New String(sQDBIInt.LocalCode1))
                        rslt.LocalCode2 = HPStrToVBStr(New String(sQDBIInt.LocalCode2))
                        rslt.DcCode = HPStrToVBStr(New String(sQDBIInt.DcCode))
                        ' DcEmpe and DcEmpr are the pair of amounts that follows DcCode. The three
                        ' AddDcCode groups below repeat this code-then-two-amounts pattern for
                        ' slots 1, 2 and 3.
                        rslt.DcEmpe = QDBISignedNumToVar(New String(sQDBIInt.DcEmpe), 2)
                        rslt.DcEmpr = QDBISignedNumToVar(New String(sQDBIInt.DcEmpr), 2)
                        rslt.AddDcCode1 = HPStrToVBStr(New String(sQDBIInt.AddDcCode1))
                        rslt.AddDcEmpe1 = QDBISignedNumToVar(New String(sQDBIInt.AddDcEmpe1), 2)
                        rslt.AddDcEmpr1 = QDBISignedNumToVar(New String(sQDBIInt.AddDcEmpr1), 2)
                        rslt.AddDcCode2 = HPStrToVBStr(New String(sQDBIInt.AddDcCode2))
                        rslt.AddDcEmpe2 = QDBISignedNumToVar(New String(sQDBIInt.AddDcEmpe2), 2)
                        rslt.AddDcEmpr2 = QDBISignedNumToVar(New String(sQDBIInt.AddDcEmpr2), 2)
                        rslt.AddDcCode3 = HPStrToVBStr(New String(sQDBIInt.AddDcCode3))
                        rslt.AddDcEmpe3 = QDBISignedNumToVar(New String(sQDBIInt.AddDcEmpe3), 2)
                        rslt.AddDcEmpr3 = QDBISignedNumToVar(New String(sQDBIInt.AddDcEmpr3), 2)
                        rslt.SickPay = QDBISignedNumToVar(New String(sQDBIInt.SickPay), 2)
                        rslt.Ret1Ts = QDBISignedNumToVar(New String(sQDBIInt.Ret1Ts), 2)
                        rslt.Ret2Ts = QDBISignedNumToVar(New String(sQDBIInt.Ret2Ts), 2)
                        rslt.Ret3Ts = QDBISignedNumToVar(New String(sQDBIInt.Ret3Ts), 2)
                        rslt.Section125 = QDBISignedNumToVar(New String(sQDBIInt.Section125), 2)
                        rslt.OtherNtx = QDBISignedNumToVar(New String(sQDBIInt.OtherNtx), 2)
                        rslt.UncollOasdi = QDBISignedNumToVar(New String(sQDBIInt.UncollOasdi), 2)
                        rslt.UncollMedi = QDBISignedNumToVar(New String(sQDBIInt.UncollMedi), 2)
                        ' CityCode1 and CityCode2 are read before their gross and tax amounts. The
                        ' amounts then go in the order gross 1, tax 1, gross 2, tax 2.
                        rslt.CityCode1 = HPStrToVBStr(New String(sQDBIInt.CityCode1))
                        rslt.CityCode2 = HPStrToVBStr(New String(sQDBIInt.CityCode2))
                        rslt.CityGross1 = QDBISignedNumToVar(New String(sQDBIInt.CityGross1), 2)
                        rslt.CityTax1 = QDBISignedNumToVar(New String(sQDBIInt.CityTax1), 2)
                        rslt.CityGross2 = QDBISignedNumToVar(New String(sQDBIInt.CityGross2), 2)
                        rslt.CityTax2 = QDBISignedNumToVar(New String(sQDBIInt.CityTax2), 2)
                        rslt.FitAddbackGross = QDBISignedNumToVar(New String(sQDBIInt.FitAddbackGross), 2)
                        rslt.EmployerHsa = QDBISignedNumToVar(New String(sQDBIInt.EmployerHsa), 2)
                        rslt.SitAddbackGross = QDBISignedNumToVar(New String(sQDBIInt.SitAddbackGross), 2)
                        rslt.Roth401k = QDBISignedNumToVar(New String(sQDBIInt.Roth401k), 2)
                        rslt.Roth403b = QDBISignedNumToVar(New String(sQDBIInt.Roth403b), 2)
                        rslt.EmployerMsa = QDBISignedNumToVar(New String(sQDBIInt.EmployerMsa), 2)
                        rslt.Seber = QDBISignedNumToVar(New String(sQDBIInt.Seber), 2)
                        rslt.AdoptionBen = QDBISignedNumToVar(New String(sQDBIInt.AdoptionBen), 2)
                        rslt.HireExemWages = QDBISignedNumToVar(New String(sQDBIInt.HireExemWages), 2)
                        rslt.EmployerHealth = QDBISignedNumToVar(New String(sQDBIInt.EmployerHealth), 2)
                        rslt.Roth457b = QDBISignedNumToVar(New String(sQDBIInt.Roth457b), 2)
                        rslt.EmployerHealthAdj = QDBISignedNumToVar(New String(sQDBIInt.EmployerHealthAdj), 2)
                        ' The raw layout names the reserved amounts RfuAmt_1 to RfuAmt_6, but the
                        ' target is a zero-based array. So RfuAmt_1 lands in RfuAmt(0) and
                        ' RfuAmt_6 in RfuAmt(5). A seventh slot would need both a new raw field
                        ' and a new index here.
                        rslt.RfuAmt(0) = QDBISignedNumToVar(New String(sQDBIInt.RfuAmt_1), 2)
                        rslt.RfuAmt(1) = QDBISignedNumToVar(New String(sQDBIInt.RfuAmt_2), 2)
                        rslt.RfuAmt(2) = QDBISignedNumToVar(New String(sQDBIInt.RfuAmt_3), 2)
                        rslt.RfuAmt(3) = QDBISignedNumToVar(New String(sQDBIInt.RfuAmt_4), 2)
                        rslt.RfuAmt(4) = QDBISignedNumToVar(New String(sQDBIInt.RfuAmt_5), 2)
                        rslt.RfuAmt(5) = QDBISignedNumToVar(New String(sQDBIInt.RfuAmt_6), 2)
                        ' Rfu is the last raw field copied in the QDBI branch. After it control
                        ' goes straight to End Select and the Return.
                        rslt.Rfu = HPStrToVBStr(New String(sQDBIInt.Rfu))


                    ' Any format other than QDBI is read with the sHPInt layout. This includes an
                    ' unknown name, so a misspelled format is parsed as HP and is not reported as
                    ' an error.
                    Case Else
                        ' Overwrites the sHPInt member with the split of str. As with sQDBIInt, it
                        ' keeps the raw fields of the last row read this way, and all reads in
                        ' this branch depend on it being set first.
                        sHPInt = sHPInt.FromString(str)
                        ' Here DiNo passes through HPStrToVBStr only, with no DeflateString step.
                        rslt.DiNo = HPStrToVBStr(New String(sHPInt.DiNo))
                        ' Filler exists only in this layout and is narrowed with CInt like Ssn. A
                        ' value above Int32.MaxValue raises OverflowException. QDBI rows leave
                        ' rslt.Filler at its constructor value.
                        rslt.Filler = CInt(HPUnsignedNumToVar(New String(sHPInt.Filler), 0))
                        rslt.Ssn = CInt(HPUnsignedNumToVar(New String(sHPInt.Ssn), 0))
                        rslt.EmpType = HPStrToVBStr(New String(sHPInt.EmpType))
                        rslt.ExtrefNo = CInt(HPUnsignedNumToVar(New String(sHPInt.ExtrefNo), 0))
                        rslt.TaxYear = HPStrToVBStr(New String(sHPInt.TaxYear))
                        ' The change date uses the same HPUnsignedNumToVBDate conversion as the
                        ' QDBI branch.
                        rslt.DateChanged = HPUnsignedNumToVBDate(New String(sHPInt.DateChanged))
                        rslt.LastName = HPStrToVBStr(New String(sHPInt.LastName))
                        rslt.FirstName = HPStrToVBStr(New String(sHPInt.FirstName))
                        rslt.Mi = HPStrToVBStr(New String(sHPInt.Mi))
                        rslt.Suffix = HPStrToVBStr(New String(sHPInt.Suffix))
                        rslt.Street = HPStrToVBStr(New String(sHPInt.Street))
                        rslt.City = HPStrToVBStr(New String(sHPInt.City))
                        rslt.State = HPStrToVBStr(New String(sHPInt.State))
                        rslt.ZipCode = HPStrToVBStr(New String(sHPInt.ZipCode))
                        rslt.ZipDash = HPStrToVBStr(New String(sHPInt.ZipDash))
                        rslt.ZipExt = HPStrToVBStr(New String(sHPInt.ZipExt))
                        rslt.PcNo = HPStrToVBStr(New String(sHPInt.PcNo))
                        rslt.RetSystem = HPStrToVBStr(New String(sHPInt.RetSystem))
                        rslt.PayLoc = HPStrToVBStr(New String(sHPInt.PayLoc))
                        rslt.PayLoc2 = HPStrToVBStr(New String(sHPInt.PayLoc2))
                        rslt.BirthYear = HPStrToVBStr(New String(sHPInt.BirthYear))
                        rslt.ExemSit = HPStrToVBStr(New String(sHPInt.ExemSit))
                        rslt.EmpInfoRfu = HPStrToVBStr(New String(sHPInt.EmpInfoRfu))
                        ' ControlDi is copied as plain text in this layout, unlike the QDBI path.
                        rslt.ControlDi = HPStrToVBStr(New String(sHPInt.ControlDi))
                        rslt.ControlSeq = HPStrToVBStr(New String(sHPInt.ControlSeq))
                        rslt.StateCode = HPStrToVBStr(New String(sHPInt.StateCode))
                        rslt.HandEnteredFlag = HPStrToVBStr(New String(sHPInt.HandEnteredFlag))
                        rslt.RetFlag = HPStrToVBStr(New String(sHPInt.RetFlag))
                        rslt.SsnFlag = HPStrToVBStr(New String(sHPInt.SsnFlag))
                        rslt.W23pSlFlag = HPStrToVBStr(New String(sHPInt.W23pSlFlag))
                        rslt.RetplanFlag = HPStrToVBStr(New String(sHPInt.RetplanFlag))
                        rslt.StatEmployee = HPStrToVBStr(New String(sHPInt.StatEmployee))
                        rslt.RecordSource = HPStrToVBStr(New String(sHPInt.RecordSource))
                        rslt.StateGrossIsValid = HPStrToVBStr(New String(sHPInt.StateGrossIsValid))
                        rslt.SuffixIsValid = HPStrToVBStr(New String(sHPInt.SuffixIsValid))
                        rslt.SuppressW2Print = HPStrToVBStr(New String(sHPInt.SuppressW2Print))
                        rslt.FlagRfu = HPStrToVBStr(New String(sHPInt.FlagRfu))
                        ' This HP branch also reads amounts with QDBISignedNumToVar and 2, so both
                        ' layouts must store signed amounts in the form that helper reads. A
                        ' change to amount decoding in one branch has to be mirrored in the other.
                        rslt.FedGross = QDBISignedNumToVar(New String(sHPInt.FedGross), 2)
                        rslt.FicaGross = QDBISignedNumToVar(New String(sHPInt.FicaGross), 2)
                        rslt.Fica = QDBISignedNumToVar(New String(sHPInt.Fica), 2)
                        rslt.MedicareGross = QDBISignedNumToVar(New String(sHPInt.MedicareGross), 2)
                        rslt.Medicare = QDBISignedNumToVar(New String(sHPInt.Medicare), 2)
                        rslt.Fit = QDBISignedNumToVar(New String(sHPInt.Fit), 2)
                        rslt.Sit = QDBISignedNumToVar(New String(sHPInt.Sit), 2)
                        rslt.Sdi = QDBISignedNumToVar(New String(sHPInt.Sdi), 2)
                        rslt.Eic = QDBISignedNumToVar(New String(sHPInt.Eic), 2)
                        rslt.CarAmount = QDBISignedNumToVar(New String(sHPInt.CarAmount), 2)
                        rslt.FringeOther = QDBISignedNumToVar(New String(sHPInt.FringeOther), 2)
                        rslt.NtxGross = QDBISignedNumToVar(New String(sHPInt.NtxGross), 2)
                        rslt.Gli = QDBISignedNumToVar(New String(sHPInt.Gli), 2)
                        rslt.Sui = QDBISignedNumToVar(New String(sHPInt.Sui), 2)
                        rslt.NqpNon457 = QDBISignedNumToVar(New String(sHPInt.NqpNon457), 2)
                        rslt.Nqp457 = QDBISignedNumToVar(New String(sHPInt.Nqp457), 2)
                        rslt.Eme = QDBISignedNumToVar(New String(sHPInt.Eme), 2)
                        rslt.StateGross = QDBISignedNumToVar(New String(sHPInt.StateGross), 2)
                        rslt.RetAddBack = QDBISignedNumToVar(New String(sHPInt.RetAddBack), 2)
                        rslt.DepCare = QDBISignedNumToVar(New String(sHPInt.DepCare), 2)
                        rslt.LocalGross1 = QDBISignedNumToVar(New String(sHPInt.LocalGross1), 2)
                        rslt.LocalTax1 = QDBISignedNumToVar(New String(sHPInt.LocalTax1), 2)
                        rslt.LocalGross2 = QDBISignedNumToVar(New String(sHPInt.LocalGross2), 2)
                        rslt.LocalTax2 = QDBISignedNumToVar(New String(sHPInt.LocalTax2), 2)
                        ' From here down the code follows the same field order as the QDBI branch.
                        ' This keeps the two branches easy to compare line by line when a field is
                        ' added or moved.
                        rslt.LocalCode1 = HPStrToVBStr(New String(sHPInt.LocalCode1))
                        rslt.LocalCode2 = HPStrToVBStr(New String(sHPInt.LocalCode2))
                        rslt.DcCode = HPStrToVBStr(New String(sHPInt.DcCode))
                        rslt.DcEmpe = QDBISignedNumToVar(New String(sHPInt.DcEmpe), 2)
                        rslt.DcEmpr = QDBISignedNumToVar(New String(sHPInt.DcEmpr), 2)
                        rslt.AddDcCode1 = HPStrToVBStr(New String(sHPInt.AddDcCode1))
                        rslt.AddDcEmpe1 = QDBISignedNumToVar(New String(sHPInt.AddDcEmpe1), 2)
                        rslt.AddDcEmpr1 = QDBISignedNumToVar(New String(sHPInt.AddDcEmpr1), 2)
                        rslt.AddDcCode2 = HPStrToVBStr(New String(sHPInt.AddDcCode2))
                        rslt.AddDcEmpe2 = QDBISignedNumToVar(New String(sHPInt.AddDcEmpe2), 2)
                        rslt.AddDcEmpr2 = QDBISignedNumToVar(New String(sHPInt.AddDcEmpr2), 2)
                        rslt.AddDcCode3 = HPStrToVBStr(New String(sHPInt.AddDcCode3))
                        rslt.AddDcEmpe3 = QDBISignedNumToVar(New String(sHPInt.AddDcEmpe3), 2)
                        rslt.AddDcEmpr3 = QDBISignedNumToVar(New String(sHPInt.AddDcEmpr3), 2)
                        rslt.SickPay = QDBISignedNumToVar(New String(sHPInt.SickPay), 2)
                        rslt.Ret1Ts = QDBISignedNumToVar(New String(sHPInt.Ret1Ts), 2)
                        rslt.Ret2Ts = QDBISignedNumToVar(New String(sHPInt.Ret2Ts), 2)
                        rslt.Ret3Ts = QDBISignedNumToVar(New String(sHPInt.Ret3Ts), 2)
                        rslt.Section125 = QDBISignedNumToVar(New String(sHPInt.Section125), 2)
                        rslt.OtherNtx = QDBISignedNumToVar(New String(sHPInt.OtherNtx), 2)
                        rslt.UncollOasdi = QDBISignedNumToVar(New String(sHPInt.UncollOasdi), 2)
                        rslt.UncollMedi = QDBISignedNumToVar(New String(sHPInt.UncollMedi), 2)
                        rslt.CityCode1 = HPStrToVBStr(New String(sHPInt.CityCode1))
                        rslt.CityCode2 = HPStrToVBStr(New String(sHPInt.CityCode2))
                        rslt.CityGross1 = QDBISignedNumToVar(New String(sHPInt.CityGross1), 2)
                        rslt.CityTax1 = QDBISignedNumToVar(New String(sHPInt.CityTax1), 2)
                        rslt.CityGross2 = QDBISignedNumToVar(New String(sHPInt.CityGross2), 2)
                        rslt.CityTax2 = QDBISignedNumToVar(New String(sHPInt.CityTax2), 2)
                        rslt.FitAddbackGross = QDBISignedNumToVar(New String(sHPInt.FitAddbackGross), 2)
                        rslt.EmployerHsa = QDBISignedNumToVar(New String(sHPInt.EmployerHsa), 2)
                        rslt.SitAddbackGross = QDBISignedNumToVar(New String(sHPInt.SitAddbackGross), 2)
                        rslt.Roth401k = QDBISignedNumToVar(New String(sHPInt.Roth401k), 2)
                        rslt.Roth403b = QDBISignedNumToVar(New String(sHPInt.Roth403b), 2)
                        rslt.EmployerMsa = QDBISignedNumToVar(New String(sHPInt.EmployerMsa), 2)
                        rslt.Seber = QDBISignedNumToVar(New String(sHPInt.Seber), 2)
                        rslt.AdoptionBen = QDBISignedNumToVar(New String(sHPInt.AdoptionBen), 2)
                        rslt.HireExemWages = QDBISignedNumToVar(New String(sHPInt.HireExemWages), 2)
                        rslt.EmployerHealth = QDBISignedNumToVar(New String(sHPInt.EmployerHealth), 2)
                        rslt.Roth457b = QDBISignedNumToVar(New String(sHPInt.Roth457b), 2)
                        rslt.EmployerHealthAdj = QDBISignedNumToVar(New String(sHPInt.EmployerHealthAdj), 2)
                        ' This uses the same one-off index shift as the QDBI branch: RfuAmt_1 to
                        ' RfuAmt_6 go into RfuAmt(0) to RfuAmt(5).
                        rslt.RfuAmt(0) = QDBISignedNumToVar(New String(sHPInt.RfuAmt_1), 2)
                        rslt.RfuAmt(1) = QDBISignedNumToVar(New String(sHPInt.RfuAmt_2), 2)
                        rslt.RfuAmt(2) = QDBISignedNumToVar(New String(sHPInt.RfuAmt_3), 2)
                        rslt.RfuAmt(3) = QDBISignedNumToVar(New String(sHPInt.RfuAmt_4), 2)
                        rslt.RfuAmt(4) = QDBISignedNumToVar(New String(sHPInt.RfuAmt_5), 2)
                        rslt.RfuAmt(5) = QDBISignedNumToVar(New String(sHPInt.RfuAmt_6), 2)
                        ' Rfu is the last raw field copied in this layout.
                        rslt.Rfu = HPStrToVBStr(New String(sHPInt.Rfu))

                End Select
                ' The caller gets the new structure. Fields assigned in neither branch are left as
                ' the constructor set them.
                Return rslt
            Catch ex As Exception
                ' MsgBox is modal, so in an interactive session the rethrow below waits until the
                ' user dismisses the box. The text carries the failing exception's message and
                ' stack trace.
                MsgBox($"Error in Public FromString.  Class>PERPAY and structure>W2REC12.  message>{ex.Message.ToString}<stacktrace>{ex.StackTrace.ToString}")
                ' Callers always see an ApplicationException whatever the underlying failure was,
                ' such as an overflow, a bad date or a short row. The original exception's message
                ' and stack trace survive only as text inside this message.
                Throw New ApplicationException($"Error in Public FromString.  Class>PERPAY and structure>W2REC12.  message>{ex.Message.ToString}<stacktrace>{ex.StackTrace.ToString}")
            End Try

        End Function


#End Region

    End Structure
#End Region

End Class
