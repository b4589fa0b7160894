' Parses one fixed-layout record string into a filled W2REC17, choosing between two source layouts
' by the DataFormatString argument. The string is first split into fields by the matching layout
' structure's own FromString. That result is stored in sQDBIInt or sHPInt on the receiving
' instance. Each of its character fields is then converted into the matching member of a new
' W2REC17, which is returned. Text fields go through HPStrToVBStr, whole numbers through
' HPUnsignedNumToVar with scale 0, amounts through QDBISignedNumToVar with scale 2, and
' DateChanged through HPUnsignedNumToVBDate. A failure is shown in a message box and then raised
' as an ApplicationException, so callers get either a fully converted record or an exception.
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetBase.QSSHPNET
Imports System.Data.OleDb

Partial Public Class PERPAY

#Region " W2REC17 Structure "

    Partial Public Structure W2REC17
        Implements TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' The result is built from str, not from Me. The receiver's only role is to hold the
        ''' layout structure that gets overwritten as working state, and every other field of Me is
        ''' left untouched. Because W2REC17 is a structure, that write lands in whichever copy the
        ''' call was made on. A call made on a copy returned by a property or collection updates
        ''' only that temporary copy. Only the layout used by this call is refreshed; the other one
        ''' keeps whatever an earlier call left in it.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As W2REC17
            ' Both layout parses and every field conversion sit inside this block. A bad field
            ' anywhere therefore aborts the whole record, and no partly filled W2REC17 ever
            ' reaches the caller.
            Try
                ' x starts from the constructor that takes Nothing. Members this branch never
                ' assigns keep whatever that constructor gives them. The RfuAmt assignments below
                ' index slots 0 to 3, so the constructor must leave RfuAmt with at least four
                ' slots, or the indexing throws into the Catch block.
                Dim x As New W2REC17(Nothing)
                ' The format name is upper-cased and then trimmed, so the match ignores case and
                ' surrounding spaces. For example, " qdbi " becomes "QDBI" and takes the first
                ' branch, while "HP", "QDB" or an empty string all fall to Case Else.
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        ' The QDBI layout structure slices str into its fields, and the result is
                        ' stored back in Me.sQDBIInt. Every conversion below reads from that
                        ' stored value, so this line must run before any of them. Each New String
                        ' call turns one of its character buffers into a string for the converter.
                        Me.sQDBIInt = Me.sQDBIInt.FromString(str)

                        ' The two branches convert DiNo differently. Here it passes through
                        ' DeflateString with the arguments 2, "0" and True, while the HP branch
                        ' reads it as an unsigned number with scale 0. A change to how DiNo is
                        ' read must be made in both places.
                        x.DiNo = QSSHPNET.DeflateString(New String(Me.sQDBIInt.DiNo), 2, "0", True)
                        ' In this branch, Ssn, ExtrefNo, ControlDi and ActualSsn are the fields
                        ' read as unsigned numbers with scale 0. The other identifier-like fields
                        ' go through the text converter.
                        x.Ssn = QSSHPNET.HPUnsignedNumToVar(New String(Me.sQDBIInt.Ssn), 0)
                        x.EmpType = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.EmpType))
                        x.ExtrefNo = QSSHPNET.HPUnsignedNumToVar(New String(Me.sQDBIInt.ExtrefNo), 0)
                        ' TaxYear is converted as text, not as a number, like BirthYear further
                        ' down.
                        x.TaxYear = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.TaxYear))
                        ' DateChanged is the only field, in either branch, passed to
                        ' HPUnsignedNumToVBDate.
                        x.DateChanged = QSSHPNET.HPUnsignedNumToVBDate(New String(Me.sQDBIInt.DateChanged))
                        ' The name and address run from LastName through ZipExt is all plain text.
                        ' ZipCode, ZipDash and ZipExt stay three separate members; nothing here
                        ' joins them.
                        x.LastName = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.LastName))
                        x.FirstName = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.FirstName))
                        x.Mi = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.Mi))
                        x.Suffix = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.Suffix))
                        x.Street = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.Street))
                        x.City = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.City))
                        x.State = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.State))
                        x.ZipCode = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.ZipCode))
                        x.ZipDash = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.ZipDash))
                        x.ZipExt = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.ZipExt))
                        ' PcNo through EmpInfoRfu are copied as text in layout order, with no
                        ' check on their content.
                        x.PcNo = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.PcNo))
                        x.RetSystem = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.RetSystem))
                        x.PayLoc = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.PayLoc))
                        x.PayLoc2 = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.PayLoc2))
                        x.BirthYear = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.BirthYear))
                        x.ExemSit = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.ExemSit))
                        x.EmpInfoRfu = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.EmpInfoRfu))
                        ' ControlDi and ControlSeq sit side by side but are converted differently.
                        ' ControlDi is an unsigned number with scale 0, while ControlSeq stays
                        ' text.
                        x.ControlDi = QSSHPNET.HPUnsignedNumToVar(New String(Me.sQDBIInt.ControlDi), 0)
                        x.ControlSeq = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.ControlSeq))
                        x.StateCode = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.StateCode))
                        ' The flag run from HandEnteredFlag through FlagRfu is all text. No flag
                        ' value is tested or mapped here, so whatever the converter returns
                        ' reaches the caller unchanged.
                        x.HandEnteredFlag = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.HandEnteredFlag))
                        x.RetFlag = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.RetFlag))
                        x.SsnFlag = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.SsnFlag))
                        x.W23pSlFlag = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.W23pSlFlag))
                        x.RetplanFlag = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.RetplanFlag))
                        x.StatEmployee = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.StatEmployee))
                        x.RecordSource = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.RecordSource))
                        x.StateGrossIsValid = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.StateGrossIsValid))
                        x.SuffixIsValid = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.SuffixIsValid))
                        x.SuppressW2Print = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.SuppressW2Print))
                        x.SsnChgFlag = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.SsnChgFlag))
                        x.FlagRfu = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.FlagRfu))
                        ' From FedGross onward, every amount uses QDBISignedNumToVar with scale 2.
                        ' A field added to this run should use the same call and scale so it stays
                        ' consistent with its neighbours.
                        x.FedGross = QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.FedGross), 2)
                        x.FicaGross = QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.FicaGross), 2)
                        x.Fica = QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.Fica), 2)
                        x.MedicareGross = QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.MedicareGross), 2)
                        x.Medicare = QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.Medicare), 2)
                        x.Fit = QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.Fit), 2)
                        x.Sit = QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.Sit), 2)
                        x.Sdi = QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.Sdi), 2)
                        x.Eic = QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.Eic), 2)
                        x.CarAmount = QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.CarAmount), 2)
                        x.FringeOther = QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.FringeOther), 2)
                        x.NtxGross = QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.NtxGross), 2)
                        x.Gli = QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.Gli), 2)
                        x.Sui = QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.Sui), 2)
                        x.NqpNon457 = QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.NqpNon457), 2)
                        x.Nqp457 = QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.Nqp457), 2)
                        x.Eme = QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.Eme), 2)
                        x.StateGross = QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.StateGross), 2)
                        x.RetAddBack = QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.RetAddBack), 2)
                        x.DepCare = QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.DepCare), 2)
                        ' Local data comes as two gross and tax pairs, numbered 1 and 2. Their
                        ' codes, LocalCode1 and LocalCode2, follow the amounts and are converted
                        ' as text.
                        x.LocalGross1 = QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.LocalGross1), 2)
                        x.LocalTax1 = QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.LocalTax1), 2)
                        x.LocalGross2 = QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.LocalGross2), 2)
                        x.LocalTax2 = QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.LocalTax2), 2)
                        x.LocalCode1 = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.LocalCode1))
                        x.LocalCode2 = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.LocalCode2))
                        ' DcCode is followed by its Empe and Empr amounts. The three AddDc groups
                        ' repeat that code-then-two-amounts shape with suffixes 1 to 3, and each
                        ' code is text while each amount is a signed scale-2 value.
                        x.DcCode = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.DcCode))
                        x.DcEmpe = QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.DcEmpe), 2)
                        x.DcEmpr = QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.DcEmpr), 2)
                        x.AddDcCode1 = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AddDcCode1))
                        x.AddDcEmpe1 = QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.AddDcEmpe1), 2)
                        x.AddDcEmpr1 = QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.AddDcEmpr1), 2)
                        x.AddDcCode2 = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AddDcCode2))
                        x.AddDcEmpe2 = QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.AddDcEmpe2), 2)
                        x.AddDcEmpr2 = QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.AddDcEmpr2), 2)
                        x.AddDcCode3 = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.AddDcCode3))
                        x.AddDcEmpe3 = QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.AddDcEmpe3), 2)
                        x.AddDcEmpr3 = QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.AddDcEmpr3), 2)
                        ' SickPay, the three Ret Ts amounts, Section125, OtherNtx and the two
                        ' Uncoll amounts continue the same signed scale-2 pattern.
                        x.SickPay = QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.SickPay), 2)
                        x.Ret1Ts = QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.Ret1Ts), 2)
                        x.Ret2Ts = QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.Ret2Ts), 2)
                        x.Ret3Ts = QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.Ret3Ts), 2)
                        x.Section125 = QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.Section125), 2)
                        x.OtherNtx = QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.OtherNtx), 2)
                        x.UncollOasdi = QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.UncollOasdi), 2)
                        x.UncollMedi = QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.UncollMedi), 2)
                        ' The city codes come first here, ahead of their gross and tax pairs,
                        ' which is the reverse of the local block above. The assignment order
                        ' follows the layout structure's members, not any grouping in W2REC17.
                        x.CityCode1 = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.CityCode1))
                        x.CityCode2 = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.CityCode2))
                        x.CityGross1 = QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.CityGross1), 2)
                        x.CityTax1 = QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.CityTax1), 2)
                        x.CityGross2 = QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.CityGross2), 2)
                        x.CityTax2 = QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.CityTax2), 2)
                        ' The addback, employer contribution, Roth and state non-taxable amounts
                        ' through StateOtherNtx are all signed scale-2 values, one per layout
                        ' field.
                        x.FitAddbackGross = QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.FitAddbackGross), 2)
                        x.EmployerHsa = QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.EmployerHsa), 2)
                        x.SitAddbackGross = QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.SitAddbackGross), 2)
                        x.Roth401k = QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.Roth401k), 2)
                        x.Roth403b = QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.Roth403b), 2)
                        x.EmployerMsa = QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.EmployerMsa), 2)
                        x.Seber = QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.Seber), 2)
                        x.AdoptionBen = QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.AdoptionBen), 2)
                        x.HireExemWages = QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.HireExemWages), 2)
                        x.EmployerHealth = QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.EmployerHealth), 2)
                        x.Roth457b = QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.Roth457b), 2)
                        x.EmployerHealthAdj = QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.EmployerHealthAdj), 2)
                        x.StateNtxGross = QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.StateNtxGross), 2)
                        x.StateOtherNtx = QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.StateOtherNtx), 2)
                        ' The four layout fields RfuAmt_1 to RfuAmt_4 map onto the zero-based
                        ' slots RfuAmt(0) to RfuAmt(3). RfuAmt_1 therefore lands in slot 0 and
                        ' RfuAmt_4 in slot 3. Shifting either side by one would misplace every
                        ' amount and push the last one past a four-slot array.
                        x.RfuAmt(0) = QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.RfuAmt_1), 2)
                        x.RfuAmt(1) = QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.RfuAmt_2), 2)
                        x.RfuAmt(2) = QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.RfuAmt_3), 2)
                        x.RfuAmt(3) = QSSHPNET.QDBISignedNumToVar(New String(Me.sQDBIInt.RfuAmt_4), 2)
                        ' SsnChgDiSsn is kept as text, while the next field, ActualSsn, goes
                        ' through the unsigned number converter with scale 0.
                        x.SsnChgDiSsn = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.SsnChgDiSsn))
                        x.ActualSsn = QSSHPNET.HPUnsignedNumToVar(New String(Me.sQDBIInt.ActualSsn), 0)
                        ' The Fa fields, from FaUseFlag through FaCountryName, are copied as text.
                        x.FaUseFlag = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.FaUseFlag))
                        x.FaStateProvince = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.FaStateProvince))
                        x.FaPostalCode = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.FaPostalCode))
                        x.FaCountryCode = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.FaCountryCode))
                        x.FaCountryName = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.FaCountryName))
                        ' Rfu is the last field taken from the QDBI layout. After it, x is fully
                        ' assigned for this branch except for Filler, which only the HP branch
                        ' sets.
                        x.Rfu = QSSHPNET.HPStrToVBStr(New String(Me.sQDBIInt.Rfu))
                    ' Every format name other than QDBI reaches this branch, so a misspelled or
                    ' unknown format string is parsed with the HP layout rather than rejected.
                    Case Else
                        ' This branch keeps the same split-then-convert order as the QDBI branch,
                        ' but through sHPInt. sQDBIInt is not touched on this path.
                        Me.sHPInt = Me.sHPInt.FromString(str)

                        ' In this layout DiNo is read as an unsigned number with scale 0, instead
                        ' of going through DeflateString as in the QDBI branch.
                        x.DiNo = QSSHPNET.HPUnsignedNumToVar(New String(Me.sHPInt.DiNo), 0)
                        ' Filler is set only on this path. After a QDBI parse, x.Filler keeps the
                        ' value the constructor gave it.
                        x.Filler = QSSHPNET.HPUnsignedNumToVar(New String(Me.sHPInt.Filler), 0)
                        ' From Ssn onward, this branch maps the same fields, with the same
                        ' converters and in the same order, as the QDBI branch. Edits to one list
                        ' usually need a matching edit in the other.
                        x.Ssn = QSSHPNET.HPUnsignedNumToVar(New String(Me.sHPInt.Ssn), 0)
                        x.EmpType = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.EmpType))
                        x.ExtrefNo = QSSHPNET.HPUnsignedNumToVar(New String(Me.sHPInt.ExtrefNo), 0)
                        x.TaxYear = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.TaxYear))
                        ' DateChanged again goes through HPUnsignedNumToVBDate, the only date
                        ' conversion in the method.
                        x.DateChanged = QSSHPNET.HPUnsignedNumToVBDate(New String(Me.sHPInt.DateChanged))
                        x.LastName = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.LastName))
                        x.FirstName = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.FirstName))
                        x.Mi = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.Mi))
                        x.Suffix = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.Suffix))
                        x.Street = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.Street))
                        x.City = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.City))
                        x.State = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.State))
                        x.ZipCode = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.ZipCode))
                        x.ZipDash = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.ZipDash))
                        x.ZipExt = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.ZipExt))
                        x.PcNo = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.PcNo))
                        x.RetSystem = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.RetSystem))
                        x.PayLoc = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.PayLoc))
                        x.PayLoc2 = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.PayLoc2))
                        x.BirthYear = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.BirthYear))
                        x.ExemSit = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.ExemSit))
                        x.EmpInfoRfu = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.EmpInfoRfu))
                        x.ControlDi = QSSHPNET.HPUnsignedNumToVar(New String(Me.sHPInt.ControlDi), 0)
                        x.ControlSeq = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.ControlSeq))
                        ' StateCode and the flag run through FlagRfu are copied as text, exactly
                        ' as in the QDBI branch.
                        x.StateCode = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.StateCode))
                        x.HandEnteredFlag = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.HandEnteredFlag))
                        x.RetFlag = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.RetFlag))
                        x.SsnFlag = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.SsnFlag))
                        x.W23pSlFlag = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.W23pSlFlag))
                        x.RetplanFlag = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.RetplanFlag))
                        x.StatEmployee = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.StatEmployee))
                        x.RecordSource = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.RecordSource))
                        x.StateGrossIsValid = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.StateGrossIsValid))
                        x.SuffixIsValid = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.SuffixIsValid))
                        x.SuppressW2Print = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.SuppressW2Print))
                        x.SsnChgFlag = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.SsnChgFlag))
                        x.FlagRfu = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.FlagRfu))
                        ' Amounts in the HP layout are still converted with QDBISignedNumToVar at
                        ' scale 2, the same call used in the QDBI branch; no separate signed
                        ' conversion exists for this layout.
                        x.FedGross = QSSHPNET.QDBISignedNumToVar(New String(Me.sHPInt.FedGross), 2)
                        x.FicaGross = QSSHPNET.QDBISignedNumToVar(New String(Me.sHPInt.FicaGross), 2)
                        x.Fica = QSSHPNET.QDBISignedNumToVar(New String(Me.sHPInt.Fica), 2)
                        x.MedicareGross = QSSHPNET.QDBISignedNumToVar(New String(Me.sHPInt.MedicareGross), 2)
                        x.Medicare = QSSHPNET.QDBISignedNumToVar(New String(Me.sHPInt.Medicare), 2)
                        x.Fit = QSSHPNET.QDBISignedNumToVar(New String(Me.sHPInt.Fit), 2)
                        x.Sit = QSSHPNET.QDBISignedNumToVar(New String(Me.sHPInt.Sit), 2)
                        x.Sdi = QSSHPNET.QDBISignedNumToVar(New String(Me.sHPInt.Sdi), 2)
                        x.Eic = QSSHPNET.QDBISignedNumToVar(New String(Me.sHPInt.Eic), 2)
                        x.CarAmount = QSSHPNET.QDBISignedNumToVar(New String(Me.sHPInt.CarAmount), 2)
                        x.FringeOther = QSSHPNET.QDBISignedNumToVar(New String(Me.sHPInt.FringeOther), 2)
                        x.NtxGross = QSSHPNET.QDBISignedNumToVar(New String(Me.sHPInt.NtxGross), 2)
                        x.Gli = QSSHPNET.QDBISignedNumToVar(New String(Me.sHPInt.Gli), 2)
                        x.Sui = QSSHPNET.QDBISignedNumToVar(New String(Me.sHPInt.Sui), 2)
                        x.NqpNon457 = QSSHPNET.QDBISignedNumToVar(New String(Me.sHPInt.NqpNon457), 2)
                        x.Nqp457 = QSSHPNET.QDBISignedNumToVar(New String(Me.sHPInt.Nqp457), 2)
                        x.Eme = QSSHPNET.QDBISignedNumToVar(New String(Me.sHPInt.Eme), 2)
                        x.StateGross = QSSHPNET.QDBISignedNumToVar(New String(Me.sHPInt.StateGross), 2)
                        x.RetAddBack = QSSHPNET.QDBISignedNumToVar(New String(Me.sHPInt.RetAddBack), 2)
                        x.DepCare = QSSHPNET.QDBISignedNumToVar(New String(Me.sHPInt.DepCare), 2)
                        x.LocalGross1 = QSSHPNET.QDBISignedNumToVar(New String(Me.sHPInt.LocalGross1), 2)
                        x.LocalTax1 = QSSHPNET.QDBISignedNumToVar(New String(Me.sHPInt.LocalTax1), 2)
                        x.LocalGross2 = QSSHPNET.QDBISignedNumToVar(New String(Me.sHPInt.LocalGross2), 2)
                        x.LocalTax2 = QSSHPNET.QDBISignedNumToVar(New String(Me.sHPInt.LocalTax2), 2)
                        x.LocalCode1 = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.LocalCode1))
                        x.LocalCode2 = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.LocalCode2))
                        ' The DcCode group and the three AddDc groups keep the
                        ' code-then-Empe-then-Empr shape, with codes as text and amounts as signed
                        ' scale-2 values.
                        x.DcCode = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.DcCode))
                        x.DcEmpe = QSSHPNET.QDBISignedNumToVar(New String(Me.sHPInt.DcEmpe), 2)
                        x.DcEmpr = QSSHPNET.QDBISignedNumToVar(New String(Me.sHPInt.DcEmpr), 2)
                        x.AddDcCode1 = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AddDcCode1))
                        x.AddDcEmpe1 = QSSHPNET.QDBISignedNumToVar(New String(Me.sHPInt.AddDcEmpe1), 2)
                        x.AddDcEmpr1 = QSSHPNET.QDBISignedNumToVar(New String(Me.sHPInt.AddDcEmpr1), 2)
                        x.AddDcCode2 = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AddDcCode2))
                        x.AddDcEmpe2 = QSSHPNET.QDBISignedNumToVar(New String(Me.sHPInt.AddDcEmpe2), 2)
                        x.AddDcEmpr2 = QSSHPNET.QDBISignedNumToVar(New String(Me.sHPInt.AddDcEmpr2), 2)
                        x.AddDcCode3 = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.AddDcCode3))
                        x.AddDcEmpe3 = QSSHPNET.QDBISignedNumToVar(New String(Me.sHPInt.AddDcEmpe3), 2)
                        x.AddDcEmpr3 = QSSHPNET.QDBISignedNumToVar(New String(Me.sHPInt.AddDcEmpr3), 2)
                        x.SickPay = QSSHPNET.QDBISignedNumToVar(New String(Me.sHPInt.SickPay), 2)
                        x.Ret1Ts = QSSHPNET.QDBISignedNumToVar(New String(Me.sHPInt.Ret1Ts), 2)
                        x.Ret2Ts = QSSHPNET.QDBISignedNumToVar(New String(Me.sHPInt.Ret2Ts), 2)
                        x.Ret3Ts = QSSHPNET.QDBISignedNumToVar(New String(Me.sHPInt.Ret3Ts), 2)
                        x.Section125 = QSSHPNET.QDBISignedNumToVar(New String(Me.sHPInt.Section125), 2)
                        x.OtherNtx = QSSHPNET.QDBISignedNumToVar(New String(Me.sHPInt.OtherNtx), 2)
                        x.UncollOasdi = QSSHPNET.QDBISignedNumToVar(New String(Me.sHPInt.UncollOasdi), 2)
                        x.UncollMedi = QSSHPNET.QDBISignedNumToVar(New String(Me.sHPInt.UncollMedi), 2)
                        x.CityCode1 = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.CityCode1))
                        x.CityCode2 = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.CityCode2))
                        x.CityGross1 = QSSHPNET.QDBISignedNumToVar(New String(Me.sHPInt.CityGross1), 2)
                        x.CityTax1 = QSSHPNET.QDBISignedNumToVar(New String(Me.sHPInt.CityTax1), 2)
                        x.CityGross2 = QSSHPNET.QDBISignedNumToVar(New String(Me.sHPInt.CityGross2), 2)
                        x.CityTax2 = QSSHPNET.QDBISignedNumToVar(New String(Me.sHPInt.CityTax2), 2)
                        x.FitAddbackGross = QSSHPNET.QDBISignedNumToVar(New String(Me.sHPInt.FitAddbackGross), 2)
                        x.EmployerHsa = QSSHPNET.QDBISignedNumToVar(New String(Me.sHPInt.EmployerHsa), 2)
                        x.SitAddbackGross = QSSHPNET.QDBISignedNumToVar(New String(Me.sHPInt.SitAddbackGross), 2)
                        x.Roth401k = QSSHPNET.QDBISignedNumToVar(New String(Me.sHPInt.Roth401k), 2)
                        x.Roth403b = QSSHPNET.QDBISignedNumToVar(New String(Me.sHPInt.Roth403b), 2)
                        x.EmployerMsa = QSSHPNET.QDBISignedNumToVar(New String(Me.sHPInt.EmployerMsa), 2)
                        x.Seber = QSSHPNET.QDBISignedNumToVar(New String(Me.sHPInt.Seber), 2)
                        x.AdoptionBen = QSSHPNET.QDBISignedNumToVar(New String(Me.sHPInt.AdoptionBen), 2)
                        x.HireExemWages = QSSHPNET.QDBISignedNumToVar(New String(Me.sHPInt.HireExemWages), 2)
                        x.EmployerHealth = QSSHPNET.QDBISignedNumToVar(New String(Me.sHPInt.EmployerHealth), 2)
                        x.Roth457b = QSSHPNET.QDBISignedNumToVar(New String(Me.sHPInt.Roth457b), 2)
                        x.EmployerHealthAdj = QSSHPNET.QDBISignedNumToVar(New String(Me.sHPInt.EmployerHealthAdj), 2)
                        x.StateNtxGross = QSSHPNET.QDBISignedNumToVar(New String(Me.sHPInt.StateNtxGross), 2)
                        x.StateOtherNtx = QSSHPNET.QDBISignedNumToVar(New String(Me.sHPInt.StateOtherNtx), 2)
                        ' This uses the same slot mapping as the QDBI branch: RfuAmt_1 through
                        ' RfuAmt_4 fill the zero-based slots 0 through 3.
                        x.RfuAmt(0) = QSSHPNET.QDBISignedNumToVar(New String(Me.sHPInt.RfuAmt_1), 2)
                        x.RfuAmt(1) = QSSHPNET.QDBISignedNumToVar(New String(Me.sHPInt.RfuAmt_2), 2)
                        x.RfuAmt(2) = QSSHPNET.QDBISignedNumToVar(New String(Me.sHPInt.RfuAmt_3), 2)
                        x.RfuAmt(3) = QSSHPNET.QDBISignedNumToVar(New String(Me.sHPInt.RfuAmt_4), 2)
                        x.SsnChgDiSsn = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.SsnChgDiSsn))
                        ' ActualSsn is again read as an unsigned number with scale 0, while
                        ' SsnChgDiSsn just above it stays text.
                        x.ActualSsn = QSSHPNET.HPUnsignedNumToVar(New String(Me.sHPInt.ActualSsn), 0)
                        x.FaUseFlag = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.FaUseFlag))
                        x.FaStateProvince = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.FaStateProvince))
                        x.FaPostalCode = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.FaPostalCode))
                        x.FaCountryCode = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.FaCountryCode))
                        x.FaCountryName = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.FaCountryName))
                        ' Rfu closes the HP layout, leaving x fully assigned for this branch,
                        ' Filler included.
                        x.Rfu = QSSHPNET.HPStrToVBStr(New String(Me.sHPInt.Rfu))
                End Select
                ' This line is reached only when every conversion in the chosen branch has
                ' succeeded. The caller receives the new x, not the receiver.
                Return x
            Catch ex As Exception
                ' The message box is shown before the exception is raised. Execution waits here
                ' until the user dismisses it, and only then does control reach the Throw.
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>W2REC17.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                ' The new ApplicationException carries the original message and stack trace only
                ' as text inside its own message; ex is not passed as the inner exception. Callers
                ' therefore see the ApplicationException type and must read the text to learn the
                ' original cause.
                Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>W2REC17.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function

    End Structure

#End Region

End Class
