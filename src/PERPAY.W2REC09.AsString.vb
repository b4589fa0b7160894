' Builds one fixed-width text record from this structure's members, in one of two layouts chosen
' by a format code, and returns it as a string. Each branch copies every member, one by one, into
' a separate record member: sQDBIInt for the "QDBI" layout and sHPInt for any other code. It then
' lets that record produce the final text. Text members are space-padded, and a null member
' becomes blanks of the same width. Numbers, money amounts and the date each go through their own
' QSSHPNet converter. Any failure is shown in a message box and then raised again as an
' ApplicationException, so callers get either a complete string or an exception.
Imports LorroZo.TELTANORNetBase

Imports LorroZo.Interfaces

Partial Public Class PERPAY

    Partial Public Structure W2REC09 : Implements TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Entry point for the IMasterfileRetriever contract. The argument only picks the layout.
        ''' All data comes from the structure's own members, so two calls with the same members and
        ''' the same code build the same record. Both branches assign the record's members first and
        ''' only then read its AsString, so the returned text reflects the values set in this call.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.AsString

            Dim FmtStr As String
            ' Makes the format code case-insensitive and ignores spaces at either end. For
            ' example, " qdbi " becomes "QDBI" and selects the first branch. "HP", an empty string
            ' or any other text falls through to the Else branch.
            FmtStr = Trim(UCase(DataFormatString))

            ' Only the exact normalized value "QDBI" selects this layout. There is no error for an
            ' unknown code; it quietly gets the other layout. A new format would need its own
            ' branch added before the Else.
            If FmtStr = "QDBI" Then

                ' The whole assignment sequence is inside one Try. The first member that fails to
                ' convert stops the build, and no partial string is returned.
                Try

                    ' Inside this With block, every leading-dot target is a member of sQDBIInt,
                    ' and every Me.X source is this structure's own member of the same name. Each
                    ' assignment writes a separate member, so the order of the lines does not
                    ' change any single member's value.
                    With sQDBIInt

                        ' Every text member follows the same null guard. A present value is padded
                        ' with PadRight, and Nothing is replaced by Space of the same width. Both
                        ' paths hand the converter a string of at least the target width, so an
                        ' empty string and a null produce the same blank field.
                        If Not Me.DiNo Is Nothing Then
                            ' In this layout the identifier goes through InflateString with width
                            ' 3 and the "0" argument, unlike the plain text fields. The HP branch
                            ' instead treats the same member as a 2-wide text field. Any change to
                            ' this field's width has to be made in each branch separately.
                            .DiNo = QSSHPNet.InflateString(Me.DiNo.PadRight(3), 3, "0", False)
                        Else
                            .DiNo = QSSHPNet.InflateString(Space(3), 3, "0", False)
                        End If

                        ' Numeric members get no null guard and go straight to the unsigned-number
                        ' converter with the arguments 9 and 0. Whatever the converter does with
                        ' an empty or non-numeric value decides the outcome, and an exception from
                        ' it ends up in the Catch below.
                        .Ssn = QSSHPNet.VarToHPUnsignedNum(Me.Ssn, 9, 0)

                        If Not Me.EmpType Is Nothing Then
                            .EmpType = QSSHPNet.VBStrToHPStr(Me.EmpType.PadRight(1), 1)
                        Else
                            .EmpType = QSSHPNet.VBStrToHPStr(Space(1), 1)
                        End If

                        ' Same unsigned-number conversion as Ssn, with the arguments 6 and 0. The
                        ' HP branch repeats this exact call.
                        .ExtrefNo = QSSHPNet.VarToHPUnsignedNum(Me.ExtrefNo, 6, 0)

                        If Not Me.TaxYear Is Nothing Then
                            .TaxYear = QSSHPNet.VBStrToHPStr(Me.TaxYear.PadRight(4), 4)
                        Else
                            .TaxYear = QSSHPNet.VBStrToHPStr(Space(4), 4)
                        End If

                        ' The date member goes through its own converter with no width argument
                        ' and no null guard. This is the one field in the record whose encoding
                        ' width is set inside QSSHPNet.
                        .DateChanged = QSSHPNet.VBDateToHPUnsignedNum(Me.DateChanged)

                        If Not Me.LastName Is Nothing Then
                            ' PadRight only lengthens a string. For example, "ABC".PadRight(20)
                            ' gives "ABC" followed by 17 spaces, while a 25-character name passes
                            ' through unchanged. Whether anything past 20 is cut off depends on
                            ' VBStrToHPStr and its width argument.
                            .LastName = QSSHPNet.VBStrToHPStr(Me.LastName.PadRight(20), 20)
                        Else
                            .LastName = QSSHPNet.VBStrToHPStr(Space(20), 20)
                        End If

                        If Not Me.FirstName Is Nothing Then
                            .FirstName = QSSHPNet.VBStrToHPStr(Me.FirstName.PadRight(12), 12)
                        Else
                            .FirstName = QSSHPNet.VBStrToHPStr(Space(12), 12)
                        End If

                        If Not Me.Mi Is Nothing Then
                            .Mi = QSSHPNet.VBStrToHPStr(Me.Mi.PadRight(2), 2)
                        Else
                            .Mi = QSSHPNet.VBStrToHPStr(Space(2), 2)
                        End If

                        If Not Me.Suffix Is Nothing Then
                            .Suffix = QSSHPNet.VBStrToHPStr(Me.Suffix.PadRight(4), 4)
                        Else
                            .Suffix = QSSHPNet.VBStrToHPStr(Space(4), 4)
                        End If

                        If Not Me.Street Is Nothing Then
                            .Street = QSSHPNet.VBStrToHPStr(Me.Street.PadRight(30), 30)
                        Else
                            .Street = QSSHPNet.VBStrToHPStr(Space(30), 30)
                        End If

                        If Not Me.City Is Nothing Then
                            .City = QSSHPNet.VBStrToHPStr(Me.City.PadRight(18), 18)
                        Else
                            .City = QSSHPNet.VBStrToHPStr(Space(18), 18)
                        End If

                        If Not Me.State Is Nothing Then
                            .State = QSSHPNet.VBStrToHPStr(Me.State.PadRight(2), 2)
                        Else
                            .State = QSSHPNet.VBStrToHPStr(Space(2), 2)
                        End If

                        If Not Me.ZipCode Is Nothing Then
                            .ZipCode = QSSHPNet.VBStrToHPStr(Me.ZipCode.PadRight(5), 5)
                        Else
                            .ZipCode = QSSHPNet.VBStrToHPStr(Space(5), 5)
                        End If

                        If Not Me.ZipDash Is Nothing Then
                            .ZipDash = QSSHPNet.VBStrToHPStr(Me.ZipDash.PadRight(1), 1)
                        Else
                            .ZipDash = QSSHPNet.VBStrToHPStr(Space(1), 1)
                        End If

                        If Not Me.ZipExt Is Nothing Then
                            .ZipExt = QSSHPNet.VBStrToHPStr(Me.ZipExt.PadRight(4), 4)
                        Else
                            .ZipExt = QSSHPNet.VBStrToHPStr(Space(4), 4)
                        End If

                        If Not Me.PcNo Is Nothing Then
                            .PcNo = QSSHPNet.VBStrToHPStr(Me.PcNo.PadRight(2), 2)
                        Else
                            .PcNo = QSSHPNet.VBStrToHPStr(Space(2), 2)
                        End If

                        If Not Me.RetSystem Is Nothing Then
                            .RetSystem = QSSHPNet.VBStrToHPStr(Me.RetSystem.PadRight(2), 2)
                        Else
                            .RetSystem = QSSHPNet.VBStrToHPStr(Space(2), 2)
                        End If

                        If Not Me.PayLoc Is Nothing Then
                            .PayLoc = QSSHPNet.VBStrToHPStr(Me.PayLoc.PadRight(4), 4)
                        Else
                            .PayLoc = QSSHPNet.VBStrToHPStr(Space(4), 4)
                        End If

                        If Not Me.PayLoc2 Is Nothing Then
                            .PayLoc2 = QSSHPNet.VBStrToHPStr(Me.PayLoc2.PadRight(4), 4)
                        Else
                            .PayLoc2 = QSSHPNet.VBStrToHPStr(Space(4), 4)
                        End If

                        If Not Me.BirthYear Is Nothing Then
                            .BirthYear = QSSHPNet.VBStrToHPStr(Me.BirthYear.PadRight(4), 4)
                        Else
                            .BirthYear = QSSHPNet.VBStrToHPStr(Space(4), 4)
                        End If

                        If Not Me.ExemSit Is Nothing Then
                            .ExemSit = QSSHPNet.VBStrToHPStr(Me.ExemSit.PadRight(2), 2)
                        Else
                            .ExemSit = QSSHPNet.VBStrToHPStr(Space(2), 2)
                        End If

                        If Not Me.EmpInfoRfu Is Nothing Then
                            ' A 36-wide text block handled like the short fields. Widths here and
                            ' in the HP branch match, so edits must keep both in step.
                            .EmpInfoRfu = QSSHPNet.VBStrToHPStr(Me.EmpInfoRfu.PadRight(36), 36)
                        Else
                            .EmpInfoRfu = QSSHPNet.VBStrToHPStr(Space(36), 36)
                        End If

                        If Not Me.ControlDi Is Nothing Then
                            ' The control identifier uses the same InflateString treatment and
                            ' width 3 as DiNo in this layout. In the HP branch it is again a
                            ' 2-wide text field.
                            .ControlDi = QSSHPNet.InflateString(Me.ControlDi.PadRight(3), 3, "0", False)
                        Else
                            .ControlDi = QSSHPNet.InflateString(Space(3), 3, "0", False)
                        End If

                        If Not Me.ControlSeq Is Nothing Then
                            .ControlSeq = QSSHPNet.VBStrToHPStr(Me.ControlSeq.PadRight(5), 5)
                        Else
                            .ControlSeq = QSSHPNet.VBStrToHPStr(Space(5), 5)
                        End If

                        If Not Me.StateCode Is Nothing Then
                            .StateCode = QSSHPNet.VBStrToHPStr(Me.StateCode.PadRight(2), 2)
                        Else
                            .StateCode = QSSHPNet.VBStrToHPStr(Space(2), 2)
                        End If

                        If Not Me.HandEnteredFlag Is Nothing Then
                            .HandEnteredFlag = QSSHPNet.VBStrToHPStr(Me.HandEnteredFlag.PadRight(1), 1)
                        Else
                            .HandEnteredFlag = QSSHPNet.VBStrToHPStr(Space(1), 1)
                        End If

                        If Not Me.RetFlag Is Nothing Then
                            .RetFlag = QSSHPNet.VBStrToHPStr(Me.RetFlag.PadRight(1), 1)
                        Else
                            .RetFlag = QSSHPNet.VBStrToHPStr(Space(1), 1)
                        End If

                        If Not Me.SsnFlag Is Nothing Then
                            .SsnFlag = QSSHPNet.VBStrToHPStr(Me.SsnFlag.PadRight(1), 1)
                        Else
                            .SsnFlag = QSSHPNet.VBStrToHPStr(Space(1), 1)
                        End If

                        If Not Me.W23pSlFlag Is Nothing Then
                            .W23pSlFlag = QSSHPNet.VBStrToHPStr(Me.W23pSlFlag.PadRight(1), 1)
                        Else
                            .W23pSlFlag = QSSHPNet.VBStrToHPStr(Space(1), 1)
                        End If

                        If Not Me.RetplanFlag Is Nothing Then
                            .RetplanFlag = QSSHPNet.VBStrToHPStr(Me.RetplanFlag.PadRight(1), 1)
                        Else
                            .RetplanFlag = QSSHPNet.VBStrToHPStr(Space(1), 1)
                        End If

                        If Not Me.StatEmployee Is Nothing Then
                            .StatEmployee = QSSHPNet.VBStrToHPStr(Me.StatEmployee.PadRight(1), 1)
                        Else
                            .StatEmployee = QSSHPNet.VBStrToHPStr(Space(1), 1)
                        End If

                        If Not Me.RecordSource Is Nothing Then
                            .RecordSource = QSSHPNet.VBStrToHPStr(Me.RecordSource.PadRight(1), 1)
                        Else
                            .RecordSource = QSSHPNet.VBStrToHPStr(Space(1), 1)
                        End If

                        If Not Me.StateGrossIsValid Is Nothing Then
                            .StateGrossIsValid = QSSHPNet.VBStrToHPStr(Me.StateGrossIsValid.PadRight(1), 1)
                        Else
                            .StateGrossIsValid = QSSHPNet.VBStrToHPStr(Space(1), 1)
                        End If

                        If Not Me.SuffixIsValid Is Nothing Then
                            .SuffixIsValid = QSSHPNet.VBStrToHPStr(Me.SuffixIsValid.PadRight(1), 1)
                        Else
                            .SuffixIsValid = QSSHPNet.VBStrToHPStr(Space(1), 1)
                        End If

                        If Not Me.FlagRfu Is Nothing Then
                            ' Padding and width here are both 11, which keeps this flag block
                            ' aligned. The single-character flags above it each use width 1 on
                            ' both sides.
                            .FlagRfu = QSSHPNet.VBStrToHPStr(Me.FlagRfu.PadRight(11), 11)
                        Else
                            .FlagRfu = QSSHPNet.VBStrToHPStr(Space(11), 11)
                        End If

                        ' All money amounts below go through VarToQDBISignedNum with the same
                        ' arguments 7 and 2, and none has a null guard. The HP branch uses this
                        ' same converter and arguments, so amounts are encoded the same way in
                        ' both layouts.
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

                        ' The two local code fields sit after the four local amount fields. They
                        ' follow the same null-to-spaces rule with width 2.
                        If Not Me.LocalCode1 Is Nothing Then
                            .LocalCode1 = QSSHPNet.VBStrToHPStr(Me.LocalCode1.PadRight(2), 2)
                        Else
                            .LocalCode1 = QSSHPNet.VBStrToHPStr(Space(2), 2)
                        End If

                        If Not Me.LocalCode2 Is Nothing Then
                            .LocalCode2 = QSSHPNet.VBStrToHPStr(Me.LocalCode2.PadRight(2), 2)
                        Else
                            .LocalCode2 = QSSHPNet.VBStrToHPStr(Space(2), 2)
                        End If

                        If Not Me.DcCode Is Nothing Then
                            .DcCode = QSSHPNet.VBStrToHPStr(Me.DcCode.PadRight(1), 1)
                        Else
                            .DcCode = QSSHPNet.VBStrToHPStr(Space(1), 1)
                        End If

                        ' The two amounts for the preceding DcCode. The three AddDc groups below
                        ' repeat this pattern: a 1-wide code, then two amounts.
                        .DcEmpe = QSSHPNet.VarToQDBISignedNum(Me.DcEmpe, 7, 2)
                        .DcEmpr = QSSHPNet.VarToQDBISignedNum(Me.DcEmpr, 7, 2)

                        ' The first of three parallel code-plus-two-amounts groups. Adding a
                        ' fourth group would mean new members on both this structure and both
                        ' record types, plus matching lines in each branch.
                        If Not Me.AddDcCode1 Is Nothing Then
                            .AddDcCode1 = QSSHPNet.VBStrToHPStr(Me.AddDcCode1.PadRight(1), 1)
                        Else
                            .AddDcCode1 = QSSHPNet.VBStrToHPStr(Space(1), 1)
                        End If

                        .AddDcEmpe1 = QSSHPNet.VarToQDBISignedNum(Me.AddDcEmpe1, 7, 2)
                        .AddDcEmpr1 = QSSHPNet.VarToQDBISignedNum(Me.AddDcEmpr1, 7, 2)

                        If Not Me.AddDcCode2 Is Nothing Then
                            .AddDcCode2 = QSSHPNet.VBStrToHPStr(Me.AddDcCode2.PadRight(1), 1)
                        Else
                            .AddDcCode2 = QSSHPNet.VBStrToHPStr(Space(1), 1)
                        End If

                        .AddDcEmpe2 = QSSHPNet.VarToQDBISignedNum(Me.AddDcEmpe2, 7, 2)
                        .AddDcEmpr2 = QSSHPNet.VarToQDBISignedNum(Me.AddDcEmpr2, 7, 2)

                        If Not Me.AddDcCode3 Is Nothing Then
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

                        If Not Me.CityCode1 Is Nothing Then
                            .CityCode1 = QSSHPNet.VBStrToHPStr(Me.CityCode1.PadRight(2), 2)
                        Else
                            .CityCode1 = QSSHPNet.VBStrToHPStr(Space(2), 2)
                        End If

                        If Not Me.CityCode2 Is Nothing Then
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
                        ' RfuAmt is indexed from 0 to 9 directly, with no length or null check. It
                        ' must be a non-null array with at least ten elements, or the
                        ' IndexOutOfRange or NullReference error is caught below and raised again
                        ' as an ApplicationException. For example, element 0 feeds RfuAmt_1 and
                        ' element 9 feeds RfuAmt_10.
                        .RfuAmt_1 = QSSHPNet.VarToQDBISignedNum(Me.RfuAmt(0), 7, 2)
                        .RfuAmt_2 = QSSHPNet.VarToQDBISignedNum(Me.RfuAmt(1), 7, 2)
                        .RfuAmt_3 = QSSHPNet.VarToQDBISignedNum(Me.RfuAmt(2), 7, 2)
                        .RfuAmt_4 = QSSHPNet.VarToQDBISignedNum(Me.RfuAmt(3), 7, 2)
                        .RfuAmt_5 = QSSHPNet.VarToQDBISignedNum(Me.RfuAmt(4), 7, 2)
                        .RfuAmt_6 = QSSHPNet.VarToQDBISignedNum(Me.RfuAmt(5), 7, 2)
                        .RfuAmt_7 = QSSHPNet.VarToQDBISignedNum(Me.RfuAmt(6), 7, 2)
                        .RfuAmt_8 = QSSHPNet.VarToQDBISignedNum(Me.RfuAmt(7), 7, 2)
                        .RfuAmt_9 = QSSHPNet.VarToQDBISignedNum(Me.RfuAmt(8), 7, 2)
                        .RfuAmt_10 = QSSHPNet.VarToQDBISignedNum(Me.RfuAmt(9), 7, 2)

                        ' The last member assigned in this layout. It uses the same null-to-spaces
                        ' guard as the other text fields before the record is turned into text.
                        If Not Me.Rfu Is Nothing Then
                            .Rfu = QSSHPNet.VBStrToHPStr(Me.Rfu.PadRight(36), 179)
                        Else
                            .Rfu = QSSHPNet.VBStrToHPStr(Space(36), 179)
                        End If

                    End With

                    ' Reading AsString from the filled record produces the returned text. It has
                    ' to come after the With block, or the string would reflect whatever the
                    ' record held before this call.
                    AsString = sQDBIInt.AsString

                Catch ex As Exception
                    ' The error text names the class and structure and includes the original
                    ' message and stack trace. MsgBox blocks until someone dismisses it, so the
                    ' exception below is raised only after that.
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>W2REC09.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    ' The same text is thrown as a new ApplicationException. The original
                    ' exception object is not attached, so callers see its details only as text
                    ' inside the message.
                    Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>W2REC09.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try

            Else

                ' The HP layout has its own Try with the same error handling. A failure here is
                ' reported with the same text as one in the QDBI branch.
                Try

                    ' Fills sHPInt member by member. It mirrors the QDBI branch except for the
                    ' identifier widths, the extra Filler member and the width of the final text
                    ' field.
                    With sHPInt

                        If Not Me.DiNo Is Nothing Then
                            ' Here the identifier is plain 2-wide text. In the QDBI branch it is
                            ' 3-wide through InflateString, which is why the same member can
                            ' appear differently in the two layouts.
                            .DiNo = QSSHPNet.VBStrToHPStr(Me.DiNo.PadRight(2), 2)
                        Else
                            .DiNo = QSSHPNet.VBStrToHPStr(Space(2), 2)
                        End If

                        ' Filler appears only in this layout. It is converted as an unsigned
                        ' number with the arguments 1 and 0 and has no null guard.
                        .Filler = QSSHPNet.VarToHPUnsignedNum(Me.Filler, 1, 0)
                        ' Same call and arguments as the QDBI branch, so the Ssn field is encoded
                        ' the same way in both layouts.
                        .Ssn = QSSHPNet.VarToHPUnsignedNum(Me.Ssn, 9, 0)

                        If Not Me.EmpType Is Nothing Then
                            .EmpType = QSSHPNet.VBStrToHPStr(Me.EmpType.PadRight(1), 1)
                        Else
                            .EmpType = QSSHPNet.VBStrToHPStr(Space(1), 1)
                        End If

                        .ExtrefNo = QSSHPNet.VarToHPUnsignedNum(Me.ExtrefNo, 6, 0)

                        If Not Me.TaxYear Is Nothing Then
                            .TaxYear = QSSHPNet.VBStrToHPStr(Me.TaxYear.PadRight(4), 4)
                        Else
                            .TaxYear = QSSHPNet.VBStrToHPStr(Space(4), 4)
                        End If

                        ' Same date conversion as the QDBI branch, with no null guard.
                        .DateChanged = QSSHPNet.VBDateToHPUnsignedNum(Me.DateChanged)

                        If Not Me.LastName Is Nothing Then
                            .LastName = QSSHPNet.VBStrToHPStr(Me.LastName.PadRight(20), 20)
                        Else
                            .LastName = QSSHPNet.VBStrToHPStr(Space(20), 20)
                        End If

                        If Not Me.FirstName Is Nothing Then
                            .FirstName = QSSHPNet.VBStrToHPStr(Me.FirstName.PadRight(12), 12)
                        Else
                            .FirstName = QSSHPNet.VBStrToHPStr(Space(12), 12)
                        End If

                        If Not Me.Mi Is Nothing Then
                            .Mi = QSSHPNet.VBStrToHPStr(Me.Mi.PadRight(2), 2)
                        Else
                            .Mi = QSSHPNet.VBStrToHPStr(Space(2), 2)
                        End If

                        If Not Me.Suffix Is Nothing Then
                            .Suffix = QSSHPNet.VBStrToHPStr(Me.Suffix.PadRight(4), 4)
                        Else
                            .Suffix = QSSHPNet.VBStrToHPStr(Space(4), 4)
                        End If

                        If Not Me.Street Is Nothing Then
                            .Street = QSSHPNet.VBStrToHPStr(Me.Street.PadRight(30), 30)
                        Else
                            .Street = QSSHPNet.VBStrToHPStr(Space(30), 30)
                        End If

                        If Not Me.City Is Nothing Then
                            .City = QSSHPNet.VBStrToHPStr(Me.City.PadRight(18), 18)
                        Else
                            .City = QSSHPNet.VBStrToHPStr(Space(18), 18)
                        End If

                        If Not Me.State Is Nothing Then
                            .State = QSSHPNet.VBStrToHPStr(Me.State.PadRight(2), 2)
                        Else
                            .State = QSSHPNet.VBStrToHPStr(Space(2), 2)
                        End If

                        If Not Me.ZipCode Is Nothing Then
                            .ZipCode = QSSHPNet.VBStrToHPStr(Me.ZipCode.PadRight(5), 5)
                        Else
                            .ZipCode = QSSHPNet.VBStrToHPStr(Space(5), 5)
                        End If

                        If Not Me.ZipDash Is Nothing Then
                            .ZipDash = QSSHPNet.VBStrToHPStr(Me.ZipDash.PadRight(1), 1)
                        Else
                            .ZipDash = QSSHPNet.VBStrToHPStr(Space(1), 1)
                        End If

                        If Not Me.ZipExt Is Nothing Then
                            .ZipExt = QSSHPNet.VBStrToHPStr(Me.ZipExt.PadRight(4), 4)
                        Else
                            .ZipExt = QSSHPNet.VBStrToHPStr(Space(4), 4)
                        End If

                        If Not Me.PcNo Is Nothing Then
                            .PcNo = QSSHPNet.VBStrToHPStr(Me.PcNo.PadRight(2), 2)
                        Else
                            .PcNo = QSSHPNet.VBStrToHPStr(Space(2), 2)
                        End If

                        If Not Me.RetSystem Is Nothing Then
                            .RetSystem = QSSHPNet.VBStrToHPStr(Me.RetSystem.PadRight(2), 2)
                        Else
                            .RetSystem = QSSHPNet.VBStrToHPStr(Space(2), 2)
                        End If

                        If Not Me.PayLoc Is Nothing Then
                            .PayLoc = QSSHPNet.VBStrToHPStr(Me.PayLoc.PadRight(4), 4)
                        Else
                            .PayLoc = QSSHPNet.VBStrToHPStr(Space(4), 4)
                        End If

                        If Not Me.PayLoc2 Is Nothing Then
                            .PayLoc2 = QSSHPNet.VBStrToHPStr(Me.PayLoc2.PadRight(4), 4)
                        Else
                            .PayLoc2 = QSSHPNet.VBStrToHPStr(Space(4), 4)
                        End If

                        If Not Me.BirthYear Is Nothing Then
                            .BirthYear = QSSHPNet.VBStrToHPStr(Me.BirthYear.PadRight(4), 4)
                        Else
                            .BirthYear = QSSHPNet.VBStrToHPStr(Space(4), 4)
                        End If

                        If Not Me.ExemSit Is Nothing Then
                            .ExemSit = QSSHPNet.VBStrToHPStr(Me.ExemSit.PadRight(2), 2)
                        Else
                            .ExemSit = QSSHPNet.VBStrToHPStr(Space(2), 2)
                        End If

                        If Not Me.EmpInfoRfu Is Nothing Then
                            .EmpInfoRfu = QSSHPNet.VBStrToHPStr(Me.EmpInfoRfu.PadRight(36), 36)
                        Else
                            .EmpInfoRfu = QSSHPNet.VBStrToHPStr(Space(36), 36)
                        End If

                        If Not Me.ControlDi Is Nothing Then
                            ' Here the control identifier is 2-wide text through VBStrToHPStr,
                            ' matching this branch's handling of DiNo.
                            .ControlDi = QSSHPNet.VBStrToHPStr(Me.ControlDi.PadRight(2), 2)
                        Else
                            .ControlDi = QSSHPNet.VBStrToHPStr(Space(2), 2)
                        End If

                        If Not Me.ControlSeq Is Nothing Then
                            .ControlSeq = QSSHPNet.VBStrToHPStr(Me.ControlSeq.PadRight(5), 5)
                        Else
                            .ControlSeq = QSSHPNet.VBStrToHPStr(Space(5), 5)
                        End If

                        If Not Me.StateCode Is Nothing Then
                            .StateCode = QSSHPNet.VBStrToHPStr(Me.StateCode.PadRight(2), 2)
                        Else
                            .StateCode = QSSHPNet.VBStrToHPStr(Space(2), 2)
                        End If

                        If Not Me.HandEnteredFlag Is Nothing Then
                            .HandEnteredFlag = QSSHPNet.VBStrToHPStr(Me.HandEnteredFlag.PadRight(1), 1)
                        Else
                            .HandEnteredFlag = QSSHPNet.VBStrToHPStr(Space(1), 1)
                        End If

                        If Not Me.RetFlag Is Nothing Then
                            .RetFlag = QSSHPNet.VBStrToHPStr(Me.RetFlag.PadRight(1), 1)
                        Else
                            .RetFlag = QSSHPNet.VBStrToHPStr(Space(1), 1)
                        End If

                        If Not Me.SsnFlag Is Nothing Then
                            .SsnFlag = QSSHPNet.VBStrToHPStr(Me.SsnFlag.PadRight(1), 1)
                        Else
                            .SsnFlag = QSSHPNet.VBStrToHPStr(Space(1), 1)
                        End If

                        If Not Me.W23pSlFlag Is Nothing Then
                            .W23pSlFlag = QSSHPNet.VBStrToHPStr(Me.W23pSlFlag.PadRight(1), 1)
                        Else
                            .W23pSlFlag = QSSHPNet.VBStrToHPStr(Space(1), 1)
                        End If

                        If Not Me.RetplanFlag Is Nothing Then
                            .RetplanFlag = QSSHPNet.VBStrToHPStr(Me.RetplanFlag.PadRight(1), 1)
                        Else
                            .RetplanFlag = QSSHPNet.VBStrToHPStr(Space(1), 1)
                        End If

                        If Not Me.StatEmployee Is Nothing Then
                            .StatEmployee = QSSHPNet.VBStrToHPStr(Me.StatEmployee.PadRight(1), 1)
                        Else
                            .StatEmployee = QSSHPNet.VBStrToHPStr(Space(1), 1)
                        End If

                        If Not Me.RecordSource Is Nothing Then
                            .RecordSource = QSSHPNet.VBStrToHPStr(Me.RecordSource.PadRight(1), 1)
                        Else
                            .RecordSource = QSSHPNet.VBStrToHPStr(Space(1), 1)
                        End If

                        If Not Me.StateGrossIsValid Is Nothing Then
                            .StateGrossIsValid = QSSHPNet.VBStrToHPStr(Me.StateGrossIsValid.PadRight(1), 1)
                        Else
                            .StateGrossIsValid = QSSHPNet.VBStrToHPStr(Space(1), 1)
                        End If

                        If Not Me.SuffixIsValid Is Nothing Then
                            .SuffixIsValid = QSSHPNet.VBStrToHPStr(Me.SuffixIsValid.PadRight(1), 1)
                        Else
                            .SuffixIsValid = QSSHPNet.VBStrToHPStr(Space(1), 1)
                        End If

                        If Not Me.FlagRfu Is Nothing Then
                            .FlagRfu = QSSHPNet.VBStrToHPStr(Me.FlagRfu.PadRight(11), 11)
                        Else
                            .FlagRfu = QSSHPNet.VBStrToHPStr(Space(11), 11)
                        End If

                        ' Money amounts use the same QDBI signed-number converter and the
                        ' arguments 7 and 2 in this branch too. A change to one amount's encoding
                        ' has to be applied in both branches.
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

                        If Not Me.LocalCode1 Is Nothing Then
                            .LocalCode1 = QSSHPNet.VBStrToHPStr(Me.LocalCode1.PadRight(2), 2)
                        Else
                            .LocalCode1 = QSSHPNet.VBStrToHPStr(Space(2), 2)
                        End If

                        If Not Me.LocalCode2 Is Nothing Then
                            .LocalCode2 = QSSHPNet.VBStrToHPStr(Me.LocalCode2.PadRight(2), 2)
                        Else
                            .LocalCode2 = QSSHPNet.VBStrToHPStr(Space(2), 2)
                        End If

                        If Not Me.DcCode Is Nothing Then
                            .DcCode = QSSHPNet.VBStrToHPStr(Me.DcCode.PadRight(1), 1)
                        Else
                            .DcCode = QSSHPNet.VBStrToHPStr(Space(1), 1)
                        End If

                        .DcEmpe = QSSHPNet.VarToQDBISignedNum(Me.DcEmpe, 7, 2)
                        .DcEmpr = QSSHPNet.VarToQDBISignedNum(Me.DcEmpr, 7, 2)

                        If Not Me.AddDcCode1 Is Nothing Then
                            .AddDcCode1 = QSSHPNet.VBStrToHPStr(Me.AddDcCode1.PadRight(1), 1)
                        Else
                            .AddDcCode1 = QSSHPNet.VBStrToHPStr(Space(1), 1)
                        End If

                        .AddDcEmpe1 = QSSHPNet.VarToQDBISignedNum(Me.AddDcEmpe1, 7, 2)
                        .AddDcEmpr1 = QSSHPNet.VarToQDBISignedNum(Me.AddDcEmpr1, 7, 2)

                        If Not Me.AddDcCode2 Is Nothing Then
                            .AddDcCode2 = QSSHPNet.VBStrToHPStr(Me.AddDcCode2.PadRight(1), 1)
                        Else
                            .AddDcCode2 = QSSHPNet.VBStrToHPStr(Space(1), 1)
                        End If

                        .AddDcEmpe2 = QSSHPNet.VarToQDBISignedNum(Me.AddDcEmpe2, 7, 2)
                        .AddDcEmpr2 = QSSHPNet.VarToQDBISignedNum(Me.AddDcEmpr2, 7, 2)

                        If Not Me.AddDcCode3 Is Nothing Then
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

                        If Not Me.CityCode1 Is Nothing Then
                            .CityCode1 = QSSHPNet.VBStrToHPStr(Me.CityCode1.PadRight(2), 2)
                        Else
                            .CityCode1 = QSSHPNet.VBStrToHPStr(Space(2), 2)
                        End If

                        If Not Me.CityCode2 Is Nothing Then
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
                        ' The same fixed indexing of RfuAmt from 0 to 9 as in the QDBI branch, so
                        ' the same rule applies: a non-null array with at least ten elements.
                        .RfuAmt_1 = QSSHPNet.VarToQDBISignedNum(Me.RfuAmt(0), 7, 2)
                        .RfuAmt_2 = QSSHPNet.VarToQDBISignedNum(Me.RfuAmt(1), 7, 2)
                        .RfuAmt_3 = QSSHPNet.VarToQDBISignedNum(Me.RfuAmt(2), 7, 2)
                        .RfuAmt_4 = QSSHPNet.VarToQDBISignedNum(Me.RfuAmt(3), 7, 2)
                        .RfuAmt_5 = QSSHPNet.VarToQDBISignedNum(Me.RfuAmt(4), 7, 2)
                        .RfuAmt_6 = QSSHPNet.VarToQDBISignedNum(Me.RfuAmt(5), 7, 2)
                        .RfuAmt_7 = QSSHPNet.VarToQDBISignedNum(Me.RfuAmt(6), 7, 2)
                        .RfuAmt_8 = QSSHPNet.VarToQDBISignedNum(Me.RfuAmt(7), 7, 2)
                        .RfuAmt_9 = QSSHPNet.VarToQDBISignedNum(Me.RfuAmt(8), 7, 2)
                        .RfuAmt_10 = QSSHPNet.VarToQDBISignedNum(Me.RfuAmt(9), 7, 2)

                        If Not Me.Rfu Is Nothing Then
                            ' The final text field is padded to 180 and given width 180, so a
                            ' short or null value becomes exactly 180 characters before
                            ' conversion.
                            .Rfu = QSSHPNet.VBStrToHPStr(Me.Rfu.PadRight(180), 180)
                        Else
                            .Rfu = QSSHPNet.VBStrToHPStr(Space(180), 180)
                        End If

                    End With

                    ' As in the QDBI branch, the record is read only after all its members are set
                    ' in this call.
                    AsString = sHPInt.AsString

                Catch ex As Exception
                    ' Same message-box report as the QDBI branch. It blocks until dismissed.
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>W2REC09.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    ' The same text is thrown again as an ApplicationException, without the
                    ' original exception attached.
                    Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>W2REC09.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End If

        End Function

    End Structure

End Class
