' Converts one W2REC16 record into a fixed-layout string for one of two targets, chosen by the
' format name passed to AsString. "QDBI" fills sQDBIInt, and any other value fills sHPInt. Each
' branch copies the structure's members into the matching target fields. Text goes through
' QSSHPNET.VBStrToHPStr with a fixed width, and numbers go through the QSSHPNET numeric helpers
' with digit and decimal counts matching the COBOL pictures in the trailing comments. The result
' is the filled target's own AsString. A null text member becomes a blank field of the same width,
' and any exception during the copy is shown in a message box and rethrown as an
' ApplicationException.
Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY

    Partial Public Structure W2REC16
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Fulfils IMasterfileRetriever.AsString. Any exception in an assignment jumps straight to
        ''' the Catch, so the caller gets either the full string from the chosen target or an
        ''' ApplicationException, never a string built from a half-filled target.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            ' Holds the normalized format name, so the branch test below compares against one
            ' canonical spelling.
            Dim FormatUCase As String
            ' Upper-casing and trimming make the match case- and space-insensitive: " qdbi " and
            ' "QDBI" both choose the QDBI branch. Anything else, such as "HP", an empty string or
            ' a misspelling, falls to the HP branch with no error.
            FormatUCase = Trim(UCase(DataFormatString))

            ' Only the exact normalized text "QDBI" reaches this branch; there is no list of
            ' accepted names, so a new format name would need its own test here.
            If FormatUCase = "QDBI" Then
                ' convert to QDBic structure string
                Try
                    ' Each statement in this With block writes a different field of sQDBIInt, so
                    ' the statements do not depend on one another's order.
                    With sQDBIInt
                        ' DiNo is built differently in the two branches. Here it becomes a
                        ' 3-character text value through InflateString with fill character "0".
                        ' The HP branch instead packs it as a 2-digit unsigned number followed by
                        ' a separate Filler field, so changing DiNo handling means checking both
                        ' branches.
                        .DiNo = QSSHPNET.InflateString(Me.DiNo, 3, "0", False)
                        ' Per the picture S9(9) COMP-3, the value has nine digits and no decimals.
                        ' A packed field of that picture takes 5 bytes, since (9 + 1) / 2 rounds
                        ' up to 5. Values above 999,999,999 do not fit the picture.
                        .Ssn = QSSHPNET.VarToHPUnsignedNum(Me.Ssn, 9, 0)           'S9(9) COMP-3
                        ' The Nothing check guards PadRight, which throws NullReferenceException
                        ' on a null string. The Else branch supplies the same number of blanks, so
                        ' the field is filled whether or not the member was set. The same guard
                        ' repeats for every text member below.
                        If Not Me.EmpType Is Nothing Then
                            ' PadRight only adds trailing spaces and never shortens, so
                            ' "AB".PadRight(1) stays "AB". Any cut to one character is left to
                            ' VBStrToHPStr and its width argument.
                            .EmpType = QSSHPNET.VBStrToHPStr(Me.EmpType.PadRight(1), 1)
                        Else
                            .EmpType = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        ' Per the picture S9(6) COMP-3, the value has six digits and no decimals,
                        ' taking 4 packed bytes ((6 + 1) / 2 rounded up). So 0 to 999,999 fit.
                        .ExtrefNo = QSSHPNET.VarToHPUnsignedNum(Me.ExtrefNo, 6, 0)           'S9(6) COMP-3
                        ' TaxYear is handled as text, not as a number, so a 3-character value gets
                        ' one trailing space rather than a leading zero.
                        If Not Me.TaxYear Is Nothing Then
                            .TaxYear = QSSHPNET.VBStrToHPStr(Me.TaxYear.PadRight(4), 4)
                        Else
                            .TaxYear = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If
                        ' DateChanged is passed whole, with no width or decimal arguments. How it
                        ' becomes the 8-digit S9(8) packed value is decided inside
                        ' VBDateToHPUnsignedNum.
                        .DateChanged = QSSHPNET.VBDateToHPUnsignedNum(Me.DateChanged)    'S9(8) COMP-3
                        If Not Me.LastName Is Nothing Then
                            ' Text fields are left-aligned and blank-filled on the right: a
                            ' 7-character value becomes those 7 characters plus 13 spaces, 20 in
                            ' all.
                            .LastName = QSSHPNET.VBStrToHPStr(Me.LastName.PadRight(20), 20)
                        Else
                            .LastName = QSSHPNET.VBStrToHPStr(Space(20), 20)
                        End If
                        ' FirstName is 12 characters wide, so a 5-character value gets 7 trailing
                        ' spaces.
                        If Not Me.FirstName Is Nothing Then
                            .FirstName = QSSHPNET.VBStrToHPStr(Me.FirstName.PadRight(12), 12)
                        Else
                            .FirstName = QSSHPNET.VBStrToHPStr(Space(12), 12)
                        End If
                        ' Mi is two characters wide, so a single initial is followed by one space.
                        If Not Me.Mi Is Nothing Then
                            .Mi = QSSHPNET.VBStrToHPStr(Me.Mi.PadRight(2), 2)
                        Else
                            .Mi = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Me.Suffix Is Nothing Then
                            .Suffix = QSSHPNET.VBStrToHPStr(Me.Suffix.PadRight(4), 4)
                        Else
                            .Suffix = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If
                        ' Street is the widest address line at 30 characters; a longer value is
                        ' not shortened by PadRight.
                        If Not Me.Street Is Nothing Then
                            .Street = QSSHPNET.VBStrToHPStr(Me.Street.PadRight(30), 30)
                        Else
                            .Street = QSSHPNET.VBStrToHPStr(Space(30), 30)
                        End If
                        ' City is 18 characters, narrower than Street, so the same text may fit
                        ' one field and not the other.
                        If Not Me.City Is Nothing Then
                            .City = QSSHPNET.VBStrToHPStr(Me.City.PadRight(18), 18)
                        Else
                            .City = QSSHPNET.VBStrToHPStr(Space(18), 18)
                        End If
                        ' State is 2 characters; State and StateCode further down are separate
                        ' members, each copied on its own.
                        If Not Me.State Is Nothing Then
                            .State = QSSHPNET.VBStrToHPStr(Me.State.PadRight(2), 2)
                        Else
                            .State = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        ' The postal code is kept as three text fields of 5, 1 and 4 characters,
                        ' 10 in all. Nothing here checks that they hold digits or that ZipDash
                        ' holds a dash.
                        If Not Me.ZipCode Is Nothing Then
                            .ZipCode = QSSHPNET.VBStrToHPStr(Me.ZipCode.PadRight(5), 5)
                        Else
                            .ZipCode = QSSHPNET.VBStrToHPStr(Space(5), 5)
                        End If
                        If Not Me.ZipDash Is Nothing Then
                            .ZipDash = QSSHPNET.VBStrToHPStr(Me.ZipDash.PadRight(1), 1)
                        Else
                            .ZipDash = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        ' An unset ZipExt becomes four blanks, which leaves the full 10-character
                        ' code as the 5 digits followed by blanks.
                        If Not Me.ZipExt Is Nothing Then
                            .ZipExt = QSSHPNET.VBStrToHPStr(Me.ZipExt.PadRight(4), 4)
                        Else
                            .ZipExt = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If
                        ' PcNo and RetSystem are both 2-character codes copied as given, with no
                        ' check of their values.
                        If Not Me.PcNo Is Nothing Then
                            .PcNo = QSSHPNET.VBStrToHPStr(Me.PcNo.PadRight(2), 2)
                        Else
                            .PcNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Me.RetSystem Is Nothing Then
                            .RetSystem = QSSHPNET.VBStrToHPStr(Me.RetSystem.PadRight(2), 2)
                        Else
                            .RetSystem = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        ' PayLoc and PayLoc2 share the 4-character width but are independent
                        ' members; one may be set while the other is blank.
                        If Not Me.PayLoc Is Nothing Then
                            .PayLoc = QSSHPNET.VBStrToHPStr(Me.PayLoc.PadRight(4), 4)
                        Else
                            .PayLoc = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If
                        If Not Me.PayLoc2 Is Nothing Then
                            .PayLoc2 = QSSHPNET.VBStrToHPStr(Me.PayLoc2.PadRight(4), 4)
                        Else
                            .PayLoc2 = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If
                        ' BirthYear is 4-character text, like TaxYear, so no numeric range check
                        ' applies.
                        If Not Me.BirthYear Is Nothing Then
                            .BirthYear = QSSHPNET.VBStrToHPStr(Me.BirthYear.PadRight(4), 4)
                        Else
                            .BirthYear = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If
                        ' ExemSit is 2-character text copied without interpretation.
                        If Not Me.ExemSit Is Nothing Then
                            .ExemSit = QSSHPNET.VBStrToHPStr(Me.ExemSit.PadRight(2), 2)
                        Else
                            .ExemSit = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        ' EmpInfoRfu is a 36-character text block copied as given; an unset value
                        ' becomes 36 blanks.
                        If Not Me.EmpInfoRfu Is Nothing Then
                            .EmpInfoRfu = QSSHPNET.VBStrToHPStr(Me.EmpInfoRfu.PadRight(36), 36)
                        Else
                            .EmpInfoRfu = QSSHPNET.VBStrToHPStr(Space(36), 36)
                        End If
                        ' Per the picture S9(3) COMP-3, the value has three digits and takes 2
                        ' packed bytes, so 0 to 999 fit.
                        .ControlDi = QSSHPNET.VarToHPUnsignedNum(Me.ControlDi, 3, 0)           'S9(3) COMP-3
                        ' ControlSeq is 5-character text even though it sits beside the numeric
                        ' ControlDi, so a short value is padded with trailing spaces, not leading
                        ' zeros.
                        If Not Me.ControlSeq Is Nothing Then
                            .ControlSeq = QSSHPNET.VBStrToHPStr(Me.ControlSeq.PadRight(5), 5)
                        Else
                            .ControlSeq = QSSHPNET.VBStrToHPStr(Space(5), 5)
                        End If
                        ' StateCode is 2-character text, separate from State above.
                        If Not Me.StateCode Is Nothing Then
                            .StateCode = QSSHPNET.VBStrToHPStr(Me.StateCode.PadRight(2), 2)
                        Else
                            .StateCode = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        ' The one-character flags from here on are copied as given. The code
                        ' attaches no meaning to them and does not check their values, so any
                        ' single character or a blank passes through.
                        If Not Me.HandEnteredFlag Is Nothing Then
                            .HandEnteredFlag = QSSHPNET.VBStrToHPStr(Me.HandEnteredFlag.PadRight(1), 1)
                        Else
                            .HandEnteredFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not Me.RetFlag Is Nothing Then
                            .RetFlag = QSSHPNET.VBStrToHPStr(Me.RetFlag.PadRight(1), 1)
                        Else
                            .RetFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not Me.SsnFlag Is Nothing Then
                            .SsnFlag = QSSHPNET.VBStrToHPStr(Me.SsnFlag.PadRight(1), 1)
                        Else
                            .SsnFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        ' W23pSlFlag follows the same one-character rule as the flags around it.
                        If Not Me.W23pSlFlag Is Nothing Then
                            .W23pSlFlag = QSSHPNET.VBStrToHPStr(Me.W23pSlFlag.PadRight(1), 1)
                        Else
                            .W23pSlFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not Me.RetplanFlag Is Nothing Then
                            .RetplanFlag = QSSHPNET.VBStrToHPStr(Me.RetplanFlag.PadRight(1), 1)
                        Else
                            .RetplanFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not Me.StatEmployee Is Nothing Then
                            .StatEmployee = QSSHPNET.VBStrToHPStr(Me.StatEmployee.PadRight(1), 1)
                        Else
                            .StatEmployee = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        ' RecordSource is a one-character code; an unset value is written as a
                        ' blank, not as a default code.
                        If Not Me.RecordSource Is Nothing Then
                            .RecordSource = QSSHPNET.VBStrToHPStr(Me.RecordSource.PadRight(1), 1)
                        Else
                            .RecordSource = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not Me.StateGrossIsValid Is Nothing Then
                            .StateGrossIsValid = QSSHPNET.VBStrToHPStr(Me.StateGrossIsValid.PadRight(1), 1)
                        Else
                            .StateGrossIsValid = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not Me.SuffixIsValid Is Nothing Then
                            .SuffixIsValid = QSSHPNET.VBStrToHPStr(Me.SuffixIsValid.PadRight(1), 1)
                        Else
                            .SuffixIsValid = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        ' SuppressW2Print is copied like the other flags; nothing in this method
                        ' acts on its value.
                        If Not Me.SuppressW2Print Is Nothing Then
                            .SuppressW2Print = QSSHPNET.VBStrToHPStr(Me.SuppressW2Print.PadRight(1), 1)
                        Else
                            .SuppressW2Print = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not Me.SsnChgFlag Is Nothing Then
                            .SsnChgFlag = QSSHPNET.VBStrToHPStr(Me.SsnChgFlag.PadRight(1), 1)
                        Else
                            .SsnChgFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        ' FlagRfu closes the flag group with a 9-character text block rather than
                        ' a single character.
                        If Not Me.FlagRfu Is Nothing Then
                            .FlagRfu = QSSHPNET.VBStrToHPStr(Me.FlagRfu.PadRight(9), 9)
                        Else
                            .FlagRfu = QSSHPNET.VBStrToHPStr(Space(9), 9)
                        End If
                        ' Amounts use picture S9(7)V99: seven integer digits and two implied
                        ' decimals, hence the (7, 2) arguments. For example, 1234.56 sits in the
                        ' picture as 123456 with the point implied, and the largest magnitude is
                        ' 9,999,999.99. As COMP-5 native binary, nine digits fit a 4-byte integer
                        ' because 999,999,999 is below 2,147,483,647.
                        .FedGross = QSSHPNET.VarToQDBISignedNum(Me.FedGross, 7, 2)   'S9(7)V99 COMP-5
                        .FicaGross = QSSHPNET.VarToQDBISignedNum(Me.FicaGross, 7, 2)   'S9(7)V99 COMP-5
                        .Fica = QSSHPNET.VarToQDBISignedNum(Me.Fica, 7, 2)   'S9(7)V99 COMP-5
                        .MedicareGross = QSSHPNET.VarToQDBISignedNum(Me.MedicareGross, 7, 2)   'S9(7)V99 COMP-5
                        .Medicare = QSSHPNET.VarToQDBISignedNum(Me.Medicare, 7, 2)   'S9(7)V99 COMP-5
                        .Fit = QSSHPNET.VarToQDBISignedNum(Me.Fit, 7, 2)   'S9(7)V99 COMP-5
                        .Sit = QSSHPNET.VarToQDBISignedNum(Me.Sit, 7, 2)   'S9(7)V99 COMP-5
                        .Sdi = QSSHPNET.VarToQDBISignedNum(Me.Sdi, 7, 2)   'S9(7)V99 COMP-5
                        .Eic = QSSHPNET.VarToQDBISignedNum(Me.Eic, 7, 2)   'S9(7)V99 COMP-5
                        ' Every amount in this run is converted with the same helper and the same
                        ' (7, 2) sizes, so adding an amount means copying this pattern with its
                        ' own member.
                        .CarAmount = QSSHPNET.VarToQDBISignedNum(Me.CarAmount, 7, 2)   'S9(7)V99 COMP-5
                        .FringeOther = QSSHPNET.VarToQDBISignedNum(Me.FringeOther, 7, 2)   'S9(7)V99 COMP-5
                        .NtxGross = QSSHPNET.VarToQDBISignedNum(Me.NtxGross, 7, 2)   'S9(7)V99 COMP-5
                        .Gli = QSSHPNET.VarToQDBISignedNum(Me.Gli, 7, 2)   'S9(7)V99 COMP-5
                        .Sui = QSSHPNET.VarToQDBISignedNum(Me.Sui, 7, 2)   'S9(7)V99 COMP-5
                        .NqpNon457 = QSSHPNET.VarToQDBISignedNum(Me.NqpNon457, 7, 2)   'S9(7)V99 COMP-5
                        .Nqp457 = QSSHPNET.VarToQDBISignedNum(Me.Nqp457, 7, 2)   'S9(7)V99 COMP-5
                        .Eme = QSSHPNET.VarToQDBISignedNum(Me.Eme, 7, 2)   'S9(7)V99 COMP-5
                        .StateGross = QSSHPNET.VarToQDBISignedNum(Me.StateGross, 7, 2)   'S9(7)V99 COMP-5
                        .RetAddBack = QSSHPNET.VarToQDBISignedNum(Me.RetAddBack, 7, 2)   'S9(7)V99 COMP-5
                        .DepCare = QSSHPNET.VarToQDBISignedNum(Me.DepCare, 7, 2)   'S9(7)v99 COMP-5
                        ' The local gross and tax amounts come in pairs, 1 and 2, each converted
                        ' separately; their codes, LocalCode1 and LocalCode2, are set just below.
                        .LocalGross1 = QSSHPNET.VarToQDBISignedNum(Me.LocalGross1, 7, 2)   'S9(7)V99 COMP-5
                        .LocalTax1 = QSSHPNET.VarToQDBISignedNum(Me.LocalTax1, 7, 2)   'S9(7)V99 COMP-5
                        .LocalGross2 = QSSHPNET.VarToQDBISignedNum(Me.LocalGross2, 7, 2)   'S9(7)V99 COMP-5
                        .LocalTax2 = QSSHPNET.VarToQDBISignedNum(Me.LocalTax2, 7, 2)   'S9(7)V99 COMP-5
                        ' LocalCode1 and LocalCode2 are 2-character text codes that follow their
                        ' amounts rather than preceding them.
                        If Not Me.LocalCode1 Is Nothing Then
                            .LocalCode1 = QSSHPNET.VBStrToHPStr(Me.LocalCode1.PadRight(2), 2)
                        Else
                            .LocalCode1 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Me.LocalCode2 Is Nothing Then
                            .LocalCode2 = QSSHPNET.VBStrToHPStr(Me.LocalCode2.PadRight(2), 2)
                        Else
                            .LocalCode2 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        ' DcCode is a one-character code followed by its DcEmpe and DcEmpr
                        ' amounts. The three AddDc groups below repeat this pattern: a 1-character
                        ' code, then two amounts.
                        If Not Me.DcCode Is Nothing Then
                            .DcCode = QSSHPNET.VBStrToHPStr(Me.DcCode.PadRight(1), 1)
                        Else
                            .DcCode = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        .DcEmpe = QSSHPNET.VarToQDBISignedNum(Me.DcEmpe, 7, 2)   'S9(7)V99 COMP-5
                        .DcEmpr = QSSHPNET.VarToQDBISignedNum(Me.DcEmpr, 7, 2)   'S9(7)V99 COMP-5
                        ' The first of three AddDc groups, numbered 1 to 3, each handled the same
                        ' way as DcCode.
                        If Not Me.AddDcCode1 Is Nothing Then
                            .AddDcCode1 = QSSHPNET.VBStrToHPStr(Me.AddDcCode1.PadRight(1), 1)
                        Else
                            .AddDcCode1 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        .AddDcEmpe1 = QSSHPNET.VarToQDBISignedNum(Me.AddDcEmpe1, 7, 2)   'S9(7)V99 COMP-5
                        .AddDcEmpr1 = QSSHPNET.VarToQDBISignedNum(Me.AddDcEmpr1, 7, 2)   'S9(7)V99 COMP-5
                        If Not Me.AddDcCode2 Is Nothing Then
                            .AddDcCode2 = QSSHPNET.VBStrToHPStr(Me.AddDcCode2.PadRight(1), 1)
                        Else
                            .AddDcCode2 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        .AddDcEmpe2 = QSSHPNET.VarToQDBISignedNum(Me.AddDcEmpe2, 7, 2)   'S9(7)V99 COMP-5
                        .AddDcEmpr2 = QSSHPNET.VarToQDBISignedNum(Me.AddDcEmpr2, 7, 2)   'S9(7)V99 COMP-5
                        If Not Me.AddDcCode3 Is Nothing Then
                            .AddDcCode3 = QSSHPNET.VBStrToHPStr(Me.AddDcCode3.PadRight(1), 1)
                        Else
                            .AddDcCode3 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        .AddDcEmpe3 = QSSHPNET.VarToQDBISignedNum(Me.AddDcEmpe3, 7, 2)   'S9(7)V99 COMP-5
                        .AddDcEmpr3 = QSSHPNET.VarToQDBISignedNum(Me.AddDcEmpr3, 7, 2)   'S9(7)V99 COMP-5
                        ' SickPay starts a further run of (7, 2) amounts with no text fields
                        ' between them.
                        .SickPay = QSSHPNET.VarToQDBISignedNum(Me.SickPay, 7, 2)   'S9(7)V99 COMP-5
                        .Ret1Ts = QSSHPNET.VarToQDBISignedNum(Me.Ret1Ts, 7, 2)   'S9(7)V99 COMP-5
                        .Ret2Ts = QSSHPNET.VarToQDBISignedNum(Me.Ret2Ts, 7, 2)   'S9(7)V99 COMP-5
                        .Ret3Ts = QSSHPNET.VarToQDBISignedNum(Me.Ret3Ts, 7, 2)   'S9(7)V99 COMP-5
                        .Section125 = QSSHPNET.VarToQDBISignedNum(Me.Section125, 7, 2)   'S9(7)V99 COMP-5
                        .OtherNtx = QSSHPNET.VarToQDBISignedNum(Me.OtherNtx, 7, 2)   'S9(7)V99 COMP-5
                        .UncollOasdi = QSSHPNET.VarToQDBISignedNum(Me.UncollOasdi, 7, 2)   'S9(7)V99 COMP-5
                        .UncollMedi = QSSHPNET.VarToQDBISignedNum(Me.UncollMedi, 7, 2)   'S9(7)V99 COMP-5
                        ' CityCode1 and CityCode2 are 2-character codes written before their gross
                        ' and tax amounts, the reverse of the LocalCode order above.
                        If Not Me.CityCode1 Is Nothing Then
                            .CityCode1 = QSSHPNET.VBStrToHPStr(Me.CityCode1.PadRight(2), 2)
                        Else
                            .CityCode1 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Me.CityCode2 Is Nothing Then
                            .CityCode2 = QSSHPNET.VBStrToHPStr(Me.CityCode2.PadRight(2), 2)
                        Else
                            .CityCode2 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        ' The city gross and tax amounts pair with CityCode1 and CityCode2 by
                        ' their suffix number.
                        .CityGross1 = QSSHPNET.VarToQDBISignedNum(Me.CityGross1, 7, 2)   'S9(7)V99 COMP-5
                        .CityTax1 = QSSHPNET.VarToQDBISignedNum(Me.CityTax1, 7, 2)   'S9(7)V99 COMP-5
                        .CityGross2 = QSSHPNET.VarToQDBISignedNum(Me.CityGross2, 7, 2)   'S9(7)V99 COMP-5
                        .CityTax2 = QSSHPNET.VarToQDBISignedNum(Me.CityTax2, 7, 2)   'S9(7)V99 COMP-5
                        .FitAddbackGross = QSSHPNET.VarToQDBISignedNum(Me.FitAddbackGross, 7, 2)   'S9(7)V99 COMP-5
                        .EmployerHsa = QSSHPNET.VarToQDBISignedNum(Me.EmployerHsa, 7, 2)   'S9(7)V99 COMP-5
                        .SitAddbackGross = QSSHPNET.VarToQDBISignedNum(Me.SitAddbackGross, 7, 2)   'S9(7)V99 COMP-5
                        .Roth401k = QSSHPNET.VarToQDBISignedNum(Me.Roth401k, 7, 2)   'S9(7)V99 COMP-5
                        .Roth403b = QSSHPNET.VarToQDBISignedNum(Me.Roth403b, 7, 2)   'S9(7)V99 COMP-5
                        .EmployerMsa = QSSHPNET.VarToQDBISignedNum(Me.EmployerMsa, 7, 2)   'S9(7)V99 COMP-5
                        .Seber = QSSHPNET.VarToQDBISignedNum(Me.Seber, 7, 2)   'S9(7)V99 COMP-5
                        .AdoptionBen = QSSHPNET.VarToQDBISignedNum(Me.AdoptionBen, 7, 2)   'S9(7)V99 COMP-5
                        .HireExemWages = QSSHPNET.VarToQDBISignedNum(Me.HireExemWages, 7, 2)   'S9(7)V99 COMP-5
                        ' EmployerHealth and EmployerHealthAdj are separate amounts; nothing here
                        ' adds or nets them.
                        .EmployerHealth = QSSHPNET.VarToQDBISignedNum(Me.EmployerHealth, 7, 2)   'S9(7)V99 COMP-5
                        .Roth457b = QSSHPNET.VarToQDBISignedNum(Me.Roth457b, 7, 2)   'S9(7)V99 COMP-5
                        .EmployerHealthAdj = QSSHPNET.VarToQDBISignedNum(Me.EmployerHealthAdj, 7, 2)   'S9(7)V99 COMP-5
                        ' RfuAmt is read at indexes 0 to 5 into target fields RfuAmt_1 to
                        ' RfuAmt_6, so the array must hold at least six elements. A shorter array
                        ' raises IndexOutOfRangeException and a Nothing array raises
                        ' NullReferenceException, and both land in the Catch below.
                        .RfuAmt_1 = QSSHPNET.VarToQDBISignedNum(Me.RfuAmt(0), 7, 2)   'RFU-AMT, S9(7)V99 COMP-5, occurs 6 times
                        .RfuAmt_2 = QSSHPNET.VarToQDBISignedNum(Me.RfuAmt(1), 7, 2)   'RFU-AMT, S9(7)V99 COMP-5, occurs 6 times
                        .RfuAmt_3 = QSSHPNET.VarToQDBISignedNum(Me.RfuAmt(2), 7, 2)   'RFU-AMT, S9(7)V99 COMP-5, occurs 6 times
                        .RfuAmt_4 = QSSHPNET.VarToQDBISignedNum(Me.RfuAmt(3), 7, 2)   'RFU-AMT, S9(7)V99 COMP-5, occurs 6 times
                        .RfuAmt_5 = QSSHPNET.VarToQDBISignedNum(Me.RfuAmt(4), 7, 2)   'RFU-AMT, S9(7)V99 COMP-5, occurs 6 times
                        .RfuAmt_6 = QSSHPNET.VarToQDBISignedNum(Me.RfuAmt(5), 7, 2)   'RFU-AMT, S9(7)V99 COMP-5, occurs 6 times
                        ' SsnChgDiSsn is held as 12-character text, while Ssn and ActualSsn are
                        ' packed numbers.
                        If Not Me.SsnChgDiSsn Is Nothing Then
                            .SsnChgDiSsn = QSSHPNET.VBStrToHPStr(Me.SsnChgDiSsn.PadRight(12), 12)
                        Else
                            .SsnChgDiSsn = QSSHPNET.VBStrToHPStr(Space(12), 12)
                        End If
                        ' ActualSsn is converted with the same nine-digit, zero-decimal arguments
                        ' as Ssn.
                        .ActualSsn = QSSHPNET.VarToHPUnsignedNum(Me.ActualSsn, 9, 0)
                        ' The Fa fields from here on are plain text of widths 1, 23, 15, 2 and 34,
                        ' 75 characters in all.
                        If Not Me.FaUseFlag Is Nothing Then
                            .FaUseFlag = QSSHPNET.VBStrToHPStr(Me.FaUseFlag.PadRight(1), 1)
                        Else
                            .FaUseFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not Me.FaStateProvince Is Nothing Then
                            .FaStateProvince = QSSHPNET.VBStrToHPStr(Me.FaStateProvince.PadRight(23), 23)
                        Else
                            .FaStateProvince = QSSHPNET.VBStrToHPStr(Space(23), 23)
                        End If
                        ' FaPostalCode is 15 characters of free text, separate from the 5-plus-4
                        ' ZipCode fields above.
                        If Not Me.FaPostalCode Is Nothing Then
                            .FaPostalCode = QSSHPNET.VBStrToHPStr(Me.FaPostalCode.PadRight(15), 15)
                        Else
                            .FaPostalCode = QSSHPNET.VBStrToHPStr(Space(15), 15)
                        End If
                        ' FaCountryCode is 2 characters and FaCountryName 34; both are copied
                        ' independently, so they may disagree.
                        If Not Me.FaCountryCode Is Nothing Then
                            .FaCountryCode = QSSHPNET.VBStrToHPStr(Me.FaCountryCode.PadRight(2), 2)
                        Else
                            .FaCountryCode = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Me.FaCountryName Is Nothing Then
                            .FaCountryName = QSSHPNET.VBStrToHPStr(Me.FaCountryName.PadRight(34), 34)
                        Else
                            .FaCountryName = QSSHPNET.VBStrToHPStr(Space(34), 34)
                        End If
                        If Not Me.Rfu Is Nothing Then
                            .Rfu = QSSHPNET.VBStrToHPStr(Me.Rfu.PadRight(36), 83)
                        Else
                            .Rfu = QSSHPNET.VBStrToHPStr(Space(36), 83)
                        End If
                    End With

                    ' Reached only when every assignment above has succeeded. The returned text is
                    ' whatever sQDBIInt.AsString builds from the filled fields.
                    AsString = sQDBIInt.AsString
                Catch f As Exception
                    ' MsgBox shows a modal box, so in an interactive session the rethrow waits
                    ' until the user closes it. The text names the class and structure, followed
                    ' by the original message and stack trace.
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>W2REC16.  message>" & f.Message.ToString & "<stacktrace>" & f.StackTrace.ToString)
                    ' The new ApplicationException carries the original message and stack trace
                    ' only as text, not the original exception object. Callers therefore always
                    ' catch ApplicationException whatever the underlying error was.
                    Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>W2REC16.  message>" & f.Message.ToString & "<stacktrace>" & f.StackTrace.ToString)
                End Try
            Else
                'Not a supported data format requested (default = HP)
                ' convert to HP structure string
                Try
                    ' Apart from DiNo and Filler at the top and Rfu at the end, the assignments
                    ' below follow the QDBI branch field for field with the same widths. A new or
                    ' resized field has to be added to both branches to keep the two outputs in
                    ' step.
                    With sHPInt
                        ' Here DiNo is packed as a 2-digit unsigned number (S9(2) COMP-3, 2
                        ' bytes), so 0 to 99 fit the picture. The QDBI branch instead keeps DiNo
                        ' as 3-character text.
                        .DiNo = QSSHPNET.VarToHPUnsignedNum(Me.DiNo, 2, 0)   'S9(2) COMP-3
                        ' Filler exists only in this HP layout; the QDBI branch has no
                        ' counterpart. It is filled from Me.Filler with one digit and no decimals.
                        .Filler = QSSHPNET.VarToHPUnsignedNum(Me.Filler, 1, 0)   'X(1)
                        .Ssn = QSSHPNET.VarToHPUnsignedNum(Me.Ssn, 9, 0)   'S9(9) COMP-3
                        ' The same blank-on-Nothing rule as in the QDBI branch applies to every
                        ' text member from here on.
                        If Not Me.EmpType Is Nothing Then
                            .EmpType = QSSHPNET.VBStrToHPStr(Me.EmpType.PadRight(1), 1)
                        Else
                            .EmpType = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        ' ExtrefNo uses the same six-digit packed picture as in the QDBI branch.
                        .ExtrefNo = QSSHPNET.VarToHPUnsignedNum(Me.ExtrefNo, 6, 0)   'S9(6) COMP-3
                        If Not Me.TaxYear Is Nothing Then
                            .TaxYear = QSSHPNET.VBStrToHPStr(Me.TaxYear.PadRight(4), 4)
                        Else
                            .TaxYear = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If
                        ' DateChanged goes through the same VBDateToHPUnsignedNum call as in the
                        ' QDBI branch, so both layouts get the same date conversion.
                        .DateChanged = QSSHPNET.VBDateToHPUnsignedNum(Me.DateChanged)    'S9(8) COMP-3
                        ' The name, address and code text fields below use the same widths as the
                        ' QDBI branch, so a value shortened in one layout is shortened the same
                        ' way in the other.
                        If Not Me.LastName Is Nothing Then
                            .LastName = QSSHPNET.VBStrToHPStr(Me.LastName.PadRight(20), 20)
                        Else
                            .LastName = QSSHPNET.VBStrToHPStr(Space(20), 20)
                        End If
                        If Not Me.FirstName Is Nothing Then
                            .FirstName = QSSHPNET.VBStrToHPStr(Me.FirstName.PadRight(12), 12)
                        Else
                            .FirstName = QSSHPNET.VBStrToHPStr(Space(12), 12)
                        End If
                        If Not Me.Mi Is Nothing Then
                            .Mi = QSSHPNET.VBStrToHPStr(Me.Mi.PadRight(2), 2)
                        Else
                            .Mi = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Me.Suffix Is Nothing Then
                            .Suffix = QSSHPNET.VBStrToHPStr(Me.Suffix.PadRight(4), 4)
                        Else
                            .Suffix = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If
                        If Not Me.Street Is Nothing Then
                            .Street = QSSHPNET.VBStrToHPStr(Me.Street.PadRight(30), 30)
                        Else
                            .Street = QSSHPNET.VBStrToHPStr(Space(30), 30)
                        End If
                        If Not Me.City Is Nothing Then
                            .City = QSSHPNET.VBStrToHPStr(Me.City.PadRight(18), 18)
                        Else
                            .City = QSSHPNET.VBStrToHPStr(Space(18), 18)
                        End If
                        If Not Me.State Is Nothing Then
                            .State = QSSHPNET.VBStrToHPStr(Me.State.PadRight(2), 2)
                        Else
                            .State = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Me.ZipCode Is Nothing Then
                            .ZipCode = QSSHPNET.VBStrToHPStr(Me.ZipCode.PadRight(5), 5)
                        Else
                            .ZipCode = QSSHPNET.VBStrToHPStr(Space(5), 5)
                        End If
                        If Not Me.ZipDash Is Nothing Then
                            .ZipDash = QSSHPNET.VBStrToHPStr(Me.ZipDash.PadRight(1), 1)
                        Else
                            .ZipDash = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not Me.ZipExt Is Nothing Then
                            .ZipExt = QSSHPNET.VBStrToHPStr(Me.ZipExt.PadRight(4), 4)
                        Else
                            .ZipExt = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If
                        If Not Me.PcNo Is Nothing Then
                            .PcNo = QSSHPNET.VBStrToHPStr(Me.PcNo.PadRight(2), 2)
                        Else
                            .PcNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Me.RetSystem Is Nothing Then
                            .RetSystem = QSSHPNET.VBStrToHPStr(Me.RetSystem.PadRight(2), 2)
                        Else
                            .RetSystem = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Me.PayLoc Is Nothing Then
                            .PayLoc = QSSHPNET.VBStrToHPStr(Me.PayLoc.PadRight(4), 4)
                        Else
                            .PayLoc = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If
                        If Not Me.PayLoc2 Is Nothing Then
                            .PayLoc2 = QSSHPNET.VBStrToHPStr(Me.PayLoc2.PadRight(4), 4)
                        Else
                            .PayLoc2 = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If
                        If Not Me.BirthYear Is Nothing Then
                            .BirthYear = QSSHPNET.VBStrToHPStr(Me.BirthYear.PadRight(4), 4)
                        Else
                            .BirthYear = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If
                        If Not Me.ExemSit Is Nothing Then
                            .ExemSit = QSSHPNET.VBStrToHPStr(Me.ExemSit.PadRight(2), 2)
                        Else
                            .ExemSit = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Me.EmpInfoRfu Is Nothing Then
                            .EmpInfoRfu = QSSHPNET.VBStrToHPStr(Me.EmpInfoRfu.PadRight(36), 36)
                        Else
                            .EmpInfoRfu = QSSHPNET.VBStrToHPStr(Space(36), 36)
                        End If
                        ' ControlDi is packed with three digits, matching the QDBI branch.
                        .ControlDi = QSSHPNET.VarToHPUnsignedNum(Me.ControlDi, 3, 0)   'S9(3) COMP-3
                        If Not Me.ControlSeq Is Nothing Then
                            .ControlSeq = QSSHPNET.VBStrToHPStr(Me.ControlSeq.PadRight(5), 5)
                        Else
                            .ControlSeq = QSSHPNET.VBStrToHPStr(Space(5), 5)
                        End If
                        If Not Me.StateCode Is Nothing Then
                            .StateCode = QSSHPNET.VBStrToHPStr(Me.StateCode.PadRight(2), 2)
                        Else
                            .StateCode = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        ' The one-character flags are copied without checks, as in the QDBI
                        ' branch.
                        If Not Me.HandEnteredFlag Is Nothing Then
                            .HandEnteredFlag = QSSHPNET.VBStrToHPStr(Me.HandEnteredFlag.PadRight(1), 1)
                        Else
                            .HandEnteredFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not Me.RetFlag Is Nothing Then
                            .RetFlag = QSSHPNET.VBStrToHPStr(Me.RetFlag.PadRight(1), 1)
                        Else
                            .RetFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not Me.SsnFlag Is Nothing Then
                            .SsnFlag = QSSHPNET.VBStrToHPStr(Me.SsnFlag.PadRight(1), 1)
                        Else
                            .SsnFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not Me.W23pSlFlag Is Nothing Then
                            .W23pSlFlag = QSSHPNET.VBStrToHPStr(Me.W23pSlFlag.PadRight(1), 1)
                        Else
                            .W23pSlFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not Me.RetplanFlag Is Nothing Then
                            .RetplanFlag = QSSHPNET.VBStrToHPStr(Me.RetplanFlag.PadRight(1), 1)
                        Else
                            .RetplanFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not Me.StatEmployee Is Nothing Then
                            .StatEmployee = QSSHPNET.VBStrToHPStr(Me.StatEmployee.PadRight(1), 1)
                        Else
                            .StatEmployee = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not Me.RecordSource Is Nothing Then
                            .RecordSource = QSSHPNET.VBStrToHPStr(Me.RecordSource.PadRight(1), 1)
                        Else
                            .RecordSource = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not Me.StateGrossIsValid Is Nothing Then
                            .StateGrossIsValid = QSSHPNET.VBStrToHPStr(Me.StateGrossIsValid.PadRight(1), 1)
                        Else
                            .StateGrossIsValid = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not Me.SuffixIsValid Is Nothing Then
                            .SuffixIsValid = QSSHPNET.VBStrToHPStr(Me.SuffixIsValid.PadRight(1), 1)
                        Else
                            .SuffixIsValid = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not Me.SuppressW2Print Is Nothing Then
                            .SuppressW2Print = QSSHPNET.VBStrToHPStr(Me.SuppressW2Print.PadRight(1), 1)
                        Else
                            .SuppressW2Print = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not Me.SsnChgFlag Is Nothing Then
                            .SsnChgFlag = QSSHPNET.VBStrToHPStr(Me.SsnChgFlag.PadRight(1), 1)
                        Else
                            .SsnChgFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        ' FlagRfu is 9 characters wide here as well.
                        If Not Me.FlagRfu Is Nothing Then
                            .FlagRfu = QSSHPNET.VBStrToHPStr(Me.FlagRfu.PadRight(9), 9)
                        Else
                            .FlagRfu = QSSHPNET.VBStrToHPStr(Space(9), 9)
                        End If
                        ' Amounts in the HP layout use the same VarToQDBISignedNum helper and (7,
                        ' 2) arguments as the QDBI branch, so a value such as 1234.56 is converted
                        ' the same way in both.
                        .FedGross = QSSHPNET.VarToQDBISignedNum(Me.FedGross, 7, 2)   'S9(7)V99 COMP-5
                        .FicaGross = QSSHPNET.VarToQDBISignedNum(Me.FicaGross, 7, 2)   'S9(7)V99 COMP-5
                        .Fica = QSSHPNET.VarToQDBISignedNum(Me.Fica, 7, 2)   'S9(7)V99 COMP-5
                        .MedicareGross = QSSHPNET.VarToQDBISignedNum(Me.MedicareGross, 7, 2)   'S9(7)V99 COMP-5
                        .Medicare = QSSHPNET.VarToQDBISignedNum(Me.Medicare, 7, 2)   'S9(7)V99 COMP-5
                        .Fit = QSSHPNET.VarToQDBISignedNum(Me.Fit, 7, 2)   'S9(7)V99 COMP-5
                        .Sit = QSSHPNET.VarToQDBISignedNum(Me.Sit, 7, 2)   'S9(7)V99 COMP-5
                        .Sdi = QSSHPNET.VarToQDBISignedNum(Me.Sdi, 7, 2)   'S9(7)V99 COMP-5
                        .Eic = QSSHPNET.VarToQDBISignedNum(Me.Eic, 7, 2)   'S9(7)V99 COMP-5
                        .CarAmount = QSSHPNET.VarToQDBISignedNum(Me.CarAmount, 7, 2)   'S9(7)V99 COMP-5
                        .FringeOther = QSSHPNET.VarToQDBISignedNum(Me.FringeOther, 7, 2)   'S9(7)V99 COMP-5
                        .NtxGross = QSSHPNET.VarToQDBISignedNum(Me.NtxGross, 7, 2)   'S9(7)V99 COMP-5
                        .Gli = QSSHPNET.VarToQDBISignedNum(Me.Gli, 7, 2)   'S9(7)V99 COMP-5
                        .Sui = QSSHPNET.VarToQDBISignedNum(Me.Sui, 7, 2)   'S9(7)V99 COMP-5
                        .NqpNon457 = QSSHPNET.VarToQDBISignedNum(Me.NqpNon457, 7, 2)   'S9(7)V99 COMP-5
                        .Nqp457 = QSSHPNET.VarToQDBISignedNum(Me.Nqp457, 7, 2)   'S9(7)V99 COMP-5
                        .Eme = QSSHPNET.VarToQDBISignedNum(Me.Eme, 7, 2)   'S9(7)V99 COMP-5
                        .StateGross = QSSHPNET.VarToQDBISignedNum(Me.StateGross, 7, 2)   'S9(7)V99 COMP-5
                        .RetAddBack = QSSHPNET.VarToQDBISignedNum(Me.RetAddBack, 7, 2)   'S9(7)V99 COMP-5
                        .DepCare = QSSHPNET.VarToQDBISignedNum(Me.DepCare, 7, 2)   'S9(7)v99 COMP-5
                        .LocalGross1 = QSSHPNET.VarToQDBISignedNum(Me.LocalGross1, 7, 2)   'S9(7)V99 COMP-5
                        .LocalTax1 = QSSHPNET.VarToQDBISignedNum(Me.LocalTax1, 7, 2)   'S9(7)V99 COMP-5
                        .LocalGross2 = QSSHPNET.VarToQDBISignedNum(Me.LocalGross2, 7, 2)   'S9(7)V99 COMP-5
                        .LocalTax2 = QSSHPNET.VarToQDBISignedNum(Me.LocalTax2, 7, 2)   'S9(7)V99 COMP-5
                        If Not Me.LocalCode1 Is Nothing Then
                            .LocalCode1 = QSSHPNET.VBStrToHPStr(Me.LocalCode1.PadRight(2), 2)
                        Else
                            .LocalCode1 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Me.LocalCode2 Is Nothing Then
                            .LocalCode2 = QSSHPNET.VBStrToHPStr(Me.LocalCode2.PadRight(2), 2)
                        Else
                            .LocalCode2 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Me.DcCode Is Nothing Then
                            .DcCode = QSSHPNET.VBStrToHPStr(Me.DcCode.PadRight(1), 1)
                        Else
                            .DcCode = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        .DcEmpe = QSSHPNET.VarToQDBISignedNum(Me.DcEmpe, 7, 2)   'S9(7)V99 COMP-5
                        .DcEmpr = QSSHPNET.VarToQDBISignedNum(Me.DcEmpr, 7, 2)   'S9(7)V99 COMP-5
                        ' The three AddDc groups repeat the code-then-two-amounts pattern of the
                        ' QDBI branch.
                        If Not Me.AddDcCode1 Is Nothing Then
                            .AddDcCode1 = QSSHPNET.VBStrToHPStr(Me.AddDcCode1.PadRight(1), 1)
                        Else
                            .AddDcCode1 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        .AddDcEmpe1 = QSSHPNET.VarToQDBISignedNum(Me.AddDcEmpe1, 7, 2)   'S9(7)V99 COMP-5
                        .AddDcEmpr1 = QSSHPNET.VarToQDBISignedNum(Me.AddDcEmpr1, 7, 2)   'S9(7)V99 COMP-5
                        If Not Me.AddDcCode2 Is Nothing Then
                            .AddDcCode2 = QSSHPNET.VBStrToHPStr(Me.AddDcCode2.PadRight(1), 1)
                        Else
                            .AddDcCode2 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        .AddDcEmpe2 = QSSHPNET.VarToQDBISignedNum(Me.AddDcEmpe2, 7, 2)   'S9(7)V99 COMP-5
                        .AddDcEmpr2 = QSSHPNET.VarToQDBISignedNum(Me.AddDcEmpr2, 7, 2)   'S9(7)V99 COMP-5
                        If Not Me.AddDcCode3 Is Nothing Then
                            .AddDcCode3 = QSSHPNET.VBStrToHPStr(Me.AddDcCode3.PadRight(1), 1)
                        Else
                            .AddDcCode3 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        .AddDcEmpe3 = QSSHPNET.VarToQDBISignedNum(Me.AddDcEmpe3, 7, 2)   'S9(7)V99 COMP-5
                        .AddDcEmpr3 = QSSHPNET.VarToQDBISignedNum(Me.AddDcEmpr3, 7, 2)   'S9(7)V99 COMP-5
                        .SickPay = QSSHPNET.VarToQDBISignedNum(Me.SickPay, 7, 2)   'S9(7)V99 COMP-5
                        .Ret1Ts = QSSHPNET.VarToQDBISignedNum(Me.Ret1Ts, 7, 2)   'S9(7)V99 COMP-5
                        .Ret2Ts = QSSHPNET.VarToQDBISignedNum(Me.Ret2Ts, 7, 2)   'S9(7)V99 COMP-5
                        .Ret3Ts = QSSHPNET.VarToQDBISignedNum(Me.Ret3Ts, 7, 2)   'S9(7)V99 COMP-5
                        .Section125 = QSSHPNET.VarToQDBISignedNum(Me.Section125, 7, 2)   'S9(7)V99 COMP-5
                        .OtherNtx = QSSHPNET.VarToQDBISignedNum(Me.OtherNtx, 7, 2)   'S9(7)V99 COMP-5
                        .UncollOasdi = QSSHPNET.VarToQDBISignedNum(Me.UncollOasdi, 7, 2)   'S9(7)V99 COMP-5
                        .UncollMedi = QSSHPNET.VarToQDBISignedNum(Me.UncollMedi, 7, 2)   'S9(7)V99 COMP-5
                        ' City codes come before their amounts here too, unlike the local codes.
                        If Not Me.CityCode1 Is Nothing Then
                            .CityCode1 = QSSHPNET.VBStrToHPStr(Me.CityCode1.PadRight(2), 2)
                        Else
                            .CityCode1 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Me.CityCode2 Is Nothing Then
                            .CityCode2 = QSSHPNET.VBStrToHPStr(Me.CityCode2.PadRight(2), 2)
                        Else
                            .CityCode2 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        .CityGross1 = QSSHPNET.VarToQDBISignedNum(Me.CityGross1, 7, 2)   'S9(7)V99 COMP-5
                        .CityTax1 = QSSHPNET.VarToQDBISignedNum(Me.CityTax1, 7, 2)   'S9(7)V99 COMP-5
                        .CityGross2 = QSSHPNET.VarToQDBISignedNum(Me.CityGross2, 7, 2)   'S9(7)V99 COMP-5
                        .CityTax2 = QSSHPNET.VarToQDBISignedNum(Me.CityTax2, 7, 2)   'S9(7)V99 COMP-5
                        .FitAddbackGross = QSSHPNET.VarToQDBISignedNum(Me.FitAddbackGross, 7, 2)   'S9(7)V99 COMP-5
                        .EmployerHsa = QSSHPNET.VarToQDBISignedNum(Me.EmployerHsa, 7, 2)   'S9(7)V99 COMP-5
                        .SitAddbackGross = QSSHPNET.VarToQDBISignedNum(Me.SitAddbackGross, 7, 2)   'S9(7)V99 COMP-5
                        .Roth401k = QSSHPNET.VarToQDBISignedNum(Me.Roth401k, 7, 2)   'S9(7)V99 COMP-5
                        .Roth403b = QSSHPNET.VarToQDBISignedNum(Me.Roth403b, 7, 2)   'S9(7)V99 COMP-5
                        .EmployerMsa = QSSHPNET.VarToQDBISignedNum(Me.EmployerMsa, 7, 2)   'S9(7)V99 COMP-5
                        .Seber = QSSHPNET.VarToQDBISignedNum(Me.Seber, 7, 2)   'S9(7)V99 COMP-5
                        .AdoptionBen = QSSHPNET.VarToQDBISignedNum(Me.AdoptionBen, 7, 2)   'S9(7)V99 COMP-5
                        .HireExemWages = QSSHPNET.VarToQDBISignedNum(Me.HireExemWages, 7, 2)   'S9(7)V99 COMP-5
                        .EmployerHealth = QSSHPNET.VarToQDBISignedNum(Me.EmployerHealth, 7, 2)   'S9(7)V99 COMP-5
                        .Roth457b = QSSHPNET.VarToQDBISignedNum(Me.Roth457b, 7, 2)   'S9(7)V99 COMP-5
                        .EmployerHealthAdj = QSSHPNET.VarToQDBISignedNum(Me.EmployerHealthAdj, 7, 2)   'S9(7)V99 COMP-5
                        ' The same six-element requirement on RfuAmt applies: fewer elements or a
                        ' Nothing array throws and goes to the Catch below.
                        .RfuAmt_1 = QSSHPNET.VarToQDBISignedNum(Me.RfuAmt(0), 7, 2)   'RFU-AMT, S9(7)V99 COMP-5, occurs 6 times
                        .RfuAmt_2 = QSSHPNET.VarToQDBISignedNum(Me.RfuAmt(1), 7, 2)   'RFU-AMT, S9(7)V99 COMP-5, occurs 6 times
                        .RfuAmt_3 = QSSHPNET.VarToQDBISignedNum(Me.RfuAmt(2), 7, 2)   'RFU-AMT, S9(7)V99 COMP-5, occurs 6 times
                        .RfuAmt_4 = QSSHPNET.VarToQDBISignedNum(Me.RfuAmt(3), 7, 2)   'RFU-AMT, S9(7)V99 COMP-5, occurs 6 times
                        .RfuAmt_5 = QSSHPNET.VarToQDBISignedNum(Me.RfuAmt(4), 7, 2)   'RFU-AMT, S9(7)V99 COMP-5, occurs 6 times
                        .RfuAmt_6 = QSSHPNET.VarToQDBISignedNum(Me.RfuAmt(5), 7, 2)   'RFU-AMT, S9(7)V99 COMP-5, occurs 6 times
                        ' SsnChgDiSsn stays 12-character text in this layout.
                        If Not Me.SsnChgDiSsn Is Nothing Then
                            .SsnChgDiSsn = QSSHPNET.VBStrToHPStr(Me.SsnChgDiSsn.PadRight(12), 12)
                        Else
                            .SsnChgDiSsn = QSSHPNET.VBStrToHPStr(Space(12), 12)
                        End If
                        ' ActualSsn uses the same nine-digit arguments as Ssn in both branches.
                        .ActualSsn = QSSHPNET.VarToHPUnsignedNum(Me.ActualSsn, 9, 0)
                        If Not Me.FaUseFlag Is Nothing Then
                            .FaUseFlag = QSSHPNET.VBStrToHPStr(Me.FaUseFlag.PadRight(1), 1)
                        Else
                            .FaUseFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        ' The Fa text fields keep the 23, 15, 2 and 34 widths used in the QDBI
                        ' branch.
                        If Not Me.FaStateProvince Is Nothing Then
                            .FaStateProvince = QSSHPNET.VBStrToHPStr(Me.FaStateProvince.PadRight(23), 23)
                        Else
                            .FaStateProvince = QSSHPNET.VBStrToHPStr(Space(23), 23)
                        End If
                        If Not Me.FaPostalCode Is Nothing Then
                            .FaPostalCode = QSSHPNET.VBStrToHPStr(Me.FaPostalCode.PadRight(15), 15)
                        Else
                            .FaPostalCode = QSSHPNET.VBStrToHPStr(Space(15), 15)
                        End If
                        If Not Me.FaCountryCode Is Nothing Then
                            .FaCountryCode = QSSHPNET.VBStrToHPStr(Me.FaCountryCode.PadRight(2), 2)
                        Else
                            .FaCountryCode = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Me.FaCountryName Is Nothing Then
                            .FaCountryName = QSSHPNET.VBStrToHPStr(Me.FaCountryName.PadRight(34), 34)
                        Else
                            .FaCountryName = QSSHPNET.VBStrToHPStr(Space(34), 34)
                        End If
                        If Not Me.Rfu Is Nothing Then
                            ' Rfu is padded to 83 characters and written with width 83, so an
                            ' unset Rfu becomes 83 blanks.
                            .Rfu = QSSHPNET.VBStrToHPStr(Me.Rfu.PadRight(83), 83)
                        Else
                            .Rfu = QSSHPNET.VBStrToHPStr(Space(83), 83)
                        End If
                    End With

                    ' Reached only when every HP assignment has succeeded; sHPInt.AsString builds
                    ' the returned text.
                    AsString = sHPInt.AsString
                Catch f As Exception
                    ' The message text is identical to the one in the QDBI branch, so it does not
                    ' show which format was being built when the error occurred.
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>W2REC16.  message>" & f.Message.ToString & "<stacktrace>" & f.StackTrace.ToString)
                    ' As in the QDBI branch, the original exception survives only as message and
                    ' stack-trace text inside the new ApplicationException.
                    Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>W2REC16.  message>" & f.Message.ToString & "<stacktrace>" & f.StackTrace.ToString)
                End Try
            End If
        End Function

    End Structure


End Class
