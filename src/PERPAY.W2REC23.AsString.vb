' Turns one W2REC23 record into a single fixed-layout string, in one of two layouts picked by the
' format name the caller passes. Each branch copies the structure's members one by one into a
' layout member, sQDBIInt or sHPInt, through the QSSHPNet converters, then returns that member's
' own AsString. Null text members become blanks of the same width, so a sparse record still fills
' every slot. Both layout members live on the structure, so each call overwrites what the previous
' call left there. Any exception is shown in a message box and then raised again as an
' ApplicationException, so a caller never gets a partial string.
Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase
Imports System.Data.OleDb

Partial Public Class PERPAY

    Partial Public Structure W2REC23
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' The result is set by assigning to the function name, not by Return, so control runs on
        ''' to End Select after the assignment. Each of the two branches either assigns a result or
        ''' throws. With Option Strict Off, the member values go to the converters without explicit
        ''' casts, so any narrowing or type conversion happens at run time inside those calls.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.AsString

            ' The format name is upper-cased and trimmed before matching. So "qdbi", "QDBI " and "
            ' Qdbi" all pick the first branch. Every other value, including an empty string or a
            ' misspelling, falls through to Case Else. A wrong format name therefore silently
            ' yields the other layout instead of an error.
            Select Case Trim(UCase(DataFormatString))

                ' This layout writes into sQDBIInt, and it differs from the other layout in how
                ' DiNo is laid out.
                Case "QDBI"

                    ' The Try covers the whole branch. A failure on any member stops the copy at
                    ' that point, so members assigned before it keep their new values in sQDBIInt
                    ' while later ones keep whatever the last call stored.
                    Try

                        ' Inside this With block, each dotted target is a member of sQDBIInt, and
                        ' each Me-qualified or bare name on the right is read from this W2REC23.
                        ' The two sides share member names but are different objects.
                        With sQDBIInt
                            ' DiNo goes through InflateString with width 3 and fill character "0"
                            ' as one member here. The other layout instead splits it into DiNo and
                            ' a separate Filler, passing widths 2 and 1, which add up to the same
                            ' 3.
                            .DiNo = QSSHPNet.InflateString(Me.DiNo, 3, "0", False)

                            ' Ssn is passed to the unsigned numeric converter with 9 and 0, the
                            ' same arguments used for ActualSsn further down, so both come out in
                            ' the same form.
                            .Ssn = QSSHPNet.VarToHPUnsignedNum(Me.Ssn, 9, 0)

                            ' This is the pattern for text members: test for Nothing first,
                            ' because calling PadRight on a null string would throw a
                            ' NullReferenceException. For example, EmpType = "" pads to " ", which
                            ' is the same as the Space(1) used for Nothing, so empty and null give
                            ' identical output.
                            If EmpType IsNot Nothing Then
                                .EmpType = QSSHPNet.VBStrToHPStr(Me.EmpType.PadRight(1), 1)
                            Else
                                ' The blank is built at exactly the width passed to the converter,
                                ' so the null case hands over a string of the expected length.
                                .EmpType = QSSHPNet.VBStrToHPStr(Space(1), 1)
                            End If

                            ' ExtrefNo is numeric and has no null check here; what happens with an
                            ' empty value is up to VarToHPUnsignedNum.
                            .ExtrefNo = QSSHPNet.VarToHPUnsignedNum(Me.ExtrefNo, 6, 0)
                            ' TaxYear is carried as text, not as a number. PadRight adds trailing
                            ' spaces, not leading zeros, so "23" becomes "23" followed by two
                            ' spaces, not "0023".
                            If TaxYear IsNot Nothing Then
                                .TaxYear = QSSHPNet.VBStrToHPStr(Me.TaxYear.PadRight(4), 4)
                            Else
                                .TaxYear = QSSHPNet.VBStrToHPStr(Space(4), 4)
                            End If
                            ' DateChanged is the one member passed through VBDateToHPUnsignedNum,
                            ' with no width arguments and no null test; the outer parentheses only
                            ' group the call.
                            .DateChanged = (QSSHPNET.VBDateToHPUnsignedNum(DateChanged))
                            If LastName IsNot Nothing Then
                                ' PadRight(20) guarantees at least 20 characters but never
                                ' shortens. "ABC" becomes "ABC" plus 17 spaces, while a
                                ' 25-character name stays 25 characters long, and what happens to
                                ' the extra five is up to VBStrToHPStr with its width of 20.
                                .LastName = QSSHPNet.VBStrToHPStr(Me.LastName.PadRight(20), 20)
                            Else
                                .LastName = QSSHPNet.VBStrToHPStr(Space(20), 20)
                            End If
                            If FirstName IsNot Nothing Then
                                ' FirstName is padded to 12, separately from LastName, so the two
                                ' parts of a name are never combined here.
                                .FirstName = QSSHPNet.VBStrToHPStr(Me.FirstName.PadRight(12), 12)
                            Else
                                .FirstName = QSSHPNet.VBStrToHPStr(Space(12), 12)
                            End If
                            If Mi IsNot Nothing Then
                                ' Mi gets two positions, not one, so a single initial such as "Q"
                                ' is stored as "Q" followed by one space.
                                .Mi = QSSHPNet.VBStrToHPStr(Me.Mi.PadRight(2), 2)
                            Else
                                .Mi = QSSHPNet.VBStrToHPStr(Space(2), 2)
                            End If
                            If Suffix IsNot Nothing Then
                                ' Suffix is padded to 4 and is independent of the SuffixIsValid
                                ' flag set further down; this method does not check one against
                                ' the other.
                                .Suffix = QSSHPNet.VBStrToHPStr(Me.Suffix.PadRight(4), 4)
                            Else
                                .Suffix = QSSHPNet.VBStrToHPStr(Space(4), 4)
                            End If
                            If Street IsNot Nothing Then
                                ' The street line is padded to 30; any street data beyond one line
                                ' has no other slot in this layout.
                                .Street = QSSHPNet.VBStrToHPStr(Me.Street.PadRight(30), 30)
                            Else
                                .Street = QSSHPNet.VBStrToHPStr(Space(30), 30)
                            End If
                            If City IsNot Nothing Then
                                ' City takes 18 positions, and State, next, takes 2.
                                .City = QSSHPNet.VBStrToHPStr(Me.City.PadRight(18), 18)
                            Else
                                .City = QSSHPNet.VBStrToHPStr(Space(18), 18)
                            End If
                            If State IsNot Nothing Then
                                .State = QSSHPNet.VBStrToHPStr(Me.State.PadRight(2), 2)
                            Else
                                .State = QSSHPNet.VBStrToHPStr(Space(2), 2)
                            End If
                            If ZipCode IsNot Nothing Then
                                ' The postal code comes in three separately padded members:
                                ' ZipCode 5, ZipDash 1 and ZipExt 4. A caller holding "12345-6789"
                                ' must split it first. With only ZipCode "12345" set, the dash and
                                ' extension slots become one and four spaces.
                                .ZipCode = QSSHPNet.VBStrToHPStr(Me.ZipCode.PadRight(5), 5)
                            Else
                                .ZipCode = QSSHPNet.VBStrToHPStr(Space(5), 5)
                            End If
                            If ZipDash IsNot Nothing Then
                                ' ZipDash is stored as given; nothing here inserts a dash when
                                ' ZipExt is filled in.
                                .ZipDash = QSSHPNet.VBStrToHPStr(Me.ZipDash.PadRight(1), 1)
                            Else
                                .ZipDash = QSSHPNet.VBStrToHPStr(Space(1), 1)
                            End If
                            If ZipExt IsNot Nothing Then
                                .ZipExt = QSSHPNet.VBStrToHPStr(Me.ZipExt.PadRight(4), 4)
                            Else
                                .ZipExt = QSSHPNet.VBStrToHPStr(Space(4), 4)
                            End If
                            If PcNo IsNot Nothing Then
                                ' PcNo and RetSystem are both two-position text codes, padded to 2
                                ' in the same way.
                                .PcNo = QSSHPNet.VBStrToHPStr(Me.PcNo.PadRight(2), 2)
                            Else
                                .PcNo = QSSHPNet.VBStrToHPStr(Space(2), 2)
                            End If
                            If RetSystem IsNot Nothing Then
                                .RetSystem = QSSHPNet.VBStrToHPStr(Me.RetSystem.PadRight(2), 2)
                            Else
                                .RetSystem = QSSHPNet.VBStrToHPStr(Space(2), 2)
                            End If
                            If PayLoc IsNot Nothing Then
                                ' PayLoc and PayLoc2 are padded and converted independently, each
                                ' to width 4.
                                .PayLoc = QSSHPNet.VBStrToHPStr(Me.PayLoc.PadRight(4), 4)
                            Else
                                .PayLoc = QSSHPNet.VBStrToHPStr(Space(4), 4)
                            End If
                            If PayLoc2 IsNot Nothing Then
                                .PayLoc2 = QSSHPNet.VBStrToHPStr(Me.PayLoc2.PadRight(4), 4)
                            Else
                                .PayLoc2 = QSSHPNet.VBStrToHPStr(Space(4), 4)
                            End If
                            If BirthYear IsNot Nothing Then
                                ' BirthYear, like TaxYear, is text padded to 4, so the value is
                                ' not range-checked or zero-filled.
                                .BirthYear = QSSHPNet.VBStrToHPStr(Me.BirthYear.PadRight(4), 4)
                            Else
                                .BirthYear = QSSHPNet.VBStrToHPStr(Space(4), 4)
                            End If
                            If ExemSit IsNot Nothing Then
                                ' ExemSit is a two-position code, padded to 2.
                                .ExemSit = QSSHPNet.VBStrToHPStr(Me.ExemSit.PadRight(2), 2)
                            Else
                                .ExemSit = QSSHPNet.VBStrToHPStr(Space(2), 2)
                            End If
                            If EmpInfoRfu IsNot Nothing Then
                                ' EmpInfoRfu takes 36 positions of text, copied through unchanged
                                ' apart from padding.
                                .EmpInfoRfu = QSSHPNet.VBStrToHPStr(Me.EmpInfoRfu.PadRight(36), 36)
                            Else
                                .EmpInfoRfu = QSSHPNet.VBStrToHPStr(Space(36), 36)
                            End If
                            ' ControlDi is numeric with arguments 3 and 0, while the ControlSeq
                            ' next to it is handled as 5-position text. A non-numeric ControlSeq
                            ' is therefore accepted as is, but ControlDi depends on the numeric
                            ' converter.
                            .ControlDi = QSSHPNet.VarToHPUnsignedNum(Me.ControlDi, 3, 0)
                            If ControlSeq IsNot Nothing Then
                                .ControlSeq = QSSHPNet.VBStrToHPStr(Me.ControlSeq.PadRight(5), 5)
                            Else
                                .ControlSeq = QSSHPNet.VBStrToHPStr(Space(5), 5)
                            End If
                            If StateCode IsNot Nothing Then
                                ' StateCode is a separate two-position member from State above,
                                ' and each is filled from its own source member.
                                .StateCode = QSSHPNet.VBStrToHPStr(Me.StateCode.PadRight(2), 2)
                            Else
                                .StateCode = QSSHPNet.VBStrToHPStr(Space(2), 2)
                            End If
                            If HandEnteredFlag IsNot Nothing Then
                                ' Each of the one-position flags from here to SsnChgFlag is padded
                                ' to 1. A multi-character value such as "YES" stays three
                                ' characters after PadRight(1), so only VBStrToHPStr's width of 1
                                ' limits it.
                                .HandEnteredFlag = QSSHPNet.VBStrToHPStr(Me.HandEnteredFlag.PadRight(1), 1)
                            Else
                                .HandEnteredFlag = QSSHPNet.VBStrToHPStr(Space(1), 1)
                            End If
                            If RetFlag IsNot Nothing Then
                                .RetFlag = QSSHPNet.VBStrToHPStr(Me.RetFlag.PadRight(1), 1)
                            Else
                                .RetFlag = QSSHPNet.VBStrToHPStr(Space(1), 1)
                            End If
                            If SsnFlag IsNot Nothing Then
                                .SsnFlag = QSSHPNet.VBStrToHPStr(Me.SsnFlag.PadRight(1), 1)
                            Else
                                .SsnFlag = QSSHPNet.VBStrToHPStr(Space(1), 1)
                            End If
                            If W23pSlFlag IsNot Nothing Then
                                .W23pSlFlag = QSSHPNet.VBStrToHPStr(Me.W23pSlFlag.PadRight(1), 1)
                            Else
                                .W23pSlFlag = QSSHPNet.VBStrToHPStr(Space(1), 1)
                            End If
                            If RetplanFlag IsNot Nothing Then
                                .RetplanFlag = QSSHPNet.VBStrToHPStr(Me.RetplanFlag.PadRight(1), 1)
                            Else
                                .RetplanFlag = QSSHPNet.VBStrToHPStr(Space(1), 1)
                            End If
                            If StatEmployee IsNot Nothing Then
                                .StatEmployee = QSSHPNet.VBStrToHPStr(Me.StatEmployee.PadRight(1), 1)
                            Else
                                .StatEmployee = QSSHPNet.VBStrToHPStr(Space(1), 1)
                            End If
                            If RecordSource IsNot Nothing Then
                                ' RecordSource is copied like the other flags; this method does
                                ' not read it to choose a layout or change any other member.
                                .RecordSource = QSSHPNet.VBStrToHPStr(Me.RecordSource.PadRight(1), 1)
                            Else
                                .RecordSource = QSSHPNet.VBStrToHPStr(Space(1), 1)
                            End If
                            If StateGrossIsValid IsNot Nothing Then
                                ' StateGrossIsValid is written as given, with no check against the
                                ' StateGross amount set below.
                                .StateGrossIsValid = QSSHPNet.VBStrToHPStr(Me.StateGrossIsValid.PadRight(1), 1)
                            Else
                                .StateGrossIsValid = QSSHPNet.VBStrToHPStr(Space(1), 1)
                            End If
                            If SuffixIsValid IsNot Nothing Then
                                .SuffixIsValid = QSSHPNet.VBStrToHPStr(Me.SuffixIsValid.PadRight(1), 1)
                            Else
                                .SuffixIsValid = QSSHPNet.VBStrToHPStr(Space(1), 1)
                            End If
                            If SuppressW2Print IsNot Nothing Then
                                ' SuppressW2Print is copied like the other flags and does not
                                ' change what this method writes.
                                .SuppressW2Print = QSSHPNet.VBStrToHPStr(Me.SuppressW2Print.PadRight(1), 1)
                            Else
                                .SuppressW2Print = QSSHPNet.VBStrToHPStr(Space(1), 1)
                            End If
                            If SsnChgFlag IsNot Nothing Then
                                .SsnChgFlag = QSSHPNet.VBStrToHPStr(Me.SsnChgFlag.PadRight(1), 1)
                            Else
                                .SsnChgFlag = QSSHPNet.VBStrToHPStr(Space(1), 1)
                            End If
                            If FlagRfu IsNot Nothing Then
                                ' FlagRfu takes 9 positions, more than the single-position flags
                                ' above it.
                                .FlagRfu = QSSHPNet.VBStrToHPStr(Me.FlagRfu.PadRight(9), 9)
                            Else
                                .FlagRfu = QSSHPNet.VBStrToHPStr(Space(9), 9)
                            End If
                            ' Each money amount, from here through the RfuAmt group, goes through
                            ' the signed converter with the same 7 and 2, unlike the identifiers
                            ' that use VarToHPUnsignedNum. Any new amount member should use the
                            ' same call and arguments to match its neighbours.
                            .FedGross = QSSHPNet.VarToQDBISignedNum(Me.FedGross, 7, 2)
                            .FicaGross = QSSHPNet.VarToQDBISignedNum(Me.FicaGross, 7, 2)
                            .Fica = QSSHPNet.VarToQDBISignedNum(Me.Fica, 7, 2)
                            .MedicareGross = QSSHPNet.VarToQDBISignedNum(Me.MedicareGross, 7, 2)
                            .Medicare = QSSHPNet.VarToQDBISignedNum(Me.Medicare, 7, 2)
                            .Fit = QSSHPNet.VarToQDBISignedNum(Me.Fit, 7, 2)
                            .Sit = QSSHPNet.VarToQDBISignedNum(Me.Sit, 7, 2)
                            .Sdi = QSSHPNet.VarToQDBISignedNum(Me.Sdi, 7, 2)
                            .Eic = QSSHPNet.VarToQDBISignedNum(Me.Eic, 7, 2)
                            .CarAmount = QSSHPNet.VarToQDBISignedNum(Me.CarAmount, 7, 2)
                            .FringeOther = QSSHPNet.VarToQDBISignedNum(Me.FringeOther, 7, 2)
                            .NtxGross = QSSHPNet.VarToQDBISignedNum(Me.NtxGross, 7, 2)
                            .Gli = QSSHPNet.VarToQDBISignedNum(Me.Gli, 7, 2)
                            .Sui = QSSHPNet.VarToQDBISignedNum(Me.Sui, 7, 2)
                            .NqpNon457 = QSSHPNet.VarToQDBISignedNum(Me.NqpNon457, 7, 2)
                            .Nqp457 = QSSHPNet.VarToQDBISignedNum(Me.Nqp457, 7, 2)
                            .Eme = QSSHPNet.VarToQDBISignedNum(Me.Eme, 7, 2)
                            ' StateGross is copied as its own amount; it is not computed from
                            ' FedGross or any other member here.
                            .StateGross = QSSHPNet.VarToQDBISignedNum(Me.StateGross, 7, 2)
                            .RetAddBack = QSSHPNet.VarToQDBISignedNum(Me.RetAddBack, 7, 2)
                            .DepCare = QSSHPNet.VarToQDBISignedNum(Me.DepCare, 7, 2)
                            ' The two local slots come as gross and tax pairs, with their codes
                            ' set only after all four amounts.
                            .LocalGross1 = QSSHPNet.VarToQDBISignedNum(Me.LocalGross1, 7, 2)
                            .LocalTax1 = QSSHPNet.VarToQDBISignedNum(Me.LocalTax1, 7, 2)
                            .LocalGross2 = QSSHPNet.VarToQDBISignedNum(Me.LocalGross2, 7, 2)
                            .LocalTax2 = QSSHPNet.VarToQDBISignedNum(Me.LocalTax2, 7, 2)
                            ' The order of assignments does not change the output, since each
                            ' targets a named member of the layout. It matters only for which
                            ' members already hold new values if an exception stops the branch
                            ' part way.
                            If LocalCode1 IsNot Nothing Then
                                .LocalCode1 = QSSHPNet.VBStrToHPStr(Me.LocalCode1.PadRight(2), 2)
                            Else
                                .LocalCode1 = QSSHPNet.VBStrToHPStr(Space(2), 2)
                            End If
                            If LocalCode2 IsNot Nothing Then
                                .LocalCode2 = QSSHPNet.VBStrToHPStr(Me.LocalCode2.PadRight(2), 2)
                            Else
                                .LocalCode2 = QSSHPNet.VBStrToHPStr(Space(2), 2)
                            End If
                            ' DcCode is followed by its two amounts, DcEmpe and DcEmpr. The three
                            ' AddDc groups after it repeat the same shape of one code and two
                            ' amounts.
                            If DcCode IsNot Nothing Then
                                .DcCode = QSSHPNet.VBStrToHPStr(Me.DcCode.PadRight(1), 1)
                            Else
                                .DcCode = QSSHPNet.VBStrToHPStr(Space(1), 1)
                            End If
                            .DcEmpe = QSSHPNet.VarToQDBISignedNum(Me.DcEmpe, 7, 2)
                            .DcEmpr = QSSHPNet.VarToQDBISignedNum(Me.DcEmpr, 7, 2)
                            ' These are the first of the AddDc groups numbered 1 to 3. A fourth
                            ' group would need matching members on this structure and on both
                            ' layout members, plus copies in both branches.
                            If AddDcCode1 IsNot Nothing Then
                                .AddDcCode1 = QSSHPNet.VBStrToHPStr(Me.AddDcCode1.PadRight(1), 1)
                            Else
                                .AddDcCode1 = QSSHPNet.VBStrToHPStr(Space(1), 1)
                            End If
                            .AddDcEmpe1 = QSSHPNet.VarToQDBISignedNum(Me.AddDcEmpe1, 7, 2)
                            .AddDcEmpr1 = QSSHPNet.VarToQDBISignedNum(Me.AddDcEmpr1, 7, 2)
                            If AddDcCode2 IsNot Nothing Then
                                .AddDcCode2 = QSSHPNet.VBStrToHPStr(Me.AddDcCode2.PadRight(1), 1)
                            Else
                                .AddDcCode2 = QSSHPNet.VBStrToHPStr(Space(1), 1)
                            End If
                            .AddDcEmpe2 = QSSHPNet.VarToQDBISignedNum(Me.AddDcEmpe2, 7, 2)
                            .AddDcEmpr2 = QSSHPNet.VarToQDBISignedNum(Me.AddDcEmpr2, 7, 2)
                            If AddDcCode3 IsNot Nothing Then
                                .AddDcCode3 = QSSHPNet.VBStrToHPStr(Me.AddDcCode3.PadRight(1), 1)
                            Else
                                .AddDcCode3 = QSSHPNet.VBStrToHPStr(Space(1), 1)
                            End If
                            .AddDcEmpe3 = QSSHPNet.VarToQDBISignedNum(Me.AddDcEmpe3, 7, 2)
                            .AddDcEmpr3 = QSSHPNet.VarToQDBISignedNum(Me.AddDcEmpr3, 7, 2)
                            ' SickPay and the three Ret1Ts to Ret3Ts amounts use the same signed
                            ' conversion as the amounts above.
                            .SickPay = QSSHPNet.VarToQDBISignedNum(Me.SickPay, 7, 2)
                            .Ret1Ts = QSSHPNet.VarToQDBISignedNum(Me.Ret1Ts, 7, 2)
                            .Ret2Ts = QSSHPNet.VarToQDBISignedNum(Me.Ret2Ts, 7, 2)
                            .Ret3Ts = QSSHPNet.VarToQDBISignedNum(Me.Ret3Ts, 7, 2)
                            .Section125 = QSSHPNet.VarToQDBISignedNum(Me.Section125, 7, 2)
                            .OtherNtx = QSSHPNet.VarToQDBISignedNum(Me.OtherNtx, 7, 2)
                            ' UncollOasdi and UncollMedi are copied as plain amounts with no sign
                            ' or range check in this method.
                            .UncollOasdi = QSSHPNet.VarToQDBISignedNum(Me.UncollOasdi, 7, 2)
                            .UncollMedi = QSSHPNet.VarToQDBISignedNum(Me.UncollMedi, 7, 2)
                            ' In this group the city codes are set before their gross and tax
                            ' amounts, the reverse of the local group. As noted above, that does
                            ' not change the result.
                            If CityCode1 IsNot Nothing Then
                                .CityCode1 = QSSHPNet.VBStrToHPStr(Me.CityCode1.PadRight(2), 2)
                            Else
                                .CityCode1 = QSSHPNet.VBStrToHPStr(Space(2), 2)
                            End If
                            If CityCode2 IsNot Nothing Then
                                .CityCode2 = QSSHPNet.VBStrToHPStr(Me.CityCode2.PadRight(2), 2)
                            Else
                                .CityCode2 = QSSHPNet.VBStrToHPStr(Space(2), 2)
                            End If
                            .CityGross1 = QSSHPNet.VarToQDBISignedNum(Me.CityGross1, 7, 2)
                            .CityTax1 = QSSHPNet.VarToQDBISignedNum(Me.CityTax1, 7, 2)
                            .CityGross2 = QSSHPNet.VarToQDBISignedNum(Me.CityGross2, 7, 2)
                            .CityTax2 = QSSHPNet.VarToQDBISignedNum(Me.CityTax2, 7, 2)
                            ' The addback, employer and Roth amounts down to StateOtherNtx are
                            ' independent copies; none is derived from another here.
                            .FitAddbackGross = QSSHPNet.VarToQDBISignedNum(Me.FitAddbackGross, 7, 2)
                            .EmployerHsa = QSSHPNet.VarToQDBISignedNum(Me.EmployerHsa, 7, 2)
                            .SitAddbackGross = QSSHPNet.VarToQDBISignedNum(Me.SitAddbackGross, 7, 2)
                            .Roth401k = QSSHPNet.VarToQDBISignedNum(Me.Roth401k, 7, 2)
                            .Roth403b = QSSHPNet.VarToQDBISignedNum(Me.Roth403b, 7, 2)
                            .EmployerMsa = QSSHPNet.VarToQDBISignedNum(Me.EmployerMsa, 7, 2)
                            .Seber = QSSHPNet.VarToQDBISignedNum(Me.Seber, 7, 2)
                            .AdoptionBen = QSSHPNet.VarToQDBISignedNum(Me.AdoptionBen, 7, 2)
                            .HireExemWages = QSSHPNet.VarToQDBISignedNum(Me.HireExemWages, 7, 2)
                            .EmployerHealth = QSSHPNet.VarToQDBISignedNum(Me.EmployerHealth, 7, 2)
                            .Roth457b = QSSHPNet.VarToQDBISignedNum(Me.Roth457b, 7, 2)
                            .EmployerHealthAdj = QSSHPNet.VarToQDBISignedNum(Me.EmployerHealthAdj, 7, 2)
                            .StateNtxGross = QSSHPNet.VarToQDBISignedNum(Me.StateNtxGross, 7, 2)
                            .StateOtherNtx = QSSHPNet.VarToQDBISignedNum(Me.StateOtherNtx, 7, 2)
                            ' RfuAmt is read at indexes 0 to 3 and stored in members numbered 1 to
                            ' 4. If the lookup fails, for example because fewer than four entries
                            ' exist, the exception lands in the Catch below.
                            .RfuAmt_1 = QSSHPNet.VarToQDBISignedNum(Me.RfuAmt(0), 7, 2)
                            .RfuAmt_2 = QSSHPNet.VarToQDBISignedNum(Me.RfuAmt(1), 7, 2)
                            .RfuAmt_3 = QSSHPNet.VarToQDBISignedNum(Me.RfuAmt(2), 7, 2)
                            .RfuAmt_4 = QSSHPNet.VarToQDBISignedNum(Me.RfuAmt(3), 7, 2)
                            If SsnChgDiSsn IsNot Nothing Then
                                ' SsnChgDiSsn is kept as 12-position text, while Ssn and ActualSsn
                                ' go through the numeric converter.
                                .SsnChgDiSsn = QSSHPNet.VBStrToHPStr(Me.SsnChgDiSsn.PadRight(12), 12)
                            Else
                                .SsnChgDiSsn = QSSHPNet.VBStrToHPStr(Space(12), 12)
                            End If
                            ' ActualSsn is converted independently of Ssn, so the two can differ
                            ' in the output.
                            .ActualSsn = QSSHPNet.VarToHPUnsignedNum(Me.ActualSsn, 9, 0)
                            ' FaUseFlag is copied like any flag. The foreign address members after
                            ' it are filled whatever its value, so clearing the flag does not
                            ' blank them.
                            If FaUseFlag IsNot Nothing Then
                                .FaUseFlag = QSSHPNet.VBStrToHPStr(Me.FaUseFlag.PadRight(1), 1)
                            Else
                                .FaUseFlag = QSSHPNet.VBStrToHPStr(Space(1), 1)
                            End If
                            If FaStateProvince IsNot Nothing Then
                                ' The foreign address widths are 23 for state or province, 15 for
                                ' postal code, 2 for country code and 34 for country name, each
                                ' blank-filled when null.
                                .FaStateProvince = QSSHPNet.VBStrToHPStr(Me.FaStateProvince.PadRight(23), 23)
                            Else
                                .FaStateProvince = QSSHPNet.VBStrToHPStr(Space(23), 23)
                            End If
                            If FaPostalCode IsNot Nothing Then
                                .FaPostalCode = QSSHPNet.VBStrToHPStr(Me.FaPostalCode.PadRight(15), 15)
                            Else
                                .FaPostalCode = QSSHPNet.VBStrToHPStr(Space(15), 15)
                            End If
                            If FaCountryCode IsNot Nothing Then
                                .FaCountryCode = QSSHPNet.VBStrToHPStr(Me.FaCountryCode.PadRight(2), 2)
                            Else
                                .FaCountryCode = QSSHPNet.VBStrToHPStr(Space(2), 2)
                            End If
                            If FaCountryName IsNot Nothing Then
                                .FaCountryName = QSSHPNet.VBStrToHPStr(Me.FaCountryName.PadRight(34), 34)
                            Else
                                .FaCountryName = QSSHPNet.VBStrToHPStr(Space(34), 34)
                            End If
                            If Rfu IsNot Nothing Then
                                .Rfu = QSSHPNet.VBStrToHPStr(Me.Rfu.PadRight(36), 83)
                            Else
                                .Rfu = QSSHPNet.VBStrToHPStr(Space(36), 83)
                            End If
                            ' This takes the text from the filled sQDBIInt and makes it the
                            ' function's result. It is the last step of the branch, so it runs
                            ' only if every member above converted without error.
                            AsString = sQDBIInt.AsString
                        End With
                    Catch Ex As System.Exception
                        ' MsgBox is modal, so the exception does not propagate until someone
                        ' dismisses the box. The text joins the original message and stack trace
                        ' into one string.
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>W2REC23.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString)
                        ' The new ApplicationException is built from a string only, so the
                        ' original exception is not attached as InnerException, and callers
                        ' catching by the original type will not match it.
                        Throw New System.ApplicationException("Error in public AsString.  Class>PERPAY and structure>W2REC23.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString)
                    End Try

                ' Any format name other than QDBI builds this layout in sHPInt.
                Case Else
                    ' As in the first branch, a failure part way leaves sHPInt partly updated
                    ' before the exception is raised again.
                    Try

                        ' The dotted targets now belong to sHPInt, a separate member from
                        ' sQDBIInt, so building one layout leaves the other untouched.
                        With sHPInt
                            ' Here DiNo goes through the unsigned numeric converter with 2 and 0
                            ' instead of InflateString.
                            .DiNo = QSSHPNet.VarToHPUnsignedNum(Me.DiNo, 2, 0)
                            ' Filler has no counterpart in the first branch; it is filled from the
                            ' structure's own Filler member with 1 and 0.
                            .Filler = QSSHPNet.VarToHPUnsignedNum(Me.Filler, 1, 0)
                            ' The members from here on follow the same order and, for most of
                            ' them, the same conversions and widths as the first branch.
                            .Ssn = QSSHPNet.VarToHPUnsignedNum(Me.Ssn, 9, 0)

                            ' For example, an EmpType of Nothing and an EmpType of "" both produce
                            ' one space.
                            If EmpType IsNot Nothing Then
                                .EmpType = QSSHPNet.VBStrToHPStr(Me.EmpType.PadRight(1), 1)
                            Else
                                .EmpType = QSSHPNet.VBStrToHPStr(Space(1), 1)
                            End If

                            .ExtrefNo = QSSHPNet.VarToHPUnsignedNum(Me.ExtrefNo, 6, 0)
                            If TaxYear IsNot Nothing Then
                                .TaxYear = QSSHPNet.VBStrToHPStr(Me.TaxYear.PadRight(4), 4)
                            Else
                                .TaxYear = QSSHPNet.VBStrToHPStr(Space(4), 4)
                            End If
                            ' DateChanged again uses the date converter with no width arguments; a
                            ' change to how dates are stored must be made in both branches.
                            .DateChanged = (QSSHPNET.VBDateToHPUnsignedNum(DateChanged))
                            If LastName IsNot Nothing Then
                                ' A 20-character name such as "ABCDEFGHIJKLMNOPQRST" gets no
                                ' padding from PadRight(20), since it is already at width.
                                .LastName = QSSHPNet.VBStrToHPStr(Me.LastName.PadRight(20), 20)
                            Else
                                .LastName = QSSHPNet.VBStrToHPStr(Space(20), 20)
                            End If
                            If FirstName IsNot Nothing Then
                                .FirstName = QSSHPNet.VBStrToHPStr(Me.FirstName.PadRight(12), 12)
                            Else
                                .FirstName = QSSHPNet.VBStrToHPStr(Space(12), 12)
                            End If
                            If Mi IsNot Nothing Then
                                .Mi = QSSHPNet.VBStrToHPStr(Me.Mi.PadRight(2), 2)
                            Else
                                .Mi = QSSHPNet.VBStrToHPStr(Space(2), 2)
                            End If
                            If Suffix IsNot Nothing Then
                                .Suffix = QSSHPNet.VBStrToHPStr(Me.Suffix.PadRight(4), 4)
                            Else
                                .Suffix = QSSHPNet.VBStrToHPStr(Space(4), 4)
                            End If
                            If Street IsNot Nothing Then
                                .Street = QSSHPNet.VBStrToHPStr(Me.Street.PadRight(30), 30)
                            Else
                                .Street = QSSHPNet.VBStrToHPStr(Space(30), 30)
                            End If
                            If City IsNot Nothing Then
                                .City = QSSHPNet.VBStrToHPStr(Me.City.PadRight(18), 18)
                            Else
                                .City = QSSHPNet.VBStrToHPStr(Space(18), 18)
                            End If
                            If State IsNot Nothing Then
                                .State = QSSHPNet.VBStrToHPStr(Me.State.PadRight(2), 2)
                            Else
                                .State = QSSHPNet.VBStrToHPStr(Space(2), 2)
                            End If
                            If ZipCode IsNot Nothing Then
                                ' A five-digit ZipCode passes through PadRight(5) unchanged, while
                                ' "123" becomes "123" followed by two spaces.
                                .ZipCode = QSSHPNet.VBStrToHPStr(Me.ZipCode.PadRight(5), 5)
                            Else
                                .ZipCode = QSSHPNet.VBStrToHPStr(Space(5), 5)
                            End If
                            If ZipDash IsNot Nothing Then
                                .ZipDash = QSSHPNet.VBStrToHPStr(Me.ZipDash.PadRight(1), 1)
                            Else
                                .ZipDash = QSSHPNet.VBStrToHPStr(Space(1), 1)
                            End If
                            If ZipExt IsNot Nothing Then
                                .ZipExt = QSSHPNet.VBStrToHPStr(Me.ZipExt.PadRight(4), 4)
                            Else
                                .ZipExt = QSSHPNet.VBStrToHPStr(Space(4), 4)
                            End If
                            If PcNo IsNot Nothing Then
                                .PcNo = QSSHPNet.VBStrToHPStr(Me.PcNo.PadRight(2), 2)
                            Else
                                .PcNo = QSSHPNet.VBStrToHPStr(Space(2), 2)
                            End If
                            If RetSystem IsNot Nothing Then
                                .RetSystem = QSSHPNet.VBStrToHPStr(Me.RetSystem.PadRight(2), 2)
                            Else
                                .RetSystem = QSSHPNet.VBStrToHPStr(Space(2), 2)
                            End If
                            If PayLoc IsNot Nothing Then
                                .PayLoc = QSSHPNet.VBStrToHPStr(Me.PayLoc.PadRight(4), 4)
                            Else
                                .PayLoc = QSSHPNet.VBStrToHPStr(Space(4), 4)
                            End If
                            If PayLoc2 IsNot Nothing Then
                                .PayLoc2 = QSSHPNet.VBStrToHPStr(Me.PayLoc2.PadRight(4), 4)
                            Else
                                .PayLoc2 = QSSHPNet.VBStrToHPStr(Space(4), 4)
                            End If
                            If BirthYear IsNot Nothing Then
                                .BirthYear = QSSHPNet.VBStrToHPStr(Me.BirthYear.PadRight(4), 4)
                            Else
                                .BirthYear = QSSHPNet.VBStrToHPStr(Space(4), 4)
                            End If
                            If ExemSit IsNot Nothing Then
                                .ExemSit = QSSHPNet.VBStrToHPStr(Me.ExemSit.PadRight(2), 2)
                            Else
                                .ExemSit = QSSHPNet.VBStrToHPStr(Space(2), 2)
                            End If
                            If EmpInfoRfu IsNot Nothing Then
                                .EmpInfoRfu = QSSHPNet.VBStrToHPStr(Me.EmpInfoRfu.PadRight(36), 36)
                            Else
                                .EmpInfoRfu = QSSHPNet.VBStrToHPStr(Space(36), 36)
                            End If
                            ' ControlDi uses numeric arguments 3 and 0 here, matching the first
                            ' branch.
                            .ControlDi = QSSHPNet.VarToHPUnsignedNum(Me.ControlDi, 3, 0)
                            If ControlSeq IsNot Nothing Then
                                .ControlSeq = QSSHPNet.VBStrToHPStr(Me.ControlSeq.PadRight(5), 5)
                            Else
                                .ControlSeq = QSSHPNet.VBStrToHPStr(Space(5), 5)
                            End If
                            If StateCode IsNot Nothing Then
                                .StateCode = QSSHPNet.VBStrToHPStr(Me.StateCode.PadRight(2), 2)
                            Else
                                .StateCode = QSSHPNet.VBStrToHPStr(Space(2), 2)
                            End If
                            ' HandEnteredFlag and the flags after it are again one position each.
                            If HandEnteredFlag IsNot Nothing Then
                                .HandEnteredFlag = QSSHPNet.VBStrToHPStr(Me.HandEnteredFlag.PadRight(1), 1)
                            Else
                                .HandEnteredFlag = QSSHPNet.VBStrToHPStr(Space(1), 1)
                            End If
                            If RetFlag IsNot Nothing Then
                                .RetFlag = QSSHPNet.VBStrToHPStr(Me.RetFlag.PadRight(1), 1)
                            Else
                                .RetFlag = QSSHPNet.VBStrToHPStr(Space(1), 1)
                            End If
                            If SsnFlag IsNot Nothing Then
                                .SsnFlag = QSSHPNet.VBStrToHPStr(Me.SsnFlag.PadRight(1), 1)
                            Else
                                .SsnFlag = QSSHPNet.VBStrToHPStr(Space(1), 1)
                            End If
                            If W23pSlFlag IsNot Nothing Then
                                .W23pSlFlag = QSSHPNet.VBStrToHPStr(Me.W23pSlFlag.PadRight(1), 1)
                            Else
                                .W23pSlFlag = QSSHPNet.VBStrToHPStr(Space(1), 1)
                            End If
                            If RetplanFlag IsNot Nothing Then
                                .RetplanFlag = QSSHPNet.VBStrToHPStr(Me.RetplanFlag.PadRight(1), 1)
                            Else
                                .RetplanFlag = QSSHPNet.VBStrToHPStr(Space(1), 1)
                            End If
                            If StatEmployee IsNot Nothing Then
                                .StatEmployee = QSSHPNet.VBStrToHPStr(Me.StatEmployee.PadRight(1), 1)
                            Else
                                .StatEmployee = QSSHPNet.VBStrToHPStr(Space(1), 1)
                            End If
                            If RecordSource IsNot Nothing Then
                                .RecordSource = QSSHPNet.VBStrToHPStr(Me.RecordSource.PadRight(1), 1)
                            Else
                                .RecordSource = QSSHPNet.VBStrToHPStr(Space(1), 1)
                            End If
                            If StateGrossIsValid IsNot Nothing Then
                                .StateGrossIsValid = QSSHPNet.VBStrToHPStr(Me.StateGrossIsValid.PadRight(1), 1)
                            Else
                                .StateGrossIsValid = QSSHPNet.VBStrToHPStr(Space(1), 1)
                            End If
                            If SuffixIsValid IsNot Nothing Then
                                .SuffixIsValid = QSSHPNet.VBStrToHPStr(Me.SuffixIsValid.PadRight(1), 1)
                            Else
                                .SuffixIsValid = QSSHPNet.VBStrToHPStr(Space(1), 1)
                            End If
                            If SuppressW2Print IsNot Nothing Then
                                .SuppressW2Print = QSSHPNet.VBStrToHPStr(Me.SuppressW2Print.PadRight(1), 1)
                            Else
                                .SuppressW2Print = QSSHPNet.VBStrToHPStr(Space(1), 1)
                            End If
                            If SsnChgFlag IsNot Nothing Then
                                .SsnChgFlag = QSSHPNet.VBStrToHPStr(Me.SsnChgFlag.PadRight(1), 1)
                            Else
                                .SsnChgFlag = QSSHPNet.VBStrToHPStr(Space(1), 1)
                            End If
                            If FlagRfu IsNot Nothing Then
                                .FlagRfu = QSSHPNet.VBStrToHPStr(Me.FlagRfu.PadRight(9), 9)
                            Else
                                .FlagRfu = QSSHPNet.VBStrToHPStr(Space(9), 9)
                            End If
                            ' This layout also formats amounts with the VarToQDBISignedNum call
                            ' and the same arguments as the first branch.
                            .FedGross = QSSHPNet.VarToQDBISignedNum(Me.FedGross, 7, 2)
                            .FicaGross = QSSHPNet.VarToQDBISignedNum(Me.FicaGross, 7, 2)
                            .Fica = QSSHPNet.VarToQDBISignedNum(Me.Fica, 7, 2)
                            .MedicareGross = QSSHPNet.VarToQDBISignedNum(Me.MedicareGross, 7, 2)
                            .Medicare = QSSHPNet.VarToQDBISignedNum(Me.Medicare, 7, 2)
                            .Fit = QSSHPNet.VarToQDBISignedNum(Me.Fit, 7, 2)
                            .Sit = QSSHPNet.VarToQDBISignedNum(Me.Sit, 7, 2)
                            .Sdi = QSSHPNet.VarToQDBISignedNum(Me.Sdi, 7, 2)
                            .Eic = QSSHPNet.VarToQDBISignedNum(Me.Eic, 7, 2)
                            .CarAmount = QSSHPNet.VarToQDBISignedNum(Me.CarAmount, 7, 2)
                            .FringeOther = QSSHPNet.VarToQDBISignedNum(Me.FringeOther, 7, 2)
                            .NtxGross = QSSHPNet.VarToQDBISignedNum(Me.NtxGross, 7, 2)
                            .Gli = QSSHPNet.VarToQDBISignedNum(Me.Gli, 7, 2)
                            .Sui = QSSHPNet.VarToQDBISignedNum(Me.Sui, 7, 2)
                            .NqpNon457 = QSSHPNet.VarToQDBISignedNum(Me.NqpNon457, 7, 2)
                            .Nqp457 = QSSHPNet.VarToQDBISignedNum(Me.Nqp457, 7, 2)
                            .Eme = QSSHPNet.VarToQDBISignedNum(Me.Eme, 7, 2)
                            .StateGross = QSSHPNet.VarToQDBISignedNum(Me.StateGross, 7, 2)
                            .RetAddBack = QSSHPNet.VarToQDBISignedNum(Me.RetAddBack, 7, 2)
                            .DepCare = QSSHPNet.VarToQDBISignedNum(Me.DepCare, 7, 2)
                            .LocalGross1 = QSSHPNet.VarToQDBISignedNum(Me.LocalGross1, 7, 2)
                            .LocalTax1 = QSSHPNet.VarToQDBISignedNum(Me.LocalTax1, 7, 2)
                            .LocalGross2 = QSSHPNet.VarToQDBISignedNum(Me.LocalGross2, 7, 2)
                            .LocalTax2 = QSSHPNet.VarToQDBISignedNum(Me.LocalTax2, 7, 2)
                            If LocalCode1 IsNot Nothing Then
                                .LocalCode1 = QSSHPNet.VBStrToHPStr(Me.LocalCode1.PadRight(2), 2)
                            Else
                                .LocalCode1 = QSSHPNet.VBStrToHPStr(Space(2), 2)
                            End If
                            If LocalCode2 IsNot Nothing Then
                                .LocalCode2 = QSSHPNet.VBStrToHPStr(Me.LocalCode2.PadRight(2), 2)
                            Else
                                .LocalCode2 = QSSHPNet.VBStrToHPStr(Space(2), 2)
                            End If
                            If DcCode IsNot Nothing Then
                                .DcCode = QSSHPNet.VBStrToHPStr(Me.DcCode.PadRight(1), 1)
                            Else
                                .DcCode = QSSHPNet.VBStrToHPStr(Space(1), 1)
                            End If
                            .DcEmpe = QSSHPNet.VarToQDBISignedNum(Me.DcEmpe, 7, 2)
                            .DcEmpr = QSSHPNet.VarToQDBISignedNum(Me.DcEmpr, 7, 2)
                            If AddDcCode1 IsNot Nothing Then
                                .AddDcCode1 = QSSHPNet.VBStrToHPStr(Me.AddDcCode1.PadRight(1), 1)
                            Else
                                .AddDcCode1 = QSSHPNet.VBStrToHPStr(Space(1), 1)
                            End If
                            .AddDcEmpe1 = QSSHPNet.VarToQDBISignedNum(Me.AddDcEmpe1, 7, 2)
                            .AddDcEmpr1 = QSSHPNet.VarToQDBISignedNum(Me.AddDcEmpr1, 7, 2)
                            If AddDcCode2 IsNot Nothing Then
                                .AddDcCode2 = QSSHPNet.VBStrToHPStr(Me.AddDcCode2.PadRight(1), 1)
                            Else
                                .AddDcCode2 = QSSHPNet.VBStrToHPStr(Space(1), 1)
                            End If
                            .AddDcEmpe2 = QSSHPNet.VarToQDBISignedNum(Me.AddDcEmpe2, 7, 2)
                            .AddDcEmpr2 = QSSHPNet.VarToQDBISignedNum(Me.AddDcEmpr2, 7, 2)
                            If AddDcCode3 IsNot Nothing Then
                                .AddDcCode3 = QSSHPNet.VBStrToHPStr(Me.AddDcCode3.PadRight(1), 1)
                            Else
                                .AddDcCode3 = QSSHPNet.VBStrToHPStr(Space(1), 1)
                            End If
                            .AddDcEmpe3 = QSSHPNet.VarToQDBISignedNum(Me.AddDcEmpe3, 7, 2)
                            .AddDcEmpr3 = QSSHPNet.VarToQDBISignedNum(Me.AddDcEmpr3, 7, 2)
                            .SickPay = QSSHPNet.VarToQDBISignedNum(Me.SickPay, 7, 2)
                            .Ret1Ts = QSSHPNet.VarToQDBISignedNum(Me.Ret1Ts, 7, 2)
                            .Ret2Ts = QSSHPNet.VarToQDBISignedNum(Me.Ret2Ts, 7, 2)
                            .Ret3Ts = QSSHPNet.VarToQDBISignedNum(Me.Ret3Ts, 7, 2)
                            .Section125 = QSSHPNet.VarToQDBISignedNum(Me.Section125, 7, 2)
                            .OtherNtx = QSSHPNet.VarToQDBISignedNum(Me.OtherNtx, 7, 2)
                            .UncollOasdi = QSSHPNet.VarToQDBISignedNum(Me.UncollOasdi, 7, 2)
                            .UncollMedi = QSSHPNet.VarToQDBISignedNum(Me.UncollMedi, 7, 2)
                            If CityCode1 IsNot Nothing Then
                                .CityCode1 = QSSHPNet.VBStrToHPStr(Me.CityCode1.PadRight(2), 2)
                            Else
                                .CityCode1 = QSSHPNet.VBStrToHPStr(Space(2), 2)
                            End If
                            If CityCode2 IsNot Nothing Then
                                .CityCode2 = QSSHPNet.VBStrToHPStr(Me.CityCode2.PadRight(2), 2)
                            Else
                                .CityCode2 = QSSHPNet.VBStrToHPStr(Space(2), 2)
                            End If
                            .CityGross1 = QSSHPNet.VarToQDBISignedNum(Me.CityGross1, 7, 2)
                            .CityTax1 = QSSHPNet.VarToQDBISignedNum(Me.CityTax1, 7, 2)
                            .CityGross2 = QSSHPNet.VarToQDBISignedNum(Me.CityGross2, 7, 2)
                            .CityTax2 = QSSHPNet.VarToQDBISignedNum(Me.CityTax2, 7, 2)
                            .FitAddbackGross = QSSHPNet.VarToQDBISignedNum(Me.FitAddbackGross, 7, 2)
                            .EmployerHsa = QSSHPNet.VarToQDBISignedNum(Me.EmployerHsa, 7, 2)
                            .SitAddbackGross = QSSHPNet.VarToQDBISignedNum(Me.SitAddbackGross, 7, 2)
                            .Roth401k = QSSHPNet.VarToQDBISignedNum(Me.Roth401k, 7, 2)
                            .Roth403b = QSSHPNet.VarToQDBISignedNum(Me.Roth403b, 7, 2)
                            .EmployerMsa = QSSHPNet.VarToQDBISignedNum(Me.EmployerMsa, 7, 2)
                            .Seber = QSSHPNet.VarToQDBISignedNum(Me.Seber, 7, 2)
                            .AdoptionBen = QSSHPNet.VarToQDBISignedNum(Me.AdoptionBen, 7, 2)
                            .HireExemWages = QSSHPNet.VarToQDBISignedNum(Me.HireExemWages, 7, 2)
                            .EmployerHealth = QSSHPNet.VarToQDBISignedNum(Me.EmployerHealth, 7, 2)
                            .Roth457b = QSSHPNet.VarToQDBISignedNum(Me.Roth457b, 7, 2)
                            .EmployerHealthAdj = QSSHPNet.VarToQDBISignedNum(Me.EmployerHealthAdj, 7, 2)
                            .StateNtxGross = QSSHPNet.VarToQDBISignedNum(Me.StateNtxGross, 7, 2)
                            .StateOtherNtx = QSSHPNet.VarToQDBISignedNum(Me.StateOtherNtx, 7, 2)
                            ' The four RfuAmt lookups repeat here. A short collection fails in
                            ' this branch just as in the first.
                            .RfuAmt_1 = QSSHPNet.VarToQDBISignedNum(Me.RfuAmt(0), 7, 2)
                            .RfuAmt_2 = QSSHPNet.VarToQDBISignedNum(Me.RfuAmt(1), 7, 2)
                            .RfuAmt_3 = QSSHPNet.VarToQDBISignedNum(Me.RfuAmt(2), 7, 2)
                            .RfuAmt_4 = QSSHPNet.VarToQDBISignedNum(Me.RfuAmt(3), 7, 2)
                            If SsnChgDiSsn IsNot Nothing Then
                                .SsnChgDiSsn = QSSHPNet.VBStrToHPStr(Me.SsnChgDiSsn.PadRight(12), 12)
                            Else
                                .SsnChgDiSsn = QSSHPNet.VBStrToHPStr(Space(12), 12)
                            End If
                            ' ActualSsn uses the same 9 and 0 as Ssn at the top of this branch.
                            .ActualSsn = QSSHPNet.VarToHPUnsignedNum(Me.ActualSsn, 9, 0)
                            If FaUseFlag IsNot Nothing Then
                                .FaUseFlag = QSSHPNet.VBStrToHPStr(Me.FaUseFlag.PadRight(1), 1)
                            Else
                                .FaUseFlag = QSSHPNet.VBStrToHPStr(Space(1), 1)
                            End If
                            If FaStateProvince IsNot Nothing Then
                                .FaStateProvince = QSSHPNet.VBStrToHPStr(Me.FaStateProvince.PadRight(23), 23)
                            Else
                                .FaStateProvince = QSSHPNet.VBStrToHPStr(Space(23), 23)
                            End If
                            If FaPostalCode IsNot Nothing Then
                                .FaPostalCode = QSSHPNet.VBStrToHPStr(Me.FaPostalCode.PadRight(15), 15)
                            Else
                                .FaPostalCode = QSSHPNet.VBStrToHPStr(Space(15), 15)
                            End If
                            If FaCountryCode IsNot Nothing Then
                                .FaCountryCode = QSSHPNet.VBStrToHPStr(Me.FaCountryCode.PadRight(2), 2)
                            Else
                                .FaCountryCode = QSSHPNet.VBStrToHPStr(Space(2), 2)
                            End If
                            If FaCountryName IsNot Nothing Then
                                ' FaCountryName is the widest foreign address member at 34
                                ' positions.
                                .FaCountryName = QSSHPNet.VBStrToHPStr(Me.FaCountryName.PadRight(34), 34)
                            Else
                                .FaCountryName = QSSHPNet.VBStrToHPStr(Space(34), 34)
                            End If
                            If Rfu IsNot Nothing Then
                                ' Rfu is padded to 83 and converted at width 83, which fills the
                                ' rest of the layout with blanks when the member is short or
                                ' Nothing.
                                .Rfu = QSSHPNet.VBStrToHPStr(Me.Rfu.PadRight(83), 83)
                            Else
                                .Rfu = QSSHPNet.VBStrToHPStr(Space(83), 83)
                            End If
                            ' The layout text becomes the result only once every member has been
                            ' copied.
                            AsString = sHPInt.AsString
                        End With
                    Catch Ex As System.Exception
                        ' The error text matches the first branch word for word, so the message
                        ' alone does not show which layout failed.
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>W2REC23.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString)
                        ' Callers see an ApplicationException here too, carrying the message and
                        ' stack trace as text but not the original exception object.
                        Throw New System.ApplicationException("Error in public AsString.  Class>PERPAY and structure>W2REC23.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString)
                    End Try


            End Select
        End Function
    End Structure

End Class
