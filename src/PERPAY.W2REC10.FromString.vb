Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY

    Partial Public Structure W2REC10
        Implements TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Parses one fixed-width record into a new W2REC10 using the layout named by
        ''' DataFormatString, and returns it. The format name is upper-cased and trimmed before
        ''' matching, so "qdbi " selects the QDBI layout. Any other value, including a blank or
        ''' misspelt name, falls through to the HP layout without any error.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As W2REC10
            ' Everything from building result to the last assignment sits inside this Try. An
            ' exception from either layout parser, a decoder helper or a conversion therefore
            ' abandons the half-filled result, and the caller never receives a record with some
            ' fields parsed and the rest left at their defaults.
            Try
                ' Every field that a branch below does not assign keeps the value this constructor
                ' gives it. For example, Filler is set only in the HP branch, so a QDBI record
                ' carries the constructor's Filler.
                Dim result As New W2REC10(Nothing)

                ' Only the exact name QDBI is tested here. Adding a new layout means adding a Case
                ' before Case Else, or its records will be read with the HP layout.
                Select Case Trim(UCase(DataFormatString))
                    ' A Nothing format name also reaches Case Else, because Visual Basic compares
                    ' Nothing as an empty string. Upper-casing before the match gives the same
                    ' choice whether the project uses Option Compare Binary or Text, so "Qdbi" and
                    ' "QDBI" both pick this branch.
                    Case "QDBI"
                        ' sQDBIInt is not a local variable. The parsed layout stays in it after
                        ' this call returns and is overwritten by the next QDBI call.
                        sQDBIInt = sQDBIInt.FromString(str)
                        ' In this layout DiNo is passed through DeflateString, but the HP branch
                        ' reads it with HPStrToVBStr. The two branches store this field
                        ' differently, so change them together. The same applies to ControlDi.
                        result.DiNo = QSSHPNET.DeflateString(New String(sQDBIInt.DiNo), 2, "0", True)
                        ' CInt raises OverflowException for values above 2,147,483,647. A
                        ' ten-digit number here fails the whole record through the Catch block
                        ' below, not just this field. The same limit applies to ExtrefNo and, in
                        ' the HP branch, to Filler.
                        result.Ssn = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.Ssn), 0))
                        ' Like most text fields in this method, EmpType goes through HPStrToVBStr
                        ' in both branches. Each New String call first turns the layout's
                        ' character-array field into a String, so the helper receives text whose
                        ' length matches that array.
                        result.EmpType = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EmpType))
                        ' CInt does not truncate a fractional value. It rounds to the nearest
                        ' integer and, on a tie, to the even one, so 2.5 becomes 2 and 3.5 becomes
                        ' 4.
                        result.ExtrefNo = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.ExtrefNo), 0))
                        result.TaxYear = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.TaxYear))
                        ' DateChanged is the only field in either branch read through
                        ' HPUnsignedNumToVBDate. Both branches call it the same way, so a change
                        ' to how dates are decoded belongs in that helper rather than in one
                        ' branch here.
                        result.DateChanged = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.DateChanged))
                        ' From LastName to EmpInfoRfu each field is converted by the same call in
                        ' both branches. Any difference between the layouts for these fields comes
                        ' from where sQDBIInt.FromString and sHPInt.FromString take them from str,
                        ' not from this code.
                        result.LastName = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.LastName))
                        result.FirstName = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FirstName))
                        result.Mi = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Mi))
                        result.Suffix = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Suffix))
                        result.Street = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Street))
                        result.City = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.City))
                        result.State = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.State))
                        ' ZipCode, ZipDash and ZipExt are kept as three separate values. Nothing
                        ' here joins them or checks that ZipDash is filled when ZipExt is.
                        result.ZipCode = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.ZipCode))
                        result.ZipDash = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.ZipDash))
                        result.ZipExt = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.ZipExt))
                        ' PcNo through EmpInfoRfu are copied as text with no check on their
                        ' content, so an unexpected code in the record passes through unchanged.
                        result.PcNo = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PcNo))
                        result.RetSystem = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.RetSystem))
                        result.PayLoc = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PayLoc))
                        result.PayLoc2 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PayLoc2))
                        ' BirthYear is kept as text, so it is not range-checked, and a blank year
                        ' passes through as whatever HPStrToVBStr returns for it.
                        result.BirthYear = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BirthYear))
                        result.ExemSit = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.ExemSit))
                        result.EmpInfoRfu = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EmpInfoRfu))

                        ' ControlDi is deflated the same way as DiNo above. Keep the two calls
                        ' matching if either one changes.
                        result.ControlDi = QSSHPNET.DeflateString(New String(sQDBIInt.ControlDi), 2, "0", True)
                        ' Unlike ControlDi just above, ControlSeq is read with HPStrToVBStr in
                        ' both layouts, so only the ControlDi half of this pair differs between
                        ' the branches.
                        result.ControlSeq = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.ControlSeq))
                        ' StateCode is text and is not checked against State above, so the two can
                        ' disagree without any error.
                        result.StateCode = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.StateCode))
                        ' HandEnteredFlag through FlagRfu are flags stored as text. Nothing here
                        ' turns them into Boolean values, so they reach the caller as the
                        ' characters HPStrToVBStr returns.
                        result.HandEnteredFlag = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.HandEnteredFlag))
                        result.RetFlag = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.RetFlag))
                        result.SsnFlag = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.SsnFlag))
                        result.W23pSlFlag = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.W23pSlFlag))
                        result.RetplanFlag = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.RetplanFlag))
                        result.StatEmployee = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.StatEmployee))
                        result.RecordSource = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.RecordSource))
                        ' StateGrossIsValid is only copied. It is not checked against StateGross,
                        ' which is assigned further down from its own field.
                        result.StateGrossIsValid = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.StateGrossIsValid))
                        result.SuffixIsValid = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.SuffixIsValid))
                        result.FlagRfu = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FlagRfu))
                        result.FedGross = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.FedGross), 2))
                        result.FicaGross = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.FicaGross), 2))
                        result.Fica = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Fica), 2))
                        result.MedicareGross = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.MedicareGross), 2))
                        result.Medicare = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Medicare), 2))
                        ' Amounts are stored as Double, which cannot hold most decimal fractions
                        ' exactly: 0.1 plus 0.2 gives 0.30000000000000004. Totals built from these
                        ' fields need rounding before they are compared.
                        result.Fit = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Fit), 2))
                        result.Sit = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Sit), 2))
                        result.Sdi = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Sdi), 2))
                        result.Eic = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Eic), 2))
                        result.CarAmount = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.CarAmount), 2))
                        result.FringeOther = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.FringeOther), 2))
                        result.NtxGross = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.NtxGross), 2))
                        result.Gli = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Gli), 2))
                        result.Sui = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Sui), 2))
                        result.NqpNon457 = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.NqpNon457), 2))
                        result.Nqp457 = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Nqp457), 2))
                        result.Eme = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Eme), 2))
                        ' StateGross is decoded here whatever StateGrossIsValid holds, because the
                        ' flag and the amount are independent assignments.
                        result.StateGross = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.StateGross), 2))
                        result.RetAddBack = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.RetAddBack), 2))
                        result.DepCare = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.DepCare), 2))
                        ' The suffixes 1 and 2 are the only link between these amounts and
                        ' LocalCode1 and LocalCode2 below. No code here checks that an amount has
                        ' a matching code.
                        result.LocalGross1 = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.LocalGross1), 2))
                        result.LocalTax1 = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.LocalTax1), 2))
                        result.LocalGross2 = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.LocalGross2), 2))
                        result.LocalTax2 = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.LocalTax2), 2))
                        ' Text codes are interleaved with the amounts in the same order in both
                        ' branches. No assignment depends on another, so their order can change,
                        ' but every one must stay before Return.
                        result.LocalCode1 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.LocalCode1))
                        result.LocalCode2 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.LocalCode2))
                        ' DcCode is followed by DcEmpe and DcEmpr, and AddDcCode1 to AddDcCode3
                        ' repeat that pattern of one code and two amounts three times. A fourth
                        ' group would need new fields in W2REC10 and new assignments in both
                        ' branches here.
                        result.DcCode = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.DcCode))
                        ' DcEmpe and DcEmpr are decoded even when DcCode is blank. An empty code
                        ' neither zeroes nor skips its amounts.
                        result.DcEmpe = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.DcEmpe), 2))
                        result.DcEmpr = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.DcEmpr), 2))
                        result.AddDcCode1 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.AddDcCode1))
                        result.AddDcEmpe1 = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.AddDcEmpe1), 2))
                        result.AddDcEmpr1 = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.AddDcEmpr1), 2))
                        result.AddDcCode2 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.AddDcCode2))
                        result.AddDcEmpe2 = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.AddDcEmpe2), 2))
                        result.AddDcEmpr2 = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.AddDcEmpr2), 2))
                        result.AddDcCode3 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.AddDcCode3))
                        result.AddDcEmpe3 = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.AddDcEmpe3), 2))
                        result.AddDcEmpr3 = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.AddDcEmpr3), 2))
                        ' SickPay through UncollMedi are plain amounts, each decoded with scale 2
                        ' like every other amount in this method.
                        result.SickPay = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.SickPay), 2))
                        result.Ret1Ts = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Ret1Ts), 2))
                        result.Ret2Ts = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Ret2Ts), 2))
                        result.Ret3Ts = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Ret3Ts), 2))
                        result.Section125 = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Section125), 2))
                        result.OtherNtx = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.OtherNtx), 2))
                        ' UncollOasdi and UncollMedi are decoded like the other amounts, and
                        ' nothing here relates them to Fica or Medicare.
                        result.UncollOasdi = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.UncollOasdi), 2))
                        result.UncollMedi = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.UncollMedi), 2))
                        ' CityCode1 and CityCode2 are assigned before their amounts, the reverse
                        ' of the local fields above. This makes no difference to the result, since
                        ' each assignment stands alone.
                        result.CityCode1 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.CityCode1))
                        result.CityCode2 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.CityCode2))
                        result.CityGross1 = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.CityGross1), 2))
                        result.CityTax1 = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.CityTax1), 2))
                        result.CityGross2 = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.CityGross2), 2))
                        result.CityTax2 = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.CityTax2), 2))
                        ' FitAddbackGross and SitAddbackGross are read from their own fields.
                        ' Nothing here computes either one from FedGross, StateGross or each
                        ' other.
                        result.FitAddbackGross = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.FitAddbackGross), 2))
                        result.EmployerHsa = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.EmployerHsa), 2))
                        result.SitAddbackGross = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.SitAddbackGross), 2))
                        result.Roth401k = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Roth401k), 2))
                        result.Roth403b = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Roth403b), 2))
                        result.EmployerMsa = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.EmployerMsa), 2))
                        result.Seber = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Seber), 2))
                        ' AdoptionBen is the last named amount. The ten numbered amounts that
                        ' follow go into the RfuAmt array instead of separate fields.
                        result.AdoptionBen = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.AdoptionBen), 2))
                        ' RfuAmt indexes 0 to 9 take RfuAmt_1 to RfuAmt_10. The array given by the
                        ' constructor must hold at least ten elements, or these assignments raise
                        ' IndexOutOfRangeException and the record fails.
                        result.RfuAmt(0) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.RfuAmt_1), 2))
                        ' The index is one less than the field's suffix: RfuAmt_1 goes to 0,
                        ' RfuAmt_5 to 4 and RfuAmt_10 to 9. Elements past index 9, if the array
                        ' has them, keep whatever the constructor put there.
                        result.RfuAmt(1) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.RfuAmt_2), 2))
                        result.RfuAmt(2) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.RfuAmt_3), 2))
                        result.RfuAmt(3) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.RfuAmt_4), 2))
                        result.RfuAmt(4) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.RfuAmt_5), 2))
                        result.RfuAmt(5) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.RfuAmt_6), 2))
                        result.RfuAmt(6) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.RfuAmt_7), 2))
                        result.RfuAmt(7) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.RfuAmt_8), 2))
                        result.RfuAmt(8) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.RfuAmt_9), 2))
                        result.RfuAmt(9) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.RfuAmt_10), 2))
                        ' Rfu is the last field read in this layout, and it is text, unlike the
                        ' RfuAmt amounts before it.
                        result.Rfu = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Rfu))

                    ' This is the HP layout. It is used for every format name other than QDBI, as
                    ' described at the Select.
                    Case Else
                        ' sHPInt is not a local variable either. It keeps the last HP-layout
                        ' record parsed, just as sQDBIInt does for the QDBI layout.
                        sHPInt = sHPInt.FromString(str)
                        ' In this layout DiNo is plain text with no deflating, unlike the QDBI
                        ' branch.
                        result.DiNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.DiNo))
                        ' Filler is read only in this layout. The QDBI branch leaves it at the
                        ' constructor's value.
                        result.Filler = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.Filler), 0))
                        ' Any nine-digit Ssn fits CInt, because the largest, 999,999,999, is below
                        ' Int32's 2,147,483,647. Only ten-digit values from 2,147,483,648 up raise
                        ' the overflow.
                        result.Ssn = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.Ssn), 0))
                        ' From EmpType to FlagRfu this branch uses the same calls as the QDBI
                        ' branch. Among the fields before the amounts, only DiNo, Filler and
                        ' ControlDi are handled differently.
                        result.EmpType = QSSHPNET.HPStrToVBStr(New String(sHPInt.EmpType))
                        ' ExtrefNo uses the same CInt conversion as Ssn, so the nine-digit example
                        ' above holds for it too, and a fractional value is rounded to even, not
                        ' truncated.
                        result.ExtrefNo = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.ExtrefNo), 0))
                        result.TaxYear = QSSHPNET.HPStrToVBStr(New String(sHPInt.TaxYear))
                        result.DateChanged = QSSHPNET.HPUnsignedNumToVBDate(New String(sHPInt.DateChanged))
                        result.LastName = QSSHPNET.HPStrToVBStr(New String(sHPInt.LastName))
                        result.FirstName = QSSHPNET.HPStrToVBStr(New String(sHPInt.FirstName))
                        result.Mi = QSSHPNET.HPStrToVBStr(New String(sHPInt.Mi))
                        result.Suffix = QSSHPNET.HPStrToVBStr(New String(sHPInt.Suffix))
                        result.Street = QSSHPNET.HPStrToVBStr(New String(sHPInt.Street))
                        result.City = QSSHPNET.HPStrToVBStr(New String(sHPInt.City))
                        result.State = QSSHPNET.HPStrToVBStr(New String(sHPInt.State))
                        result.ZipCode = QSSHPNET.HPStrToVBStr(New String(sHPInt.ZipCode))
                        result.ZipDash = QSSHPNET.HPStrToVBStr(New String(sHPInt.ZipDash))
                        result.ZipExt = QSSHPNET.HPStrToVBStr(New String(sHPInt.ZipExt))
                        result.PcNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.PcNo))
                        result.RetSystem = QSSHPNET.HPStrToVBStr(New String(sHPInt.RetSystem))
                        result.PayLoc = QSSHPNET.HPStrToVBStr(New String(sHPInt.PayLoc))
                        result.PayLoc2 = QSSHPNET.HPStrToVBStr(New String(sHPInt.PayLoc2))
                        result.BirthYear = QSSHPNET.HPStrToVBStr(New String(sHPInt.BirthYear))
                        result.ExemSit = QSSHPNET.HPStrToVBStr(New String(sHPInt.ExemSit))
                        result.EmpInfoRfu = QSSHPNET.HPStrToVBStr(New String(sHPInt.EmpInfoRfu))

                        ' ControlDi is plain text here, matching DiNo in this branch.
                        result.ControlDi = QSSHPNET.HPStrToVBStr(New String(sHPInt.ControlDi))
                        result.ControlSeq = QSSHPNET.HPStrToVBStr(New String(sHPInt.ControlSeq))
                        result.StateCode = QSSHPNET.HPStrToVBStr(New String(sHPInt.StateCode))
                        result.HandEnteredFlag = QSSHPNET.HPStrToVBStr(New String(sHPInt.HandEnteredFlag))
                        result.RetFlag = QSSHPNET.HPStrToVBStr(New String(sHPInt.RetFlag))
                        result.SsnFlag = QSSHPNET.HPStrToVBStr(New String(sHPInt.SsnFlag))
                        result.W23pSlFlag = QSSHPNET.HPStrToVBStr(New String(sHPInt.W23pSlFlag))
                        result.RetplanFlag = QSSHPNET.HPStrToVBStr(New String(sHPInt.RetplanFlag))
                        result.StatEmployee = QSSHPNET.HPStrToVBStr(New String(sHPInt.StatEmployee))
                        result.RecordSource = QSSHPNET.HPStrToVBStr(New String(sHPInt.RecordSource))
                        result.StateGrossIsValid = QSSHPNET.HPStrToVBStr(New String(sHPInt.StateGrossIsValid))
                        result.SuffixIsValid = QSSHPNET.HPStrToVBStr(New String(sHPInt.SuffixIsValid))
                        result.FlagRfu = QSSHPNET.HPStrToVBStr(New String(sHPInt.FlagRfu))
                        ' Amounts in this layout use the same signed decoder and the same scale of
                        ' 2 as the QDBI branch. The field list from here to the end matches the
                        ' QDBI branch one for one. A field added to one branch must be added to
                        ' the other, or records in the other layout keep the constructor's value
                        ' for it.
                        result.FedGross = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sHPInt.FedGross), 2))
                        ' Both branches end with the same run of amount assignments, so when
                        ' editing, compare the two runs field by field. A field assigned in only
                        ' one branch compiles without complaint.
                        result.FicaGross = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sHPInt.FicaGross), 2))
                        result.Fica = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sHPInt.Fica), 2))
                        result.MedicareGross = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sHPInt.MedicareGross), 2))
                        result.Medicare = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sHPInt.Medicare), 2))
                        result.Fit = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sHPInt.Fit), 2))
                        result.Sit = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sHPInt.Sit), 2))
                        result.Sdi = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sHPInt.Sdi), 2))
                        result.Eic = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sHPInt.Eic), 2))
                        result.CarAmount = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sHPInt.CarAmount), 2))
                        result.FringeOther = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sHPInt.FringeOther), 2))
                        result.NtxGross = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sHPInt.NtxGross), 2))
                        result.Gli = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sHPInt.Gli), 2))
                        result.Sui = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sHPInt.Sui), 2))
                        result.NqpNon457 = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sHPInt.NqpNon457), 2))
                        result.Nqp457 = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sHPInt.Nqp457), 2))
                        result.Eme = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sHPInt.Eme), 2))
                        result.StateGross = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sHPInt.StateGross), 2))
                        result.RetAddBack = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sHPInt.RetAddBack), 2))
                        result.DepCare = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sHPInt.DepCare), 2))
                        result.LocalGross1 = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sHPInt.LocalGross1), 2))
                        result.LocalTax1 = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sHPInt.LocalTax1), 2))
                        result.LocalGross2 = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sHPInt.LocalGross2), 2))
                        result.LocalTax2 = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sHPInt.LocalTax2), 2))
                        result.LocalCode1 = QSSHPNET.HPStrToVBStr(New String(sHPInt.LocalCode1))
                        result.LocalCode2 = QSSHPNET.HPStrToVBStr(New String(sHPInt.LocalCode2))
                        result.DcCode = QSSHPNET.HPStrToVBStr(New String(sHPInt.DcCode))
                        result.DcEmpe = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sHPInt.DcEmpe), 2))
                        result.DcEmpr = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sHPInt.DcEmpr), 2))
                        result.AddDcCode1 = QSSHPNET.HPStrToVBStr(New String(sHPInt.AddDcCode1))
                        result.AddDcEmpe1 = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sHPInt.AddDcEmpe1), 2))
                        result.AddDcEmpr1 = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sHPInt.AddDcEmpr1), 2))
                        result.AddDcCode2 = QSSHPNET.HPStrToVBStr(New String(sHPInt.AddDcCode2))
                        result.AddDcEmpe2 = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sHPInt.AddDcEmpe2), 2))
                        result.AddDcEmpr2 = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sHPInt.AddDcEmpr2), 2))
                        result.AddDcCode3 = QSSHPNET.HPStrToVBStr(New String(sHPInt.AddDcCode3))
                        result.AddDcEmpe3 = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sHPInt.AddDcEmpe3), 2))
                        result.AddDcEmpr3 = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sHPInt.AddDcEmpr3), 2))
                        result.SickPay = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sHPInt.SickPay), 2))
                        result.Ret1Ts = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sHPInt.Ret1Ts), 2))
                        result.Ret2Ts = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sHPInt.Ret2Ts), 2))
                        result.Ret3Ts = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sHPInt.Ret3Ts), 2))
                        result.Section125 = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sHPInt.Section125), 2))
                        result.OtherNtx = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sHPInt.OtherNtx), 2))
                        result.UncollOasdi = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sHPInt.UncollOasdi), 2))
                        result.UncollMedi = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sHPInt.UncollMedi), 2))
                        result.CityCode1 = QSSHPNET.HPStrToVBStr(New String(sHPInt.CityCode1))
                        result.CityCode2 = QSSHPNET.HPStrToVBStr(New String(sHPInt.CityCode2))
                        result.CityGross1 = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sHPInt.CityGross1), 2))
                        result.CityTax1 = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sHPInt.CityTax1), 2))
                        result.CityGross2 = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sHPInt.CityGross2), 2))
                        result.CityTax2 = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sHPInt.CityTax2), 2))
                        result.FitAddbackGross = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sHPInt.FitAddbackGross), 2))
                        result.EmployerHsa = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sHPInt.EmployerHsa), 2))
                        result.SitAddbackGross = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sHPInt.SitAddbackGross), 2))
                        result.Roth401k = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sHPInt.Roth401k), 2))
                        result.Roth403b = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sHPInt.Roth403b), 2))
                        result.EmployerMsa = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sHPInt.EmployerMsa), 2))
                        result.Seber = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sHPInt.Seber), 2))
                        ' AdoptionBen closes the named amounts here as in the QDBI branch, and the
                        ' RfuAmt array and Rfu follow in the same order.
                        result.AdoptionBen = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sHPInt.AdoptionBen), 2))
                        ' The same ten-element rule for RfuAmt applies as in the QDBI branch.
                        result.RfuAmt(0) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sHPInt.RfuAmt_1), 2))
                        ' The suffix-to-index rule is the same here, so RfuAmt_2 goes to index 1.
                        result.RfuAmt(1) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sHPInt.RfuAmt_2), 2))
                        result.RfuAmt(2) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sHPInt.RfuAmt_3), 2))
                        result.RfuAmt(3) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sHPInt.RfuAmt_4), 2))
                        result.RfuAmt(4) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sHPInt.RfuAmt_5), 2))
                        result.RfuAmt(5) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sHPInt.RfuAmt_6), 2))
                        result.RfuAmt(6) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sHPInt.RfuAmt_7), 2))
                        result.RfuAmt(7) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sHPInt.RfuAmt_8), 2))
                        result.RfuAmt(8) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sHPInt.RfuAmt_9), 2))
                        ' RfuAmt_10 goes to index 9, the last index assigned. With an array of
                        ' exactly ten elements this fills it completely.
                        result.RfuAmt(9) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sHPInt.RfuAmt_10), 2))
                        ' Rfu is the last assignment in this branch. After it, control leaves the
                        ' Select and result is returned.
                        result.Rfu = QSSHPNET.HPStrToVBStr(New String(sHPInt.Rfu))
                End Select

                ' W2REC10 is a structure, so the caller receives its own copy of the filled
                ' record.
                Return result
            Catch ex As Exception
                ' MsgBox waits until the user closes it, and only then is the exception raised.
                ' The caller therefore sees the failure only after the dialog is dismissed.
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>W2REC10.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                ' The new ApplicationException does not set the caught exception as its
                ' InnerException. Callers cannot catch by the original type, such as
                ' OverflowException or IndexOutOfRangeException. They get only its message and
                ' stack trace, carried as text inside this message.
                Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>W2REC10.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function

    End Structure

End Class
