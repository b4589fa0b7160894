' Parses one fixed-format text record into a new W2REC11 value, choosing between two intermediate
' layouts by the DataFormatString argument. The raw string is first split by the FromString of the
' matching intermediate member: sQDBIInt for "QDBI", sHPInt for anything else. Each intermediate
' field is then converted by a QSSHPNET helper into the typed field of the returned record: text
' through HPStrToVBStr, whole numbers through HPUnsignedNumToVar with CInt, the change date
' through HPUnsignedNumToVBDate, and money fields through QDBISignedNumToVar with CDbl. The two
' branches differ only in how DiNo and ControlDi are read and in the Filler field, which only the
' HP branch sets. Any failure is shown in a message box and then thrown again as an
' ApplicationException. Option Strict Off lets the file use late binding and implicit narrowing
' conversions.
Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetShared

Partial Public Class PERPAY


#Region " nested types "

    Partial Public Structure W2REC11 : Implements TELTANORNetBase.IMasterfileRetriever

#Region "Public methods "
        ''' <summary>
        ''' Builds and returns a fresh record rather than filling Me, and passes str unchanged to
        ''' the chosen intermediate FromString, which does all the splitting. Nothing here checks
        ''' the length or content of str before that call.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As W2REC11

            ' Every statement, from the intermediate parse through each field conversion, sits
            ' inside this Try. The first field that fails to convert ends the parse, so no partly
            ' filled record is ever returned.
            Try

                ' rv starts from the constructor that takes Nothing, and any field a branch
                ' doesn't assign keeps what that constructor set. For example, the QDBI branch
                ' never assigns Filler. The RfuAmt assignments further down also depend on this
                ' constructor having given rv an array with at least seven elements; otherwise
                ' they throw and end up in the Catch.
                Dim rv As W2REC11 = New W2REC11(Nothing)
                ' The format name is uppercased and trimmed before matching, so " qdbi " and
                ' "Qdbi" both pick the QDBI branch. Every other value, with no error for unknown
                ' names, is read as the HP layout.
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        ' The split result is stored in this instance's own sQDBIInt field, not in
                        ' rv, so calling FromString also changes the receiver. Every read in this
                        ' branch uses that field and must come after this assignment.
                        sQDBIInt = Me.sQDBIInt.FromString(str)
                        ' In the QDBI layout, DiNo goes through DeflateString to the 2 digits kept
                        ' in DiNo, with the "0" pad. The HP layout reads DiNo as plain text,
                        ' so the same field is decoded differently depending on DataFormatString.
                        rv.DiNo = QSSHPNET.DeflateString(CStr(sQDBIInt.DiNo), 2, "0", True)
                        ' Whole-number fields pass 0 as the second argument to HPUnsignedNumToVar,
                        ' then go through CInt. CInt rounds a fractional value to the nearest
                        ' integer (ties to even) and raises an overflow for anything above
                        ' 2,147,483,647, which the Catch then reports.
                        rv.Ssn = CInt(QSSHPNET.HPUnsignedNumToVar(CStr(sQDBIInt.Ssn), 0))
                        rv.EmpType = QSSHPNET.HPStrToVBStr(CStr(sQDBIInt.EmpType))
                        rv.ExtrefNo = CInt(QSSHPNET.HPUnsignedNumToVar(CStr(sQDBIInt.ExtrefNo), 0))
                        rv.TaxYear = QSSHPNET.HPStrToVBStr(CStr(sQDBIInt.TaxYear))
                        ' DateChanged is the only field converted to a date, and both branches use
                        ' the same HPUnsignedNumToVBDate call.
                        rv.DateChanged = QSSHPNET.HPUnsignedNumToVBDate(CStr(sQDBIInt.DateChanged))
                        ' The text fields from here on pass through HPStrToVBStr exactly as in the
                        ' HP branch. The two branches list the same fields in the same order, so
                        ' they can be compared line by line when one is edited.
                        rv.LastName = QSSHPNET.HPStrToVBStr(CStr(sQDBIInt.LastName))
                        rv.FirstName = QSSHPNET.HPStrToVBStr(CStr(sQDBIInt.FirstName))
                        rv.Mi = QSSHPNET.HPStrToVBStr(CStr(sQDBIInt.Mi))
                        rv.Suffix = QSSHPNET.HPStrToVBStr(CStr(sQDBIInt.Suffix))
                        rv.Street = QSSHPNET.HPStrToVBStr(CStr(sQDBIInt.Street))
                        rv.City = QSSHPNET.HPStrToVBStr(CStr(sQDBIInt.City))
                        rv.State = QSSHPNET.HPStrToVBStr(CStr(sQDBIInt.State))
                        rv.ZipCode = QSSHPNET.HPStrToVBStr(CStr(sQDBIInt.ZipCode))
                        rv.ZipDash = QSSHPNET.HPStrToVBStr(CStr(sQDBIInt.ZipDash))
                        rv.ZipExt = QSSHPNET.HPStrToVBStr(CStr(sQDBIInt.ZipExt))
                        rv.PcNo = QSSHPNET.HPStrToVBStr(CStr(sQDBIInt.PcNo))
                        rv.RetSystem = QSSHPNET.HPStrToVBStr(CStr(sQDBIInt.RetSystem))
                        rv.PayLoc = QSSHPNET.HPStrToVBStr(CStr(sQDBIInt.PayLoc))
                        rv.PayLoc2 = QSSHPNET.HPStrToVBStr(CStr(sQDBIInt.PayLoc2))
                        rv.BirthYear = QSSHPNET.HPStrToVBStr(CStr(sQDBIInt.BirthYear))
                        rv.ExemSit = QSSHPNET.HPStrToVBStr(CStr(sQDBIInt.ExemSit))
                        rv.EmpInfoRfu = QSSHPNET.HPStrToVBStr(CStr(sQDBIInt.EmpInfoRfu))
                        ' ControlDi gets the same DeflateString treatment as DiNo in this layout,
                        ' while the HP branch reads it as plain text.
                        rv.ControlDi = QSSHPNET.DeflateString(CStr(sQDBIInt.ControlDi), 2, "0", True)
                        rv.ControlSeq = QSSHPNET.HPStrToVBStr(CStr(sQDBIInt.ControlSeq))
                        rv.StateCode = QSSHPNET.HPStrToVBStr(CStr(sQDBIInt.StateCode))
                        rv.HandEnteredFlag = QSSHPNET.HPStrToVBStr(CStr(sQDBIInt.HandEnteredFlag))
                        rv.RetFlag = QSSHPNET.HPStrToVBStr(CStr(sQDBIInt.RetFlag))
                        rv.SsnFlag = QSSHPNET.HPStrToVBStr(CStr(sQDBIInt.SsnFlag))
                        rv.W23pSlFlag = QSSHPNET.HPStrToVBStr(CStr(sQDBIInt.W23pSlFlag))
                        rv.RetplanFlag = QSSHPNET.HPStrToVBStr(CStr(sQDBIInt.RetplanFlag))
                        rv.StatEmployee = QSSHPNET.HPStrToVBStr(CStr(sQDBIInt.StatEmployee))
                        rv.RecordSource = QSSHPNET.HPStrToVBStr(CStr(sQDBIInt.RecordSource))
                        rv.StateGrossIsValid = QSSHPNET.HPStrToVBStr(CStr(sQDBIInt.StateGrossIsValid))
                        rv.SuffixIsValid = QSSHPNET.HPStrToVBStr(CStr(sQDBIInt.SuffixIsValid))
                        rv.FlagRfu = QSSHPNET.HPStrToVBStr(CStr(sQDBIInt.FlagRfu))
                        ' Every amount in both branches goes through QDBISignedNumToVar with 2 as
                        ' its second argument and then CDbl, so amounts are held as Double. The HP
                        ' branch uses this same QDBI-named helper, so a money field decodes
                        ' identically whichever layout is chosen.
                        rv.FedGross = CDbl(QSSHPNET.QDBISignedNumToVar(CStr(sQDBIInt.FedGross), 2))
                        rv.FicaGross = CDbl(QSSHPNET.QDBISignedNumToVar(CStr(sQDBIInt.FicaGross), 2))
                        rv.Fica = CDbl(QSSHPNET.QDBISignedNumToVar(CStr(sQDBIInt.Fica), 2))
                        rv.MedicareGross = CDbl(QSSHPNET.QDBISignedNumToVar(CStr(sQDBIInt.MedicareGross), 2))
                        rv.Medicare = CDbl(QSSHPNET.QDBISignedNumToVar(CStr(sQDBIInt.Medicare), 2))
                        rv.Fit = CDbl(QSSHPNET.QDBISignedNumToVar(CStr(sQDBIInt.Fit), 2))
                        rv.Sit = CDbl(QSSHPNET.QDBISignedNumToVar(CStr(sQDBIInt.Sit), 2))
                        rv.Sdi = CDbl(QSSHPNET.QDBISignedNumToVar(CStr(sQDBIInt.Sdi), 2))
                        rv.Eic = CDbl(QSSHPNET.QDBISignedNumToVar(CStr(sQDBIInt.Eic), 2))
                        rv.CarAmount = CDbl(QSSHPNET.QDBISignedNumToVar(CStr(sQDBIInt.CarAmount), 2))
                        rv.FringeOther = CDbl(QSSHPNET.QDBISignedNumToVar(CStr(sQDBIInt.FringeOther), 2))
                        rv.NtxGross = CDbl(QSSHPNET.QDBISignedNumToVar(CStr(sQDBIInt.NtxGross), 2))
                        rv.Gli = CDbl(QSSHPNET.QDBISignedNumToVar(CStr(sQDBIInt.Gli), 2))
                        rv.Sui = CDbl(QSSHPNET.QDBISignedNumToVar(CStr(sQDBIInt.Sui), 2))
                        rv.NqpNon457 = CDbl(QSSHPNET.QDBISignedNumToVar(CStr(sQDBIInt.NqpNon457), 2))
                        rv.Nqp457 = CDbl(QSSHPNET.QDBISignedNumToVar(CStr(sQDBIInt.Nqp457), 2))
                        rv.Eme = CDbl(QSSHPNET.QDBISignedNumToVar(CStr(sQDBIInt.Eme), 2))
                        rv.StateGross = CDbl(QSSHPNET.QDBISignedNumToVar(CStr(sQDBIInt.StateGross), 2))
                        rv.RetAddBack = CDbl(QSSHPNET.QDBISignedNumToVar(CStr(sQDBIInt.RetAddBack), 2))
                        rv.DepCare = CDbl(QSSHPNET.QDBISignedNumToVar(CStr(sQDBIInt.DepCare), 2))
                        rv.LocalGross1 = CDbl(QSSHPNET.QDBISignedNumToVar(CStr(sQDBIInt.LocalGross1), 2))
                        rv.LocalTax1 = CDbl(QSSHPNET.QDBISignedNumToVar(CStr(sQDBIInt.LocalTax1), 2))
                        rv.LocalGross2 = CDbl(QSSHPNET.QDBISignedNumToVar(CStr(sQDBIInt.LocalGross2), 2))
                        rv.LocalTax2 = CDbl(QSSHPNET.QDBISignedNumToVar(CStr(sQDBIInt.LocalTax2), 2))
                        ' The code fields mixed in among the amounts (LocalCode, DcCode,
                        ' AddDcCode, CityCode) use the text converter. Only the amount fields pass
                        ' through CDbl.
                        rv.LocalCode1 = QSSHPNET.HPStrToVBStr(CStr(sQDBIInt.LocalCode1))
                        rv.LocalCode2 = QSSHPNET.HPStrToVBStr(CStr(sQDBIInt.LocalCode2))
                        rv.DcCode = QSSHPNET.HPStrToVBStr(CStr(sQDBIInt.DcCode))
                        rv.DcEmpe = CDbl(QSSHPNET.QDBISignedNumToVar(CStr(sQDBIInt.DcEmpe), 2))
                        rv.DcEmpr = CDbl(QSSHPNET.QDBISignedNumToVar(CStr(sQDBIInt.DcEmpr), 2))
                        rv.AddDcCode1 = QSSHPNET.HPStrToVBStr(CStr(sQDBIInt.AddDcCode1))
                        rv.AddDcEmpe1 = CDbl(QSSHPNET.QDBISignedNumToVar(CStr(sQDBIInt.AddDcEmpe1), 2))
                        rv.AddDcEmpr1 = CDbl(QSSHPNET.QDBISignedNumToVar(CStr(sQDBIInt.AddDcEmpr1), 2))
                        rv.AddDcCode2 = QSSHPNET.HPStrToVBStr(CStr(sQDBIInt.AddDcCode2))
                        rv.AddDcEmpe2 = CDbl(QSSHPNET.QDBISignedNumToVar(CStr(sQDBIInt.AddDcEmpe2), 2))
                        rv.AddDcEmpr2 = CDbl(QSSHPNET.QDBISignedNumToVar(CStr(sQDBIInt.AddDcEmpr2), 2))
                        rv.AddDcCode3 = QSSHPNET.HPStrToVBStr(CStr(sQDBIInt.AddDcCode3))
                        rv.AddDcEmpe3 = CDbl(QSSHPNET.QDBISignedNumToVar(CStr(sQDBIInt.AddDcEmpe3), 2))
                        rv.AddDcEmpr3 = CDbl(QSSHPNET.QDBISignedNumToVar(CStr(sQDBIInt.AddDcEmpr3), 2))
                        rv.SickPay = CDbl(QSSHPNET.QDBISignedNumToVar(CStr(sQDBIInt.SickPay), 2))
                        rv.Ret1Ts = CDbl(QSSHPNET.QDBISignedNumToVar(CStr(sQDBIInt.Ret1Ts), 2))
                        rv.Ret2Ts = CDbl(QSSHPNET.QDBISignedNumToVar(CStr(sQDBIInt.Ret2Ts), 2))
                        rv.Ret3Ts = CDbl(QSSHPNET.QDBISignedNumToVar(CStr(sQDBIInt.Ret3Ts), 2))
                        rv.Section125 = CDbl(QSSHPNET.QDBISignedNumToVar(CStr(sQDBIInt.Section125), 2))
                        rv.OtherNtx = CDbl(QSSHPNET.QDBISignedNumToVar(CStr(sQDBIInt.OtherNtx), 2))
                        rv.UncollOasdi = CDbl(QSSHPNET.QDBISignedNumToVar(CStr(sQDBIInt.UncollOasdi), 2))
                        rv.UncollMedi = CDbl(QSSHPNET.QDBISignedNumToVar(CStr(sQDBIInt.UncollMedi), 2))
                        rv.CityCode1 = QSSHPNET.HPStrToVBStr(CStr(sQDBIInt.CityCode1))
                        rv.CityCode2 = QSSHPNET.HPStrToVBStr(CStr(sQDBIInt.CityCode2))
                        rv.CityGross1 = CDbl(QSSHPNET.QDBISignedNumToVar(CStr(sQDBIInt.CityGross1), 2))
                        rv.CityTax1 = CDbl(QSSHPNET.QDBISignedNumToVar(CStr(sQDBIInt.CityTax1), 2))
                        rv.CityGross2 = CDbl(QSSHPNET.QDBISignedNumToVar(CStr(sQDBIInt.CityGross2), 2))
                        rv.CityTax2 = CDbl(QSSHPNET.QDBISignedNumToVar(CStr(sQDBIInt.CityTax2), 2))
                        rv.FitAddbackGross = CDbl(QSSHPNET.QDBISignedNumToVar(CStr(sQDBIInt.FitAddbackGross), 2))
                        rv.EmployerHsa = CDbl(QSSHPNET.QDBISignedNumToVar(CStr(sQDBIInt.EmployerHsa), 2))
                        rv.SitAddbackGross = CDbl(QSSHPNET.QDBISignedNumToVar(CStr(sQDBIInt.SitAddbackGross), 2))
                        rv.Roth401k = CDbl(QSSHPNET.QDBISignedNumToVar(CStr(sQDBIInt.Roth401k), 2))
                        rv.Roth403b = CDbl(QSSHPNET.QDBISignedNumToVar(CStr(sQDBIInt.Roth403b), 2))
                        rv.EmployerMsa = CDbl(QSSHPNET.QDBISignedNumToVar(CStr(sQDBIInt.EmployerMsa), 2))
                        rv.Seber = CDbl(QSSHPNET.QDBISignedNumToVar(CStr(sQDBIInt.Seber), 2))
                        rv.AdoptionBen = CDbl(QSSHPNET.QDBISignedNumToVar(CStr(sQDBIInt.AdoptionBen), 2))
                        rv.HireExemWages = CDbl(QSSHPNET.QDBISignedNumToVar(CStr(sQDBIInt.HireExemWages), 2))
                        rv.EmployerHealth = CDbl(QSSHPNET.QDBISignedNumToVar(CStr(sQDBIInt.EmployerHealth), 2))
                        rv.Roth457b = CDbl(QSSHPNET.QDBISignedNumToVar(CStr(sQDBIInt.Roth457b), 2))
                        ' The intermediate fields RfuAmt_1 through RfuAmt_7 map to rv.RfuAmt
                        ' indexes 0 through 6, one less than the suffix; for example, RfuAmt_4
                        ' lands in RfuAmt(3).
                        rv.RfuAmt(0) = CDbl(QSSHPNET.QDBISignedNumToVar(CStr(sQDBIInt.RfuAmt_1), 2))
                        rv.RfuAmt(1) = CDbl(QSSHPNET.QDBISignedNumToVar(CStr(sQDBIInt.RfuAmt_2), 2))
                        rv.RfuAmt(2) = CDbl(QSSHPNET.QDBISignedNumToVar(CStr(sQDBIInt.RfuAmt_3), 2))
                        rv.RfuAmt(3) = CDbl(QSSHPNET.QDBISignedNumToVar(CStr(sQDBIInt.RfuAmt_4), 2))
                        rv.RfuAmt(4) = CDbl(QSSHPNET.QDBISignedNumToVar(CStr(sQDBIInt.RfuAmt_5), 2))
                        rv.RfuAmt(5) = CDbl(QSSHPNET.QDBISignedNumToVar(CStr(sQDBIInt.RfuAmt_6), 2))
                        rv.RfuAmt(6) = CDbl(QSSHPNET.QDBISignedNumToVar(CStr(sQDBIInt.RfuAmt_7), 2))
                        ' Rfu is the last field read in this layout, taken as text; this branch
                        ' makes one assignment fewer than the HP branch because it has no Filler.
                        rv.Rfu = QSSHPNET.HPStrToVBStr(CStr(sQDBIInt.Rfu))
                    ' Case Else covers every DataFormatString other than QDBI, so a misspelled
                    ' format name parses the string as the HP layout without any warning.
                    Case Else
                        ' This branch fills the instance's sHPInt field and leaves sQDBIInt as it
                        ' was. After a call, only the intermediate field for the chosen layout
                        ' reflects str.
                        sHPInt = Me.sHPInt.FromString(str)
                        ' Unlike the QDBI branch, DiNo here is read as plain text with no padding
                        ' step.
                        rv.DiNo = QSSHPNET.HPStrToVBStr(CStr(sHPInt.DiNo))
                        ' Filler is assigned only in this layout, through the same unsigned-number
                        ' and CInt path as Ssn and ExtrefNo, so the same overflow limit applies.
                        rv.Filler = CInt(QSSHPNET.HPUnsignedNumToVar(CStr(sHPInt.Filler), 0))
                        rv.Ssn = CInt(QSSHPNET.HPUnsignedNumToVar(CStr(sHPInt.Ssn), 0))
                        rv.EmpType = QSSHPNET.HPStrToVBStr(CStr(sHPInt.EmpType))
                        rv.ExtrefNo = CInt(QSSHPNET.HPUnsignedNumToVar(CStr(sHPInt.ExtrefNo), 0))
                        rv.TaxYear = QSSHPNET.HPStrToVBStr(CStr(sHPInt.TaxYear))
                        ' The date conversion matches the QDBI branch exactly.
                        rv.DateChanged = QSSHPNET.HPUnsignedNumToVBDate(CStr(sHPInt.DateChanged))
                        rv.LastName = QSSHPNET.HPStrToVBStr(CStr(sHPInt.LastName))
                        rv.FirstName = QSSHPNET.HPStrToVBStr(CStr(sHPInt.FirstName))
                        rv.Mi = QSSHPNET.HPStrToVBStr(CStr(sHPInt.Mi))
                        rv.Suffix = QSSHPNET.HPStrToVBStr(CStr(sHPInt.Suffix))
                        rv.Street = QSSHPNET.HPStrToVBStr(CStr(sHPInt.Street))
                        rv.City = QSSHPNET.HPStrToVBStr(CStr(sHPInt.City))
                        rv.State = QSSHPNET.HPStrToVBStr(CStr(sHPInt.State))
                        rv.ZipCode = QSSHPNET.HPStrToVBStr(CStr(sHPInt.ZipCode))
                        rv.ZipDash = QSSHPNET.HPStrToVBStr(CStr(sHPInt.ZipDash))
                        rv.ZipExt = QSSHPNET.HPStrToVBStr(CStr(sHPInt.ZipExt))
                        rv.PcNo = QSSHPNET.HPStrToVBStr(CStr(sHPInt.PcNo))
                        rv.RetSystem = QSSHPNET.HPStrToVBStr(CStr(sHPInt.RetSystem))
                        rv.PayLoc = QSSHPNET.HPStrToVBStr(CStr(sHPInt.PayLoc))
                        rv.PayLoc2 = QSSHPNET.HPStrToVBStr(CStr(sHPInt.PayLoc2))
                        rv.BirthYear = QSSHPNET.HPStrToVBStr(CStr(sHPInt.BirthYear))
                        rv.ExemSit = QSSHPNET.HPStrToVBStr(CStr(sHPInt.ExemSit))
                        rv.EmpInfoRfu = QSSHPNET.HPStrToVBStr(CStr(sHPInt.EmpInfoRfu))
                        ' ControlDi, like DiNo, is taken as plain text here rather than through
                        ' DeflateString.
                        rv.ControlDi = QSSHPNET.HPStrToVBStr(CStr(sHPInt.ControlDi))
                        rv.ControlSeq = QSSHPNET.HPStrToVBStr(CStr(sHPInt.ControlSeq))
                        rv.StateCode = QSSHPNET.HPStrToVBStr(CStr(sHPInt.StateCode))
                        rv.HandEnteredFlag = QSSHPNET.HPStrToVBStr(CStr(sHPInt.HandEnteredFlag))
                        rv.RetFlag = QSSHPNET.HPStrToVBStr(CStr(sHPInt.RetFlag))
                        rv.SsnFlag = QSSHPNET.HPStrToVBStr(CStr(sHPInt.SsnFlag))
                        rv.W23pSlFlag = QSSHPNET.HPStrToVBStr(CStr(sHPInt.W23pSlFlag))
                        rv.RetplanFlag = QSSHPNET.HPStrToVBStr(CStr(sHPInt.RetplanFlag))
                        rv.StatEmployee = QSSHPNET.HPStrToVBStr(CStr(sHPInt.StatEmployee))
                        rv.RecordSource = QSSHPNET.HPStrToVBStr(CStr(sHPInt.RecordSource))
                        rv.StateGrossIsValid = QSSHPNET.HPStrToVBStr(CStr(sHPInt.StateGrossIsValid))
                        rv.SuffixIsValid = QSSHPNET.HPStrToVBStr(CStr(sHPInt.SuffixIsValid))
                        rv.FlagRfu = QSSHPNET.HPStrToVBStr(CStr(sHPInt.FlagRfu))
                        ' From here on, the money fields use exactly the same helper, argument and
                        ' CDbl conversion as in the QDBI branch.
                        rv.FedGross = CDbl(QSSHPNET.QDBISignedNumToVar(CStr(sHPInt.FedGross), 2))
                        rv.FicaGross = CDbl(QSSHPNET.QDBISignedNumToVar(CStr(sHPInt.FicaGross), 2))
                        rv.Fica = CDbl(QSSHPNET.QDBISignedNumToVar(CStr(sHPInt.Fica), 2))
                        rv.MedicareGross = CDbl(QSSHPNET.QDBISignedNumToVar(CStr(sHPInt.MedicareGross), 2))
                        rv.Medicare = CDbl(QSSHPNET.QDBISignedNumToVar(CStr(sHPInt.Medicare), 2))
                        rv.Fit = CDbl(QSSHPNET.QDBISignedNumToVar(CStr(sHPInt.Fit), 2))
                        rv.Sit = CDbl(QSSHPNET.QDBISignedNumToVar(CStr(sHPInt.Sit), 2))
                        rv.Sdi = CDbl(QSSHPNET.QDBISignedNumToVar(CStr(sHPInt.Sdi), 2))
                        rv.Eic = CDbl(QSSHPNET.QDBISignedNumToVar(CStr(sHPInt.Eic), 2))
                        rv.CarAmount = CDbl(QSSHPNET.QDBISignedNumToVar(CStr(sHPInt.CarAmount), 2))
                        rv.FringeOther = CDbl(QSSHPNET.QDBISignedNumToVar(CStr(sHPInt.FringeOther), 2))
                        rv.NtxGross = CDbl(QSSHPNET.QDBISignedNumToVar(CStr(sHPInt.NtxGross), 2))
                        rv.Gli = CDbl(QSSHPNET.QDBISignedNumToVar(CStr(sHPInt.Gli), 2))
                        rv.Sui = CDbl(QSSHPNET.QDBISignedNumToVar(CStr(sHPInt.Sui), 2))
                        rv.NqpNon457 = CDbl(QSSHPNET.QDBISignedNumToVar(CStr(sHPInt.NqpNon457), 2))
                        rv.Nqp457 = CDbl(QSSHPNET.QDBISignedNumToVar(CStr(sHPInt.Nqp457), 2))
                        rv.Eme = CDbl(QSSHPNET.QDBISignedNumToVar(CStr(sHPInt.Eme), 2))
                        rv.StateGross = CDbl(QSSHPNET.QDBISignedNumToVar(CStr(sHPInt.StateGross), 2))
                        rv.RetAddBack = CDbl(QSSHPNET.QDBISignedNumToVar(CStr(sHPInt.RetAddBack), 2))
                        rv.DepCare = CDbl(QSSHPNET.QDBISignedNumToVar(CStr(sHPInt.DepCare), 2))
                        rv.LocalGross1 = CDbl(QSSHPNET.QDBISignedNumToVar(CStr(sHPInt.LocalGross1), 2))
                        rv.LocalTax1 = CDbl(QSSHPNET.QDBISignedNumToVar(CStr(sHPInt.LocalTax1), 2))
                        rv.LocalGross2 = CDbl(QSSHPNET.QDBISignedNumToVar(CStr(sHPInt.LocalGross2), 2))
                        rv.LocalTax2 = CDbl(QSSHPNET.QDBISignedNumToVar(CStr(sHPInt.LocalTax2), 2))
                        rv.LocalCode1 = QSSHPNET.HPStrToVBStr(CStr(sHPInt.LocalCode1))
                        rv.LocalCode2 = QSSHPNET.HPStrToVBStr(CStr(sHPInt.LocalCode2))
                        rv.DcCode = QSSHPNET.HPStrToVBStr(CStr(sHPInt.DcCode))
                        rv.DcEmpe = CDbl(QSSHPNET.QDBISignedNumToVar(CStr(sHPInt.DcEmpe), 2))
                        rv.DcEmpr = CDbl(QSSHPNET.QDBISignedNumToVar(CStr(sHPInt.DcEmpr), 2))
                        rv.AddDcCode1 = QSSHPNET.HPStrToVBStr(CStr(sHPInt.AddDcCode1))
                        rv.AddDcEmpe1 = CDbl(QSSHPNET.QDBISignedNumToVar(CStr(sHPInt.AddDcEmpe1), 2))
                        rv.AddDcEmpr1 = CDbl(QSSHPNET.QDBISignedNumToVar(CStr(sHPInt.AddDcEmpr1), 2))
                        rv.AddDcCode2 = QSSHPNET.HPStrToVBStr(CStr(sHPInt.AddDcCode2))
                        rv.AddDcEmpe2 = CDbl(QSSHPNET.QDBISignedNumToVar(CStr(sHPInt.AddDcEmpe2), 2))
                        rv.AddDcEmpr2 = CDbl(QSSHPNET.QDBISignedNumToVar(CStr(sHPInt.AddDcEmpr2), 2))
                        rv.AddDcCode3 = QSSHPNET.HPStrToVBStr(CStr(sHPInt.AddDcCode3))
                        rv.AddDcEmpe3 = CDbl(QSSHPNET.QDBISignedNumToVar(CStr(sHPInt.AddDcEmpe3), 2))
                        rv.AddDcEmpr3 = CDbl(QSSHPNET.QDBISignedNumToVar(CStr(sHPInt.AddDcEmpr3), 2))
                        rv.SickPay = CDbl(QSSHPNET.QDBISignedNumToVar(CStr(sHPInt.SickPay), 2))
                        rv.Ret1Ts = CDbl(QSSHPNET.QDBISignedNumToVar(CStr(sHPInt.Ret1Ts), 2))
                        rv.Ret2Ts = CDbl(QSSHPNET.QDBISignedNumToVar(CStr(sHPInt.Ret2Ts), 2))
                        rv.Ret3Ts = CDbl(QSSHPNET.QDBISignedNumToVar(CStr(sHPInt.Ret3Ts), 2))
                        rv.Section125 = CDbl(QSSHPNET.QDBISignedNumToVar(CStr(sHPInt.Section125), 2))
                        rv.OtherNtx = CDbl(QSSHPNET.QDBISignedNumToVar(CStr(sHPInt.OtherNtx), 2))
                        rv.UncollOasdi = CDbl(QSSHPNET.QDBISignedNumToVar(CStr(sHPInt.UncollOasdi), 2))
                        rv.UncollMedi = CDbl(QSSHPNET.QDBISignedNumToVar(CStr(sHPInt.UncollMedi), 2))
                        rv.CityCode1 = QSSHPNET.HPStrToVBStr(CStr(sHPInt.CityCode1))
                        rv.CityCode2 = QSSHPNET.HPStrToVBStr(CStr(sHPInt.CityCode2))
                        rv.CityGross1 = CDbl(QSSHPNET.QDBISignedNumToVar(CStr(sHPInt.CityGross1), 2))
                        rv.CityTax1 = CDbl(QSSHPNET.QDBISignedNumToVar(CStr(sHPInt.CityTax1), 2))
                        rv.CityGross2 = CDbl(QSSHPNET.QDBISignedNumToVar(CStr(sHPInt.CityGross2), 2))
                        rv.CityTax2 = CDbl(QSSHPNET.QDBISignedNumToVar(CStr(sHPInt.CityTax2), 2))
                        rv.FitAddbackGross = CDbl(QSSHPNET.QDBISignedNumToVar(CStr(sHPInt.FitAddbackGross), 2))
                        rv.EmployerHsa = CDbl(QSSHPNET.QDBISignedNumToVar(CStr(sHPInt.EmployerHsa), 2))
                        rv.SitAddbackGross = CDbl(QSSHPNET.QDBISignedNumToVar(CStr(sHPInt.SitAddbackGross), 2))
                        rv.Roth401k = CDbl(QSSHPNET.QDBISignedNumToVar(CStr(sHPInt.Roth401k), 2))
                        rv.Roth403b = CDbl(QSSHPNET.QDBISignedNumToVar(CStr(sHPInt.Roth403b), 2))
                        rv.EmployerMsa = CDbl(QSSHPNET.QDBISignedNumToVar(CStr(sHPInt.EmployerMsa), 2))
                        rv.Seber = CDbl(QSSHPNET.QDBISignedNumToVar(CStr(sHPInt.Seber), 2))
                        rv.AdoptionBen = CDbl(QSSHPNET.QDBISignedNumToVar(CStr(sHPInt.AdoptionBen), 2))
                        rv.HireExemWages = CDbl(QSSHPNET.QDBISignedNumToVar(CStr(sHPInt.HireExemWages), 2))
                        rv.EmployerHealth = CDbl(QSSHPNET.QDBISignedNumToVar(CStr(sHPInt.EmployerHealth), 2))
                        rv.Roth457b = CDbl(QSSHPNET.QDBISignedNumToVar(CStr(sHPInt.Roth457b), 2))
                        ' Same index mapping as the QDBI branch: the intermediate suffix 1 to 7
                        ' becomes array index 0 to 6.
                        rv.RfuAmt(0) = CDbl(QSSHPNET.QDBISignedNumToVar(CStr(sHPInt.RfuAmt_1), 2))
                        rv.RfuAmt(1) = CDbl(QSSHPNET.QDBISignedNumToVar(CStr(sHPInt.RfuAmt_2), 2))
                        rv.RfuAmt(2) = CDbl(QSSHPNET.QDBISignedNumToVar(CStr(sHPInt.RfuAmt_3), 2))
                        rv.RfuAmt(3) = CDbl(QSSHPNET.QDBISignedNumToVar(CStr(sHPInt.RfuAmt_4), 2))
                        rv.RfuAmt(4) = CDbl(QSSHPNET.QDBISignedNumToVar(CStr(sHPInt.RfuAmt_5), 2))
                        rv.RfuAmt(5) = CDbl(QSSHPNET.QDBISignedNumToVar(CStr(sHPInt.RfuAmt_6), 2))
                        rv.RfuAmt(6) = CDbl(QSSHPNET.QDBISignedNumToVar(CStr(sHPInt.RfuAmt_7), 2))
                        ' Rfu closes the HP layout, which makes one assignment more than the QDBI
                        ' branch because of Filler.
                        rv.Rfu = QSSHPNET.HPStrToVBStr(CStr(sHPInt.Rfu))
                End Select
                ' Because W2REC11 is a structure, the caller receives its own copy of rv; the
                ' receiver keeps only the intermediate field parsed on the way.
                Return rv
            Catch ex As Exception
                ' The message box shows the original message and stack trace, and waits for the
                ' user to dismiss it before the exception is raised. Callers therefore block on
                ' this line whenever a record fails to parse.
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>W2REC11.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                ' The ApplicationException carries the original message and stack trace only as
                ' text in its own message. The original exception is not attached as
                ' InnerException, so callers cannot catch by the original exception type.
                Dim ae As New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>W2REC11.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                ' Throwing ae here starts its stack trace at this line; the original trace
                ' survives only inside the message text.
                Throw ae
            End Try

        End Function   ' public function fromstring
#End Region ' public methods

    End Structure


#End Region ' nested objects

End Class
