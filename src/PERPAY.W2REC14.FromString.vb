' Converts one fixed-layout record string into a filled W2REC14 value, choosing between two source
' layouts by a format name. The string is first split by the FromString of an intermediate layout,
' held in sQDBIInt for the QDBI format or in sHPInt for any other. Each field read from that
' layout is turned into a String and passed through a QSSHPNET converter suited to its kind: text,
' unsigned identifier, signed amount or date. Both branches fill the same fields in the same
' order, except that DiNo is converted differently and only the HP branch sets Filler. Any failure
' is shown in a message box and rethrown as an ApplicationException.
Imports LorroZo.TELTANORNetBase
Partial Public Class PERPAY
    Partial Public Structure W2REC14
        Implements IMasterfileRetriever
        ''' <summary>
        ''' The caller supplies the raw record text and a format name, and gets back a new W2REC14.
        ''' Result is built from scratch, so the instance the call is made on only matters through
        ''' sQDBIInt or sHPInt. The method overwrites one of these as a working buffer before
        ''' reading from it. Calls that share those members can therefore replace each other's
        ''' parsed layout partway through a conversion. The value of the last parsed record stays in
        ''' that member after the call returns.
        ''' </summary>
        Public Function FromString(ByVal str As String, DataFormatString As String) As W2REC14
            ' Everything that can fail sits inside this block, so any exception goes through the
            ' same report-and-rethrow path below. This includes a bad format string, a layout
            ' parse failure or a field that a converter rejects.
            Try
                ' Result starts from the structure's own constructor, and every later assignment
                ' targets it. Any field a branch does not assign keeps whatever that constructor
                ' gave it, as Filler does in the QDBI branch. The RfuAmt(0) to RfuAmt(5)
                ' assignments near the end of each branch rely on this construction having already
                ' sized RfuAmt to at least six elements. Otherwise they fail and land in the Catch
                ' below.
                Dim Result As New W2REC14(Nothing)
                ' The format name is uppercased and trimmed before matching, so case and
                ' surrounding spaces do not matter. For example, " qdbi " takes the QDBI branch.
                ' Any other value, including "HP" or an empty string, falls to Case Else and is
                ' read with the HP layout.
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        ' The whole input string is parsed into the QDBI layout here, before any
                        ' field is read. Every line down to the end of this branch takes its
                        ' source characters from sQDBIInt, not from str.
                        sQDBIInt = sQDBIInt.FromString(str)
                        ' This is the only field whose conversion differs between the two
                        ' branches. Here DiNo goes through DeflateString with the arguments 2, "0"
                        ' and True. The HP branch instead reads DiNo as an unsigned number with 0
                        ' as the second argument. A change to DiNo handling has to be made in both
                        ' places to keep the two formats consistent.
                        Result.DiNo = QSSHPNET.DeflateString(New String(sQDBIInt.DiNo), 2, "0", True)
                        ' Identifiers held as unsigned numbers pass 0 as the second argument to
                        ' HPUnsignedNumToVar. These are Ssn here, ExtrefNo and ControlDi, and in
                        ' the HP branch also DiNo and Filler. Money amounts further down pass 2 to
                        ' a different converter.
                        Result.Ssn = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.Ssn), 0)
                        ' Each layout field is a character array, wrapped in New String so that
                        ' the converter receives a String. Plain text fields such as names,
                        ' address parts, codes and flags all use HPStrToVBStr with no second
                        ' argument.
                        Result.EmpType = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EmpType))
                        Result.ExtrefNo = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.ExtrefNo), 0)
                        Result.TaxYear = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.TaxYear))
                        ' DateChanged is the only field converted to a date, through
                        ' HPUnsignedNumToVBDate. A malformed date here throws into the Catch like
                        ' any other field would.
                        Result.DateChanged = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.DateChanged))
                        Result.LastName = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.LastName))
                        Result.FirstName = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FirstName))
                        Result.Mi = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Mi))
                        Result.Suffix = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Suffix))
                        Result.Street = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Street))
                        Result.City = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.City))
                        Result.State = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.State))
                        Result.ZipCode = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.ZipCode))
                        Result.ZipDash = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.ZipDash))
                        Result.ZipExt = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.ZipExt))
                        Result.PcNo = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PcNo))
                        Result.RetSystem = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.RetSystem))
                        Result.PayLoc = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PayLoc))
                        Result.PayLoc2 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PayLoc2))
                        Result.BirthYear = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BirthYear))
                        Result.ExemSit = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.ExemSit))
                        Result.EmpInfoRfu = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EmpInfoRfu))
                        ' ControlDi is numeric, while its companion ControlSeq on the next line is
                        ' read as text.
                        Result.ControlDi = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.ControlDi), 0)
                        Result.ControlSeq = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.ControlSeq))
                        Result.StateCode = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.StateCode))
                        Result.HandEnteredFlag = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.HandEnteredFlag))
                        Result.RetFlag = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.RetFlag))
                        Result.SsnFlag = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.SsnFlag))
                        Result.W23pSlFlag = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.W23pSlFlag))
                        Result.RetplanFlag = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.RetplanFlag))
                        Result.StatEmployee = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.StatEmployee))
                        Result.RecordSource = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.RecordSource))
                        Result.StateGrossIsValid = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.StateGrossIsValid))
                        Result.SuffixIsValid = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.SuffixIsValid))
                        Result.SuppressW2Print = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.SuppressW2Print))
                        Result.FlagRfu = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FlagRfu))
                        ' From here on, every money amount in this branch goes through
                        ' QDBISignedNumToVar with 2 as the second argument. Text codes are
                        ' interleaved among them and use HPStrToVBStr.
                        Result.FedGross = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.FedGross), 2)
                        Result.FicaGross = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.FicaGross), 2)
                        Result.Fica = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Fica), 2)
                        Result.MedicareGross = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.MedicareGross), 2)
                        Result.Medicare = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Medicare), 2)
                        Result.Fit = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Fit), 2)
                        Result.Sit = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Sit), 2)
                        Result.Sdi = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Sdi), 2)
                        Result.Eic = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Eic), 2)
                        Result.CarAmount = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.CarAmount), 2)
                        Result.FringeOther = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.FringeOther), 2)
                        Result.NtxGross = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.NtxGross), 2)
                        Result.Gli = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Gli), 2)
                        Result.Sui = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Sui), 2)
                        Result.NqpNon457 = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.NqpNon457), 2)
                        Result.Nqp457 = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Nqp457), 2)
                        Result.Eme = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Eme), 2)
                        Result.StateGross = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.StateGross), 2)
                        Result.RetAddBack = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.RetAddBack), 2)
                        Result.DepCare = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.DepCare), 2)
                        Result.LocalGross1 = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.LocalGross1), 2)
                        Result.LocalTax1 = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.LocalTax1), 2)
                        Result.LocalGross2 = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.LocalGross2), 2)
                        Result.LocalTax2 = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.LocalTax2), 2)
                        ' The code fields are text even though they sit among the amounts. Each
                        ' DcCode or AddDcCodeN is followed by its two amounts, DcEmpe/DcEmpr or
                        ' AddDcEmpeN/AddDcEmprN, for sets 1 to 3.
                        Result.LocalCode1 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.LocalCode1))
                        Result.LocalCode2 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.LocalCode2))
                        Result.DcCode = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.DcCode))
                        Result.DcEmpe = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.DcEmpe), 2)
                        Result.DcEmpr = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.DcEmpr), 2)
                        Result.AddDcCode1 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.AddDcCode1))
                        Result.AddDcEmpe1 = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.AddDcEmpe1), 2)
                        Result.AddDcEmpr1 = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.AddDcEmpr1), 2)
                        Result.AddDcCode2 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.AddDcCode2))
                        Result.AddDcEmpe2 = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.AddDcEmpe2), 2)
                        Result.AddDcEmpr2 = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.AddDcEmpr2), 2)
                        Result.AddDcCode3 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.AddDcCode3))
                        Result.AddDcEmpe3 = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.AddDcEmpe3), 2)
                        Result.AddDcEmpr3 = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.AddDcEmpr3), 2)
                        Result.SickPay = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.SickPay), 2)
                        Result.Ret1Ts = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Ret1Ts), 2)
                        Result.Ret2Ts = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Ret2Ts), 2)
                        Result.Ret3Ts = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Ret3Ts), 2)
                        Result.Section125 = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Section125), 2)
                        Result.OtherNtx = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.OtherNtx), 2)
                        Result.UncollOasdi = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.UncollOasdi), 2)
                        Result.UncollMedi = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.UncollMedi), 2)
                        Result.CityCode1 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.CityCode1))
                        Result.CityCode2 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.CityCode2))
                        Result.CityGross1 = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.CityGross1), 2)
                        Result.CityTax1 = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.CityTax1), 2)
                        Result.CityGross2 = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.CityGross2), 2)
                        Result.CityTax2 = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.CityTax2), 2)
                        Result.FitAddbackGross = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.FitAddbackGross), 2)
                        Result.EmployerHsa = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.EmployerHsa), 2)
                        Result.SitAddbackGross = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.SitAddbackGross), 2)
                        Result.Roth401k = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Roth401k), 2)
                        Result.Roth403b = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Roth403b), 2)
                        Result.EmployerMsa = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.EmployerMsa), 2)
                        Result.Seber = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Seber), 2)
                        Result.AdoptionBen = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.AdoptionBen), 2)
                        Result.HireExemWages = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.HireExemWages), 2)
                        Result.EmployerHealth = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.EmployerHealth), 2)
                        Result.Roth457b = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Roth457b), 2)
                        Result.EmployerHealthAdj = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.EmployerHealthAdj), 2)
                        ' The six numbered layout fields map onto a zero-based array with the
                        ' index one lower than the suffix. For example, RfuAmt_1 goes to RfuAmt(0)
                        ' and RfuAmt_6 to RfuAmt(5).
                        Result.RfuAmt(0) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.RfuAmt_1), 2)
                        Result.RfuAmt(1) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.RfuAmt_2), 2)
                        Result.RfuAmt(2) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.RfuAmt_3), 2)
                        Result.RfuAmt(3) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.RfuAmt_4), 2)
                        Result.RfuAmt(4) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.RfuAmt_5), 2)
                        Result.RfuAmt(5) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.RfuAmt_6), 2)
                        ' Rfu is the last field read, as text, which ends the QDBI branch before
                        ' Return.
                        Result.Rfu = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Rfu))
                    Case Else
                        ' Every format name other than QDBI parses the input with the HP layout
                        ' into sHPInt. Each line in this branch reads from that buffer. The field
                        ' list matches the QDBI branch one for one, plus Filler.
                        sHPInt = sHPInt.FromString(str)
                        ' In this branch DiNo is read as an unsigned number with 0 as the second
                        ' argument, unlike the DeflateString call in the QDBI branch.
                        Result.DiNo = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.DiNo), 0)
                        ' Filler is assigned only in this branch, so a record read as QDBI keeps
                        ' the Filler value set by the constructor.
                        Result.Filler = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.Filler), 0)
                        Result.Ssn = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.Ssn), 0)
                        Result.EmpType = QSSHPNET.HPStrToVBStr(New String(sHPInt.EmpType))
                        Result.ExtrefNo = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.ExtrefNo), 0)
                        Result.TaxYear = QSSHPNET.HPStrToVBStr(New String(sHPInt.TaxYear))
                        Result.DateChanged = QSSHPNET.HPUnsignedNumToVBDate(New String(sHPInt.DateChanged))
                        Result.LastName = QSSHPNET.HPStrToVBStr(New String(sHPInt.LastName))
                        Result.FirstName = QSSHPNET.HPStrToVBStr(New String(sHPInt.FirstName))
                        Result.Mi = QSSHPNET.HPStrToVBStr(New String(sHPInt.Mi))
                        Result.Suffix = QSSHPNET.HPStrToVBStr(New String(sHPInt.Suffix))
                        Result.Street = QSSHPNET.HPStrToVBStr(New String(sHPInt.Street))
                        Result.City = QSSHPNET.HPStrToVBStr(New String(sHPInt.City))
                        Result.State = QSSHPNET.HPStrToVBStr(New String(sHPInt.State))
                        Result.ZipCode = QSSHPNET.HPStrToVBStr(New String(sHPInt.ZipCode))
                        Result.ZipDash = QSSHPNET.HPStrToVBStr(New String(sHPInt.ZipDash))
                        Result.ZipExt = QSSHPNET.HPStrToVBStr(New String(sHPInt.ZipExt))
                        Result.PcNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.PcNo))
                        Result.RetSystem = QSSHPNET.HPStrToVBStr(New String(sHPInt.RetSystem))
                        Result.PayLoc = QSSHPNET.HPStrToVBStr(New String(sHPInt.PayLoc))
                        Result.PayLoc2 = QSSHPNET.HPStrToVBStr(New String(sHPInt.PayLoc2))
                        Result.BirthYear = QSSHPNET.HPStrToVBStr(New String(sHPInt.BirthYear))
                        Result.ExemSit = QSSHPNET.HPStrToVBStr(New String(sHPInt.ExemSit))
                        Result.EmpInfoRfu = QSSHPNET.HPStrToVBStr(New String(sHPInt.EmpInfoRfu))
                        Result.ControlDi = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.ControlDi), 0)
                        Result.ControlSeq = QSSHPNET.HPStrToVBStr(New String(sHPInt.ControlSeq))
                        Result.StateCode = QSSHPNET.HPStrToVBStr(New String(sHPInt.StateCode))
                        Result.HandEnteredFlag = QSSHPNET.HPStrToVBStr(New String(sHPInt.HandEnteredFlag))
                        Result.RetFlag = QSSHPNET.HPStrToVBStr(New String(sHPInt.RetFlag))
                        Result.SsnFlag = QSSHPNET.HPStrToVBStr(New String(sHPInt.SsnFlag))
                        Result.W23pSlFlag = QSSHPNET.HPStrToVBStr(New String(sHPInt.W23pSlFlag))
                        Result.RetplanFlag = QSSHPNET.HPStrToVBStr(New String(sHPInt.RetplanFlag))
                        Result.StatEmployee = QSSHPNET.HPStrToVBStr(New String(sHPInt.StatEmployee))
                        Result.RecordSource = QSSHPNET.HPStrToVBStr(New String(sHPInt.RecordSource))
                        Result.StateGrossIsValid = QSSHPNET.HPStrToVBStr(New String(sHPInt.StateGrossIsValid))
                        Result.SuffixIsValid = QSSHPNET.HPStrToVBStr(New String(sHPInt.SuffixIsValid))
                        Result.SuppressW2Print = QSSHPNET.HPStrToVBStr(New String(sHPInt.SuppressW2Print))
                        Result.FlagRfu = QSSHPNET.HPStrToVBStr(New String(sHPInt.FlagRfu))
                        ' Amounts in the HP layout also go through QDBISignedNumToVar with 2, the
                        ' same converter and argument as in the QDBI branch. Both formats
                        ' therefore produce amounts in the same way.
                        Result.FedGross = QSSHPNET.QDBISignedNumToVar(New String(sHPInt.FedGross), 2)
                        Result.FicaGross = QSSHPNET.QDBISignedNumToVar(New String(sHPInt.FicaGross), 2)
                        Result.Fica = QSSHPNET.QDBISignedNumToVar(New String(sHPInt.Fica), 2)
                        Result.MedicareGross = QSSHPNET.QDBISignedNumToVar(New String(sHPInt.MedicareGross), 2)
                        Result.Medicare = QSSHPNET.QDBISignedNumToVar(New String(sHPInt.Medicare), 2)
                        Result.Fit = QSSHPNET.QDBISignedNumToVar(New String(sHPInt.Fit), 2)
                        Result.Sit = QSSHPNET.QDBISignedNumToVar(New String(sHPInt.Sit), 2)
                        Result.Sdi = QSSHPNET.QDBISignedNumToVar(New String(sHPInt.Sdi), 2)
                        Result.Eic = QSSHPNET.QDBISignedNumToVar(New String(sHPInt.Eic), 2)
                        Result.CarAmount = QSSHPNET.QDBISignedNumToVar(New String(sHPInt.CarAmount), 2)
                        Result.FringeOther = QSSHPNET.QDBISignedNumToVar(New String(sHPInt.FringeOther), 2)
                        Result.NtxGross = QSSHPNET.QDBISignedNumToVar(New String(sHPInt.NtxGross), 2)
                        Result.Gli = QSSHPNET.QDBISignedNumToVar(New String(sHPInt.Gli), 2)
                        Result.Sui = QSSHPNET.QDBISignedNumToVar(New String(sHPInt.Sui), 2)
                        Result.NqpNon457 = QSSHPNET.QDBISignedNumToVar(New String(sHPInt.NqpNon457), 2)
                        Result.Nqp457 = QSSHPNET.QDBISignedNumToVar(New String(sHPInt.Nqp457), 2)
                        Result.Eme = QSSHPNET.QDBISignedNumToVar(New String(sHPInt.Eme), 2)
                        Result.StateGross = QSSHPNET.QDBISignedNumToVar(New String(sHPInt.StateGross), 2)
                        Result.RetAddBack = QSSHPNET.QDBISignedNumToVar(New String(sHPInt.RetAddBack), 2)
                        Result.DepCare = QSSHPNET.QDBISignedNumToVar(New String(sHPInt.DepCare), 2)
                        Result.LocalGross1 = QSSHPNET.QDBISignedNumToVar(New String(sHPInt.LocalGross1), 2)
                        Result.LocalTax1 = QSSHPNET.QDBISignedNumToVar(New String(sHPInt.LocalTax1), 2)
                        Result.LocalGross2 = QSSHPNET.QDBISignedNumToVar(New String(sHPInt.LocalGross2), 2)
                        Result.LocalTax2 = QSSHPNET.QDBISignedNumToVar(New String(sHPInt.LocalTax2), 2)
                        Result.LocalCode1 = QSSHPNET.HPStrToVBStr(New String(sHPInt.LocalCode1))
                        Result.LocalCode2 = QSSHPNET.HPStrToVBStr(New String(sHPInt.LocalCode2))
                        Result.DcCode = QSSHPNET.HPStrToVBStr(New String(sHPInt.DcCode))
                        Result.DcEmpe = QSSHPNET.QDBISignedNumToVar(New String(sHPInt.DcEmpe), 2)
                        Result.DcEmpr = QSSHPNET.QDBISignedNumToVar(New String(sHPInt.DcEmpr), 2)
                        Result.AddDcCode1 = QSSHPNET.HPStrToVBStr(New String(sHPInt.AddDcCode1))
                        Result.AddDcEmpe1 = QSSHPNET.QDBISignedNumToVar(New String(sHPInt.AddDcEmpe1), 2)
                        Result.AddDcEmpr1 = QSSHPNET.QDBISignedNumToVar(New String(sHPInt.AddDcEmpr1), 2)
                        Result.AddDcCode2 = QSSHPNET.HPStrToVBStr(New String(sHPInt.AddDcCode2))
                        Result.AddDcEmpe2 = QSSHPNET.QDBISignedNumToVar(New String(sHPInt.AddDcEmpe2), 2)
                        Result.AddDcEmpr2 = QSSHPNET.QDBISignedNumToVar(New String(sHPInt.AddDcEmpr2), 2)
                        Result.AddDcCode3 = QSSHPNET.HPStrToVBStr(New String(sHPInt.AddDcCode3))
                        Result.AddDcEmpe3 = QSSHPNET.QDBISignedNumToVar(New String(sHPInt.AddDcEmpe3), 2)
                        Result.AddDcEmpr3 = QSSHPNET.QDBISignedNumToVar(New String(sHPInt.AddDcEmpr3), 2)
                        Result.SickPay = QSSHPNET.QDBISignedNumToVar(New String(sHPInt.SickPay), 2)
                        Result.Ret1Ts = QSSHPNET.QDBISignedNumToVar(New String(sHPInt.Ret1Ts), 2)
                        Result.Ret2Ts = QSSHPNET.QDBISignedNumToVar(New String(sHPInt.Ret2Ts), 2)
                        Result.Ret3Ts = QSSHPNET.QDBISignedNumToVar(New String(sHPInt.Ret3Ts), 2)
                        Result.Section125 = QSSHPNET.QDBISignedNumToVar(New String(sHPInt.Section125), 2)
                        Result.OtherNtx = QSSHPNET.QDBISignedNumToVar(New String(sHPInt.OtherNtx), 2)
                        Result.UncollOasdi = QSSHPNET.QDBISignedNumToVar(New String(sHPInt.UncollOasdi), 2)
                        Result.UncollMedi = QSSHPNET.QDBISignedNumToVar(New String(sHPInt.UncollMedi), 2)
                        Result.CityCode1 = QSSHPNET.HPStrToVBStr(New String(sHPInt.CityCode1))
                        Result.CityCode2 = QSSHPNET.HPStrToVBStr(New String(sHPInt.CityCode2))
                        Result.CityGross1 = QSSHPNET.QDBISignedNumToVar(New String(sHPInt.CityGross1), 2)
                        Result.CityTax1 = QSSHPNET.QDBISignedNumToVar(New String(sHPInt.CityTax1), 2)
                        Result.CityGross2 = QSSHPNET.QDBISignedNumToVar(New String(sHPInt.CityGross2), 2)
                        Result.CityTax2 = QSSHPNET.QDBISignedNumToVar(New String(sHPInt.CityTax2), 2)
                        Result.FitAddbackGross = QSSHPNET.QDBISignedNumToVar(New String(sHPInt.FitAddbackGross), 2)
                        Result.EmployerHsa = QSSHPNET.QDBISignedNumToVar(New String(sHPInt.EmployerHsa), 2)
                        Result.SitAddbackGross = QSSHPNET.QDBISignedNumToVar(New String(sHPInt.SitAddbackGross), 2)
                        Result.Roth401k = QSSHPNET.QDBISignedNumToVar(New String(sHPInt.Roth401k), 2)
                        Result.Roth403b = QSSHPNET.QDBISignedNumToVar(New String(sHPInt.Roth403b), 2)
                        Result.EmployerMsa = QSSHPNET.QDBISignedNumToVar(New String(sHPInt.EmployerMsa), 2)
                        Result.Seber = QSSHPNET.QDBISignedNumToVar(New String(sHPInt.Seber), 2)
                        Result.AdoptionBen = QSSHPNET.QDBISignedNumToVar(New String(sHPInt.AdoptionBen), 2)
                        Result.HireExemWages = QSSHPNET.QDBISignedNumToVar(New String(sHPInt.HireExemWages), 2)
                        Result.EmployerHealth = QSSHPNET.QDBISignedNumToVar(New String(sHPInt.EmployerHealth), 2)
                        Result.Roth457b = QSSHPNET.QDBISignedNumToVar(New String(sHPInt.Roth457b), 2)
                        Result.EmployerHealthAdj = QSSHPNET.QDBISignedNumToVar(New String(sHPInt.EmployerHealthAdj), 2)
                        ' The same mapping as in the QDBI branch applies: RfuAmt_N lands in
                        ' RfuAmt(N - 1).
                        Result.RfuAmt(0) = QSSHPNET.QDBISignedNumToVar(New String(sHPInt.RfuAmt_1), 2)
                        Result.RfuAmt(1) = QSSHPNET.QDBISignedNumToVar(New String(sHPInt.RfuAmt_2), 2)
                        Result.RfuAmt(2) = QSSHPNET.QDBISignedNumToVar(New String(sHPInt.RfuAmt_3), 2)
                        Result.RfuAmt(3) = QSSHPNET.QDBISignedNumToVar(New String(sHPInt.RfuAmt_4), 2)
                        Result.RfuAmt(4) = QSSHPNET.QDBISignedNumToVar(New String(sHPInt.RfuAmt_5), 2)
                        Result.RfuAmt(5) = QSSHPNET.QDBISignedNumToVar(New String(sHPInt.RfuAmt_6), 2)
                        ' Rfu closes the HP branch, and Result is now fully assigned for this
                        ' format.
                        Result.Rfu = QSSHPNET.HPStrToVBStr(New String(sHPInt.Rfu))
                End Select
                ' W2REC14 is a Structure, so the caller receives its own copy of Result.
                Return Result
            Catch ex As Exception
                ' The message box is modal, so the failure is not rethrown until someone dismisses
                ' the dialog. It carries the exception's message and stack trace, labelled with
                ' the class and structure names.
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>" & "W2REC14.  message>" & ex.Message.ToString &
                       "<stacktrace>" & ex.StackTrace.ToString)
                ' The new ApplicationException carries the same text as the message box. Callers
                ' see ApplicationException whatever the underlying exception type was. The
                ' original exception is not passed as an inner exception, so its details survive
                ' only in this text.
                Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>" & "W2REC14.  message>" & ex.Message.ToString &
                       "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function
    End Structure
End Class
