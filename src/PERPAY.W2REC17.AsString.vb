' Serializes one W2REC17 record into fixed-width text by copying each of its members into an
' internal buffer structure and then returning that buffer's own AsString result. The format
' argument picks the buffer: "QDBI", after trimming and uppercasing, fills sQDBIInt, and every
' other value fills sHPInt. Text members are padded with PadRight, or replaced by spaces when
' Nothing, before VBStrToHPStr converts them. Identifier members such as Ssn, ExtrefNo and
' ControlDi go through VarToHPUnsignedNum, money amounts through VarToQDBISignedNum, and
' DateChanged through VBDateToHPUnsignedNum. Because the buffers are fields of the structure, each
' call overwrites their contents, and any conversion error is shown in a message box and then
' rethrown as an ApplicationException.
Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase
Partial Public Class PERPAY

#Region "Structures"
    Partial Public Structure W2REC17
        Implements TELTANORNetBase.IMasterfileRetriever

#Region "Code"

#Region " AsString"

#Region " AsString(DataFormatString) As String Implements QSSNETBase.IMasterfileRetriever.AsString"

        ''' <summary>
        ''' This function compiles all of the data elements of the structure as a string
        ''' using the format string provided.
        ''' </summary>
        ''' <param name="DataFormatString">A string specifying the data format to be returned.  Default 
        ''' format string is the HP database string.</param>
        ''' <returns>Success:  A string containing the requested string of data.</returns>
        Public Function AsString(ByVal DataFormatString As String) As String Implements QSSNETBase.IMasterfileRetriever.AsString
            Dim TrimAndCapFormat As String

            ' Uppercasing and then trimming lets callers pass the format name in any case and with
            ' stray spaces. For example, " qdbi " becomes "QDBI" and matches the first case below.
            TrimAndCapFormat = Trim(UCase(DataFormatString))

            ' Only the exact text QDBI, after normalisation, selects the QDBI layout. Any other
            ' value, such as HP, an empty or missing argument, or a misspelling, falls through to
            ' Case Else and is written in the sHPInt layout without raising an error.
            Select Case TrimAndCapFormat
                Case "QDBI"
                    ' The Try covers every conversion in this branch. A failing helper, a Nothing
                    ' RfuAmt array, or one with fewer than four elements all end in the Catch
                    ' below. Fields of sQDBIInt that were assigned before the failure keep their
                    ' new values.
                    Try
                        ' Inside this With block, a leading dot names a field of the sQDBIInt
                        ' buffer, while a bare name such as LastName reads the W2REC17 member of
                        ' the same name. The assignments change the buffer held in this structure
                        ' instance in place. The DiNo step just below passes DiNo through
                        ' InflateString with 3, "0" and False as one field. The sHPInt branch
                        ' instead writes it as a 2-wide DiNo plus a separate 1-wide Filler.
                        With sQDBIInt

                            ' For the string variables, ensure that no nulls are returned, and that
                            ' the proper sized string is returned by padding the varible with spaces.


                            .DiNo = QSSNETBase.QSSHPNET.InflateString(DiNo, 3, "0", False)
                            ' Ssn goes through the unsigned-number helper with 9 and 0 rather than
                            ' through the string helper, the same arguments used later for
                            ' ActualSsn. This call is qualified through TELTANORNetBase, while
                            ' most calls in the branch go through QSSNETBase.
                            .Ssn = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(Ssn, 9, 0)
                            ' Every text member is guarded the same way, because calling PadRight
                            ' on Nothing would throw a NullReferenceException. The Else path sends
                            ' a string of spaces of the field width instead. As a result, both
                            ' Nothing and an empty string reach VBStrToHPStr as one space for this
                            ' 1-wide field.
                            If EmpType IsNot Nothing Then
                                .EmpType = QSSNETBase.QSSHPNET.VBStrToHPStr(EmpType.PadRight(1), 1)
                            Else
                                .EmpType = QSSNETBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' ExtrefNo is numeric and passed with 6 and 0. Like the other numeric
                            ' members, it has no Nothing check, so an empty value is handled by
                            ' whatever the helper does with it.
                            .ExtrefNo = QSSNETBase.QSSHPNET.VarToHPUnsignedNum(ExtrefNo, 6, 0)
                            ' TaxYear is kept as text with width 4. A value of "ab" becomes "ab  "
                            ' after PadRight(4), and Nothing becomes four spaces.
                            If TaxYear IsNot Nothing Then
                                .TaxYear = QSSNETBase.QSSHPNET.VBStrToHPStr(TaxYear.PadRight(4), 4)
                            Else
                                .TaxYear = QSSNETBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If
                            ' DateChanged is the only member converted by VBDateToHPUnsignedNum.
                            ' The call takes no width arguments, so the size of its output is set
                            ' entirely by that helper.
                            .DateChanged = QSSNETBase.QSSHPNET.VBDateToHPUnsignedNum(DateChanged)
                            ' PadRight only adds spaces and never shortens. "Abc" becomes "Abc"
                            ' followed by 17 spaces, but a 25-character LastName stays 25
                            ' characters. Any cutting to 20 is left to VBStrToHPStr, which
                            ' receives the width as its second argument.
                            If LastName IsNot Nothing Then
                                .LastName = QSSNETBase.QSSHPNET.VBStrToHPStr(LastName.PadRight(20), 20)
                            Else
                                .LastName = QSSNETBase.QSSHPNET.VBStrToHPStr(Space(20), 20)
                            End If
                            ' FirstName, Mi and Suffix follow with widths 12, 2 and 4. The name
                            ' members padded here therefore total 20 + 12 + 2 + 4 = 38 characters.
                            If FirstName IsNot Nothing Then
                                .FirstName = QSSNETBase.QSSHPNET.VBStrToHPStr(FirstName.PadRight(12), 12)
                            Else
                                .FirstName = QSSNETBase.QSSHPNET.VBStrToHPStr(Space(12), 12)
                            End If
                            If Mi IsNot Nothing Then
                                .Mi = QSSNETBase.QSSHPNET.VBStrToHPStr(Mi.PadRight(2), 2)
                            Else
                                .Mi = QSSNETBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Suffix IsNot Nothing Then
                                .Suffix = QSSNETBase.QSSHPNET.VBStrToHPStr(Suffix.PadRight(4), 4)
                            Else
                                .Suffix = QSSNETBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If
                            ' Street, City and State are padded to 30, 18 and 2 characters. Each
                            ' is checked for Nothing on its own, so a missing City does not blank
                            ' Street or State.
                            If Street IsNot Nothing Then
                                .Street = QSSNETBase.QSSHPNET.VBStrToHPStr(Street.PadRight(30), 30)
                            Else
                                .Street = QSSNETBase.QSSHPNET.VBStrToHPStr(Space(30), 30)
                            End If
                            If City IsNot Nothing Then
                                .City = QSSNETBase.QSSHPNET.VBStrToHPStr(City.PadRight(18), 18)
                            Else
                                .City = QSSNETBase.QSSHPNET.VBStrToHPStr(Space(18), 18)
                            End If
                            If State IsNot Nothing Then
                                .State = QSSNETBase.QSSHPNET.VBStrToHPStr(State.PadRight(2), 2)
                            Else
                                .State = QSSNETBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' The postal code is held as three separate members of widths 5, 1 and
                            ' 4. A record with only ZipCode set still sends one space for ZipDash
                            ' and four for ZipExt, five spaces in all.
                            If ZipCode IsNot Nothing Then
                                .ZipCode = QSSNETBase.QSSHPNET.VBStrToHPStr(ZipCode.PadRight(5), 5)
                            Else
                                .ZipCode = QSSNETBase.QSSHPNET.VBStrToHPStr(Space(5), 5)
                            End If
                            If ZipDash IsNot Nothing Then
                                .ZipDash = QSSNETBase.QSSHPNET.VBStrToHPStr(ZipDash.PadRight(1), 1)
                            Else
                                .ZipDash = QSSNETBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If ZipExt IsNot Nothing Then
                                .ZipExt = QSSNETBase.QSSHPNET.VBStrToHPStr(ZipExt.PadRight(4), 4)
                            Else
                                .ZipExt = QSSNETBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If
                            ' PcNo and RetSystem are 2 wide, and PayLoc and PayLoc2 are 4 wide.
                            ' They are passed as text, so this code only adds trailing spaces and
                            ' leaves leading zeros or letters in them as they are.
                            If PcNo IsNot Nothing Then
                                .PcNo = QSSNETBase.QSSHPNET.VBStrToHPStr(PcNo.PadRight(2), 2)
                            Else
                                .PcNo = QSSNETBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If RetSystem IsNot Nothing Then
                                .RetSystem = QSSNETBase.QSSHPNET.VBStrToHPStr(RetSystem.PadRight(2), 2)
                            Else
                                .RetSystem = QSSNETBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If PayLoc IsNot Nothing Then
                                .PayLoc = QSSNETBase.QSSHPNET.VBStrToHPStr(PayLoc.PadRight(4), 4)
                            Else
                                .PayLoc = QSSNETBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If
                            If PayLoc2 IsNot Nothing Then
                                .PayLoc2 = QSSNETBase.QSSHPNET.VBStrToHPStr(PayLoc2.PadRight(4), 4)
                            Else
                                .PayLoc2 = QSSNETBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If
                            ' BirthYear is text with width 4, padded on the right. A shorter value
                            ' is therefore left-aligned with trailing spaces rather than filled
                            ' with zeros.
                            If BirthYear IsNot Nothing Then
                                .BirthYear = QSSNETBase.QSSHPNET.VBStrToHPStr(BirthYear.PadRight(4), 4)
                            Else
                                .BirthYear = QSSNETBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If
                            If ExemSit IsNot Nothing Then
                                .ExemSit = QSSNETBase.QSSHPNET.VBStrToHPStr(ExemSit.PadRight(2), 2)
                            Else
                                .ExemSit = QSSNETBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' EmpInfoRfu is the widest text member in this part of the record at
                            ' 36 characters; a Nothing value sends 36 spaces.
                            If EmpInfoRfu IsNot Nothing Then
                                .EmpInfoRfu = QSSNETBase.QSSHPNET.VBStrToHPStr(EmpInfoRfu.PadRight(36), 36)
                            Else
                                .EmpInfoRfu = QSSNETBase.QSSHPNET.VBStrToHPStr(Space(36), 36)
                            End If
                            ' ControlDi is numeric with 3 and 0, while the ControlSeq member just
                            ' after it is text of width 5. The two members of this pair therefore
                            ' go through different helpers and follow different rules for empty
                            ' input.
                            .ControlDi = QSSNETBase.QSSHPNET.VarToHPUnsignedNum(ControlDi, 3, 0)
                            If ControlSeq IsNot Nothing Then
                                .ControlSeq = QSSNETBase.QSSHPNET.VBStrToHPStr(ControlSeq.PadRight(5), 5)
                            Else
                                .ControlSeq = QSSNETBase.QSSHPNET.VBStrToHPStr(Space(5), 5)
                            End If
                            ' StateCode is a separate 2-wide text member from State above. Each is
                            ' checked and padded independently, so either can be blank while the
                            ' other is filled.
                            If StateCode IsNot Nothing Then
                                .StateCode = QSSNETBase.QSSHPNET.VBStrToHPStr(StateCode.PadRight(2), 2)
                            Else
                                .StateCode = QSSNETBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' Every member from HandEnteredFlag through SsnChgFlag is a
                            ' one-character flag. Nothing or an empty string becomes a single
                            ' space. A longer value such as "YES" is not shortened by PadRight(1),
                            ' which leaves the width limit to VBStrToHPStr.
                            If HandEnteredFlag IsNot Nothing Then
                                .HandEnteredFlag = QSSNETBase.QSSHPNET.VBStrToHPStr(HandEnteredFlag.PadRight(1), 1)
                            Else
                                .HandEnteredFlag = QSSNETBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If RetFlag IsNot Nothing Then
                                .RetFlag = QSSNETBase.QSSHPNET.VBStrToHPStr(RetFlag.PadRight(1), 1)
                            Else
                                .RetFlag = QSSNETBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If SsnFlag IsNot Nothing Then
                                .SsnFlag = QSSNETBase.QSSHPNET.VBStrToHPStr(SsnFlag.PadRight(1), 1)
                            Else
                                .SsnFlag = QSSNETBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If W23pSlFlag IsNot Nothing Then
                                .W23pSlFlag = QSSNETBase.QSSHPNET.VBStrToHPStr(W23pSlFlag.PadRight(1), 1)
                            Else
                                .W23pSlFlag = QSSNETBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If RetplanFlag IsNot Nothing Then
                                .RetplanFlag = QSSNETBase.QSSHPNET.VBStrToHPStr(RetplanFlag.PadRight(1), 1)
                            Else
                                .RetplanFlag = QSSNETBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If StatEmployee IsNot Nothing Then
                                .StatEmployee = QSSNETBase.QSSHPNET.VBStrToHPStr(StatEmployee.PadRight(1), 1)
                            Else
                                .StatEmployee = QSSNETBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If RecordSource IsNot Nothing Then
                                .RecordSource = QSSNETBase.QSSHPNET.VBStrToHPStr(RecordSource.PadRight(1), 1)
                            Else
                                .RecordSource = QSSNETBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' StateGrossIsValid and SuffixIsValid are handled as text like the
                            ' other flags. Whatever single character they hold is copied through,
                            ' and nothing here checks it against the StateGross or Suffix values.
                            If StateGrossIsValid IsNot Nothing Then
                                .StateGrossIsValid = QSSNETBase.QSSHPNET.VBStrToHPStr(StateGrossIsValid.PadRight(1), 1)
                            Else
                                .StateGrossIsValid = QSSNETBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If SuffixIsValid IsNot Nothing Then
                                .SuffixIsValid = QSSNETBase.QSSHPNET.VBStrToHPStr(SuffixIsValid.PadRight(1), 1)
                            Else
                                .SuffixIsValid = QSSNETBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If SuppressW2Print IsNot Nothing Then
                                .SuppressW2Print = QSSNETBase.QSSHPNET.VBStrToHPStr(SuppressW2Print.PadRight(1), 1)
                            Else
                                .SuppressW2Print = QSSNETBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If SsnChgFlag IsNot Nothing Then
                                .SsnChgFlag = QSSNETBase.QSSHPNET.VBStrToHPStr(SsnChgFlag.PadRight(1), 1)
                            Else
                                .SsnChgFlag = QSSNETBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' FlagRfu closes the flag group with a width of 9; Nothing yields nine
                            ' spaces.
                            If FlagRfu IsNot Nothing Then
                                .FlagRfu = QSSNETBase.QSSHPNET.VBStrToHPStr(FlagRfu.PadRight(9), 9)
                            Else
                                .FlagRfu = QSSNETBase.QSSHPNET.VBStrToHPStr(Space(9), 9)
                            End If
                            ' Every money amount from FedGross onward goes through
                            ' VarToQDBISignedNum with the arguments 7 and 2. The sHPInt branch
                            ' below uses the same helper and arguments, so amounts are converted
                            ' identically whichever layout is chosen.
                            .FedGross = QSSNETBase.QSSHPNET.VarToQDBISignedNum(FedGross, 7, 2)
                            .FicaGross = QSSNETBase.QSSHPNET.VarToQDBISignedNum(FicaGross, 7, 2)
                            .Fica = QSSNETBase.QSSHPNET.VarToQDBISignedNum(Fica, 7, 2)
                            .MedicareGross = QSSNETBase.QSSHPNET.VarToQDBISignedNum(MedicareGross, 7, 2)
                            .Medicare = QSSNETBase.QSSHPNET.VarToQDBISignedNum(Medicare, 7, 2)
                            .Fit = QSSNETBase.QSSHPNET.VarToQDBISignedNum(Fit, 7, 2)
                            .Sit = QSSNETBase.QSSHPNET.VarToQDBISignedNum(Sit, 7, 2)
                            .Sdi = QSSNETBase.QSSHPNET.VarToQDBISignedNum(Sdi, 7, 2)
                            .Eic = QSSNETBase.QSSHPNET.VarToQDBISignedNum(Eic, 7, 2)
                            .CarAmount = QSSNETBase.QSSHPNET.VarToQDBISignedNum(CarAmount, 7, 2)
                            .FringeOther = QSSNETBase.QSSHPNET.VarToQDBISignedNum(FringeOther, 7, 2)
                            ' NtxGross, Gli and Sui, like the amounts before them, are copied
                            ' one-for-one from the W2REC17 member of the same name. No amount is
                            ' derived from another here, so any totals must already be correct in
                            ' the members.
                            .NtxGross = QSSNETBase.QSSHPNET.VarToQDBISignedNum(NtxGross, 7, 2)
                            .Gli = QSSNETBase.QSSHPNET.VarToQDBISignedNum(Gli, 7, 2)
                            .Sui = QSSNETBase.QSSHPNET.VarToQDBISignedNum(Sui, 7, 2)
                            .NqpNon457 = QSSNETBase.QSSHPNET.VarToQDBISignedNum(NqpNon457, 7, 2)
                            .Nqp457 = QSSNETBase.QSSHPNET.VarToQDBISignedNum(Nqp457, 7, 2)
                            .Eme = QSSNETBase.QSSHPNET.VarToQDBISignedNum(Eme, 7, 2)
                            ' StateGross is written as an amount whatever the StateGrossIsValid
                            ' flag holds; the two are converted independently of each other.
                            .StateGross = QSSNETBase.QSSHPNET.VarToQDBISignedNum(StateGross, 7, 2)
                            .RetAddBack = QSSNETBase.QSSHPNET.VarToQDBISignedNum(RetAddBack, 7, 2)
                            .DepCare = QSSNETBase.QSSHPNET.VarToQDBISignedNum(DepCare, 7, 2)
                            ' Local amounts come in gross-and-tax pairs numbered 1 and 2. Their
                            ' codes, LocalCode1 and LocalCode2, are written after all four amounts
                            ' rather than beside them.
                            .LocalGross1 = QSSNETBase.QSSHPNET.VarToQDBISignedNum(LocalGross1, 7, 2)
                            .LocalTax1 = QSSNETBase.QSSHPNET.VarToQDBISignedNum(LocalTax1, 7, 2)
                            .LocalGross2 = QSSNETBase.QSSHPNET.VarToQDBISignedNum(LocalGross2, 7, 2)
                            .LocalTax2 = QSSNETBase.QSSHPNET.VarToQDBISignedNum(LocalTax2, 7, 2)
                            ' LocalCode1 and LocalCode2 are 2-wide text codes. Each gets two
                            ' spaces when Nothing, so a missing code does not affect the amounts
                            ' above.
                            If LocalCode1 IsNot Nothing Then
                                .LocalCode1 = QSSNETBase.QSSHPNET.VBStrToHPStr(LocalCode1.PadRight(2), 2)
                            Else
                                .LocalCode1 = QSSNETBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If LocalCode2 IsNot Nothing Then
                                .LocalCode2 = QSSNETBase.QSSHPNET.VBStrToHPStr(LocalCode2.PadRight(2), 2)
                            Else
                                .LocalCode2 = QSSNETBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' DcCode is a single-character text code followed by its DcEmpe and
                            ' DcEmpr amounts. The same code-then-two-amounts pattern repeats for
                            ' AddDcCode1 through AddDcCode3, giving four sets in all.
                            If DcCode IsNot Nothing Then
                                .DcCode = QSSNETBase.QSSHPNET.VBStrToHPStr(DcCode.PadRight(1), 1)
                            Else
                                .DcCode = QSSNETBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            .DcEmpe = QSSNETBase.QSSHPNET.VarToQDBISignedNum(DcEmpe, 7, 2)
                            .DcEmpr = QSSNETBase.QSSHPNET.VarToQDBISignedNum(DcEmpr, 7, 2)
                            If AddDcCode1 IsNot Nothing Then
                                .AddDcCode1 = QSSNETBase.QSSHPNET.VBStrToHPStr(AddDcCode1.PadRight(1), 1)
                            Else
                                .AddDcCode1 = QSSNETBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            .AddDcEmpe1 = QSSNETBase.QSSHPNET.VarToQDBISignedNum(AddDcEmpe1, 7, 2)
                            .AddDcEmpr1 = QSSNETBase.QSSHPNET.VarToQDBISignedNum(AddDcEmpr1, 7, 2)
                            If AddDcCode2 IsNot Nothing Then
                                .AddDcCode2 = QSSNETBase.QSSHPNET.VBStrToHPStr(AddDcCode2.PadRight(1), 1)
                            Else
                                .AddDcCode2 = QSSNETBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            .AddDcEmpe2 = QSSNETBase.QSSHPNET.VarToQDBISignedNum(AddDcEmpe2, 7, 2)
                            .AddDcEmpr2 = QSSNETBase.QSSHPNET.VarToQDBISignedNum(AddDcEmpr2, 7, 2)
                            ' AddDcCode3 is the last of the additional sets. When its code is
                            ' Nothing it sends one space, and its two amounts are still converted
                            ' from their members.
                            If AddDcCode3 IsNot Nothing Then
                                .AddDcCode3 = QSSNETBase.QSSHPNET.VBStrToHPStr(AddDcCode3.PadRight(1), 1)
                            Else
                                .AddDcCode3 = QSSNETBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            .AddDcEmpe3 = QSSNETBase.QSSHPNET.VarToQDBISignedNum(AddDcEmpe3, 7, 2)
                            .AddDcEmpr3 = QSSNETBase.QSSHPNET.VarToQDBISignedNum(AddDcEmpr3, 7, 2)
                            ' SickPay through UncollMedi are further amounts using 7 and 2, with
                            ' no text members between them.
                            .SickPay = QSSNETBase.QSSHPNET.VarToQDBISignedNum(SickPay, 7, 2)
                            .Ret1Ts = QSSNETBase.QSSHPNET.VarToQDBISignedNum(Ret1Ts, 7, 2)
                            .Ret2Ts = QSSNETBase.QSSHPNET.VarToQDBISignedNum(Ret2Ts, 7, 2)
                            .Ret3Ts = QSSNETBase.QSSHPNET.VarToQDBISignedNum(Ret3Ts, 7, 2)
                            .Section125 = QSSNETBase.QSSHPNET.VarToQDBISignedNum(Section125, 7, 2)
                            .OtherNtx = QSSNETBase.QSSHPNET.VarToQDBISignedNum(OtherNtx, 7, 2)
                            .UncollOasdi = QSSNETBase.QSSHPNET.VarToQDBISignedNum(UncollOasdi, 7, 2)
                            .UncollMedi = QSSNETBase.QSSHPNET.VarToQDBISignedNum(UncollMedi, 7, 2)
                            ' CityCode1 and CityCode2 are 2-wide text codes. Unlike the local
                            ' block, these codes are written before their CityGross and CityTax
                            ' amounts.
                            If CityCode1 IsNot Nothing Then
                                .CityCode1 = QSSNETBase.QSSHPNET.VBStrToHPStr(CityCode1.PadRight(2), 2)
                            Else
                                .CityCode1 = QSSNETBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If CityCode2 IsNot Nothing Then
                                .CityCode2 = QSSNETBase.QSSHPNET.VBStrToHPStr(CityCode2.PadRight(2), 2)
                            Else
                                .CityCode2 = QSSNETBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            .CityGross1 = QSSNETBase.QSSHPNET.VarToQDBISignedNum(CityGross1, 7, 2)
                            .CityTax1 = QSSNETBase.QSSHPNET.VarToQDBISignedNum(CityTax1, 7, 2)
                            .CityGross2 = QSSNETBase.QSSHPNET.VarToQDBISignedNum(CityGross2, 7, 2)
                            .CityTax2 = QSSNETBase.QSSHPNET.VarToQDBISignedNum(CityTax2, 7, 2)
                            ' FitAddbackGross through StateOtherNtx are a run of fourteen amounts
                            ' written the same way, each read from the member with the same name.
                            .FitAddbackGross = QSSNETBase.QSSHPNET.VarToQDBISignedNum(FitAddbackGross, 7, 2)
                            .EmployerHsa = QSSNETBase.QSSHPNET.VarToQDBISignedNum(EmployerHsa, 7, 2)
                            .SitAddbackGross = QSSNETBase.QSSHPNET.VarToQDBISignedNum(SitAddbackGross, 7, 2)
                            .Roth401k = QSSNETBase.QSSHPNET.VarToQDBISignedNum(Roth401k, 7, 2)
                            .Roth403b = QSSNETBase.QSSHPNET.VarToQDBISignedNum(Roth403b, 7, 2)
                            .EmployerMsa = QSSNETBase.QSSHPNET.VarToQDBISignedNum(EmployerMsa, 7, 2)
                            .Seber = QSSNETBase.QSSHPNET.VarToQDBISignedNum(Seber, 7, 2)
                            .AdoptionBen = QSSNETBase.QSSHPNET.VarToQDBISignedNum(AdoptionBen, 7, 2)
                            .HireExemWages = QSSNETBase.QSSHPNET.VarToQDBISignedNum(HireExemWages, 7, 2)
                            .EmployerHealth = QSSNETBase.QSSHPNET.VarToQDBISignedNum(EmployerHealth, 7, 2)
                            .Roth457b = QSSNETBase.QSSHPNET.VarToQDBISignedNum(Roth457b, 7, 2)
                            .EmployerHealthAdj = QSSNETBase.QSSHPNET.VarToQDBISignedNum(EmployerHealthAdj, 7, 2)
                            .StateNtxGross = QSSNETBase.QSSHPNET.VarToQDBISignedNum(StateNtxGross, 7, 2)
                            .StateOtherNtx = QSSNETBase.QSSHPNET.VarToQDBISignedNum(StateOtherNtx, 7, 2)
                            ' The four RfuAmt_ buffer fields are filled from array positions 0
                            ' through 3, so RfuAmt(0) lands in RfuAmt_1. The array must exist and
                            ' hold at least four elements, or the indexing throws into the Catch.
                            ' Elements past index 3 are ignored.
                            .RfuAmt_1 = QSSNETBase.QSSHPNET.VarToQDBISignedNum(RfuAmt(0), 7, 2)
                            .RfuAmt_2 = QSSNETBase.QSSHPNET.VarToQDBISignedNum(RfuAmt(1), 7, 2)
                            .RfuAmt_3 = QSSNETBase.QSSHPNET.VarToQDBISignedNum(RfuAmt(2), 7, 2)
                            .RfuAmt_4 = QSSNETBase.QSSHPNET.VarToQDBISignedNum(RfuAmt(3), 7, 2)
                            ' SsnChgDiSsn is text with width 12, while Ssn and ActualSsn go
                            ' through the numeric helper. Its contents are copied as characters
                            ' without any numeric conversion.
                            If SsnChgDiSsn IsNot Nothing Then
                                .SsnChgDiSsn = QSSNETBase.QSSHPNET.VBStrToHPStr(SsnChgDiSsn.PadRight(12), 12)
                            Else
                                .SsnChgDiSsn = QSSNETBase.QSSHPNET.VBStrToHPStr(Space(12), 12)
                            End If
                            ' ActualSsn uses the same 9 and 0 arguments as Ssn but is read from
                            ' its own member, so the two can hold different values in the output.
                            .ActualSsn = QSSNETBase.QSSHPNET.VarToHPUnsignedNum(ActualSsn, 9, 0)
                            ' FaUseFlag, FaStateProvince, FaPostalCode, FaCountryCode and
                            ' FaCountryName have widths 1, 23, 15, 2 and 34. Together they total
                            ' 75 characters when each is padded to its width.
                            If FaUseFlag IsNot Nothing Then
                                .FaUseFlag = QSSNETBase.QSSHPNET.VBStrToHPStr(FaUseFlag.PadRight(1), 1)
                            Else
                                .FaUseFlag = QSSNETBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If FaStateProvince IsNot Nothing Then
                                .FaStateProvince = QSSNETBase.QSSHPNET.VBStrToHPStr(FaStateProvince.PadRight(23), 23)
                            Else
                                .FaStateProvince = QSSNETBase.QSSHPNET.VBStrToHPStr(Space(23), 23)
                            End If
                            If FaPostalCode IsNot Nothing Then
                                .FaPostalCode = QSSNETBase.QSSHPNET.VBStrToHPStr(FaPostalCode.PadRight(15), 15)
                            Else
                                .FaPostalCode = QSSNETBase.QSSHPNET.VBStrToHPStr(Space(15), 15)
                            End If
                            If FaCountryCode IsNot Nothing Then
                                .FaCountryCode = QSSNETBase.QSSHPNET.VBStrToHPStr(FaCountryCode.PadRight(2), 2)
                            Else
                                .FaCountryCode = QSSNETBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If FaCountryName IsNot Nothing Then
                                .FaCountryName = QSSNETBase.QSSHPNET.VBStrToHPStr(FaCountryName.PadRight(34), 34)
                            Else
                                .FaCountryName = QSSNETBase.QSSHPNET.VBStrToHPStr(Space(34), 34)
                            End If
                            ' Rfu is the last text member written and is passed with width 83, the
                            ' widest field in the record.
                            If Rfu IsNot Nothing Then
                                .Rfu = QSSNETBase.QSSHPNET.VBStrToHPStr(Rfu.PadRight(36), 83)
                            Else
                                .Rfu = QSSNETBase.QSSHPNET.VBStrToHPStr(Space(36), 83)
                            End If
                            ' Assigning to the function name sets the return value. The buffer's
                            ' own AsString decides the order and layout of the fields in the text,
                            ' because the order of the assignments above is not recorded anywhere.
                            ' This line is reached only if every conversion before it succeeded.
                            AsString = sQDBIInt.AsString
                        End With
                    Catch ex As System.Exception
                        ' MsgBox shows a modal box and waits for it to be dismissed before the
                        ' throw below runs. Its text holds the class and structure names plus the
                        ' caught exception's message and stack trace.
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>W2REC17.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        ' The caller always receives an ApplicationException, whatever the
                        ' original exception type was. The original message and stack trace travel
                        ' only as text inside the new message.
                        Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>W2REC17.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
                ' Case Else handles every format other than QDBI, including the default that the
                ' summary describes, and writes into the sHPInt buffer.
                Case Else
                    ' This Try mirrors the QDBI branch. Any helper failure or bad RfuAmt array
                    ' leaves sHPInt partly updated and ends in the Catch below.
                    Try
                        ' As above, dotted names are fields of sHPInt and bare names are the
                        ' W2REC17 members being read.
                        With sHPInt

                            ' For the string variables, ensure that no nulls are returned, and that
                            ' the proper sized string is returned by padding the varible with spaces.

                            .DiNo = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(DiNo, 2, 0)
                            ' In this layout DiNo goes out as 2 digits and the Filler member as a
                            ' separate 1-digit field, both through the unsigned-number helper with
                            ' 0. The QDBI branch writes DiNo as one 3-wide field and never reads
                            ' Filler.
                            .Filler = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(Filler, 1, 0)
                            .Ssn = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(Ssn, 9, 0)
                            ' From here to Rfu, this branch repeats the QDBI branch field for
                            ' field with the same widths. A width or field change made in one
                            ' branch needs the same change in the other to keep both layouts fed
                            ' alike.
                            If EmpType IsNot Nothing Then
                                .EmpType = QSSNETBase.QSSHPNET.VBStrToHPStr(EmpType.PadRight(1), 1)
                            Else
                                .EmpType = QSSNETBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            .ExtrefNo = QSSNETBase.QSSHPNET.VarToHPUnsignedNum(ExtrefNo, 6, 0)
                            If TaxYear IsNot Nothing Then
                                .TaxYear = QSSNETBase.QSSHPNET.VBStrToHPStr(TaxYear.PadRight(4), 4)
                            Else
                                .TaxYear = QSSNETBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If
                            ' The same date helper is used in both layouts, so DateChanged comes
                            ' out in the same form whichever buffer is filled.
                            .DateChanged = QSSNETBase.QSSHPNET.VBDateToHPUnsignedNum(DateChanged)
                            ' Only Nothing takes the Else path. An empty or all-space LastName
                            ' takes the PadRight path and still comes out as 20 spaces.
                            If LastName IsNot Nothing Then
                                .LastName = QSSNETBase.QSSHPNET.VBStrToHPStr(LastName.PadRight(20), 20)
                            Else
                                .LastName = QSSNETBase.QSSHPNET.VBStrToHPStr(Space(20), 20)
                            End If
                            If FirstName IsNot Nothing Then
                                .FirstName = QSSNETBase.QSSHPNET.VBStrToHPStr(FirstName.PadRight(12), 12)
                            Else
                                .FirstName = QSSNETBase.QSSHPNET.VBStrToHPStr(Space(12), 12)
                            End If
                            If Mi IsNot Nothing Then
                                .Mi = QSSNETBase.QSSHPNET.VBStrToHPStr(Mi.PadRight(2), 2)
                            Else
                                .Mi = QSSNETBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Suffix IsNot Nothing Then
                                .Suffix = QSSNETBase.QSSHPNET.VBStrToHPStr(Suffix.PadRight(4), 4)
                            Else
                                .Suffix = QSSNETBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If
                            If Street IsNot Nothing Then
                                .Street = QSSNETBase.QSSHPNET.VBStrToHPStr(Street.PadRight(30), 30)
                            Else
                                .Street = QSSNETBase.QSSHPNET.VBStrToHPStr(Space(30), 30)
                            End If
                            If City IsNot Nothing Then
                                .City = QSSNETBase.QSSHPNET.VBStrToHPStr(City.PadRight(18), 18)
                            Else
                                .City = QSSNETBase.QSSHPNET.VBStrToHPStr(Space(18), 18)
                            End If
                            If State IsNot Nothing Then
                                .State = QSSNETBase.QSSHPNET.VBStrToHPStr(State.PadRight(2), 2)
                            Else
                                .State = QSSNETBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' ZipCode, ZipDash and ZipExt keep the widths 5, 1 and 4 used in the
                            ' QDBI branch, each guarded separately against Nothing.
                            If ZipCode IsNot Nothing Then
                                .ZipCode = QSSNETBase.QSSHPNET.VBStrToHPStr(ZipCode.PadRight(5), 5)
                            Else
                                .ZipCode = QSSNETBase.QSSHPNET.VBStrToHPStr(Space(5), 5)
                            End If
                            If ZipDash IsNot Nothing Then
                                .ZipDash = QSSNETBase.QSSHPNET.VBStrToHPStr(ZipDash.PadRight(1), 1)
                            Else
                                .ZipDash = QSSNETBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If ZipExt IsNot Nothing Then
                                .ZipExt = QSSNETBase.QSSHPNET.VBStrToHPStr(ZipExt.PadRight(4), 4)
                            Else
                                .ZipExt = QSSNETBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If
                            If PcNo IsNot Nothing Then
                                .PcNo = QSSNETBase.QSSHPNET.VBStrToHPStr(PcNo.PadRight(2), 2)
                            Else
                                .PcNo = QSSNETBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If RetSystem IsNot Nothing Then
                                .RetSystem = QSSNETBase.QSSHPNET.VBStrToHPStr(RetSystem.PadRight(2), 2)
                            Else
                                .RetSystem = QSSNETBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If PayLoc IsNot Nothing Then
                                .PayLoc = QSSNETBase.QSSHPNET.VBStrToHPStr(PayLoc.PadRight(4), 4)
                            Else
                                .PayLoc = QSSNETBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If
                            If PayLoc2 IsNot Nothing Then
                                .PayLoc2 = QSSNETBase.QSSHPNET.VBStrToHPStr(PayLoc2.PadRight(4), 4)
                            Else
                                .PayLoc2 = QSSNETBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If
                            If BirthYear IsNot Nothing Then
                                .BirthYear = QSSNETBase.QSSHPNET.VBStrToHPStr(BirthYear.PadRight(4), 4)
                            Else
                                .BirthYear = QSSNETBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If
                            If ExemSit IsNot Nothing Then
                                .ExemSit = QSSNETBase.QSSHPNET.VBStrToHPStr(ExemSit.PadRight(2), 2)
                            Else
                                .ExemSit = QSSNETBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If EmpInfoRfu IsNot Nothing Then
                                .EmpInfoRfu = QSSNETBase.QSSHPNET.VBStrToHPStr(EmpInfoRfu.PadRight(36), 36)
                            Else
                                .EmpInfoRfu = QSSNETBase.QSSHPNET.VBStrToHPStr(Space(36), 36)
                            End If
                            ' ControlDi again uses the numeric helper with 3 and 0, and ControlSeq
                            ' stays text of width 5.
                            .ControlDi = QSSNETBase.QSSHPNET.VarToHPUnsignedNum(ControlDi, 3, 0)
                            If ControlSeq IsNot Nothing Then
                                .ControlSeq = QSSNETBase.QSSHPNET.VBStrToHPStr(ControlSeq.PadRight(5), 5)
                            Else
                                .ControlSeq = QSSNETBase.QSSHPNET.VBStrToHPStr(Space(5), 5)
                            End If
                            If StateCode IsNot Nothing Then
                                .StateCode = QSSNETBase.QSSHPNET.VBStrToHPStr(StateCode.PadRight(2), 2)
                            Else
                                .StateCode = QSSNETBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' The flag members keep their width of 1 in this layout too, and
                            ' FlagRfu below keeps its width of 9.
                            If HandEnteredFlag IsNot Nothing Then
                                .HandEnteredFlag = QSSNETBase.QSSHPNET.VBStrToHPStr(HandEnteredFlag.PadRight(1), 1)
                            Else
                                .HandEnteredFlag = QSSNETBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If RetFlag IsNot Nothing Then
                                .RetFlag = QSSNETBase.QSSHPNET.VBStrToHPStr(RetFlag.PadRight(1), 1)
                            Else
                                .RetFlag = QSSNETBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If SsnFlag IsNot Nothing Then
                                .SsnFlag = QSSNETBase.QSSHPNET.VBStrToHPStr(SsnFlag.PadRight(1), 1)
                            Else
                                .SsnFlag = QSSNETBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If W23pSlFlag IsNot Nothing Then
                                .W23pSlFlag = QSSNETBase.QSSHPNET.VBStrToHPStr(W23pSlFlag.PadRight(1), 1)
                            Else
                                .W23pSlFlag = QSSNETBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If RetplanFlag IsNot Nothing Then
                                .RetplanFlag = QSSNETBase.QSSHPNET.VBStrToHPStr(RetplanFlag.PadRight(1), 1)
                            Else
                                .RetplanFlag = QSSNETBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If StatEmployee IsNot Nothing Then
                                .StatEmployee = QSSNETBase.QSSHPNET.VBStrToHPStr(StatEmployee.PadRight(1), 1)
                            Else
                                .StatEmployee = QSSNETBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If RecordSource IsNot Nothing Then
                                .RecordSource = QSSNETBase.QSSHPNET.VBStrToHPStr(RecordSource.PadRight(1), 1)
                            Else
                                .RecordSource = QSSNETBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If StateGrossIsValid IsNot Nothing Then
                                .StateGrossIsValid = QSSNETBase.QSSHPNET.VBStrToHPStr(StateGrossIsValid.PadRight(1), 1)
                            Else
                                .StateGrossIsValid = QSSNETBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If SuffixIsValid IsNot Nothing Then
                                .SuffixIsValid = QSSNETBase.QSSHPNET.VBStrToHPStr(SuffixIsValid.PadRight(1), 1)
                            Else
                                .SuffixIsValid = QSSNETBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If SuppressW2Print IsNot Nothing Then
                                .SuppressW2Print = QSSNETBase.QSSHPNET.VBStrToHPStr(SuppressW2Print.PadRight(1), 1)
                            Else
                                .SuppressW2Print = QSSNETBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If SsnChgFlag IsNot Nothing Then
                                .SsnChgFlag = QSSNETBase.QSSHPNET.VBStrToHPStr(SsnChgFlag.PadRight(1), 1)
                            Else
                                .SsnChgFlag = QSSNETBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If FlagRfu IsNot Nothing Then
                                .FlagRfu = QSSNETBase.QSSHPNET.VBStrToHPStr(FlagRfu.PadRight(9), 9)
                            Else
                                .FlagRfu = QSSNETBase.QSSHPNET.VBStrToHPStr(Space(9), 9)
                            End If
                            ' As in the QDBI branch, amounts use VarToQDBISignedNum even though
                            ' this is the sHPInt layout. Only the buffer that receives the results
                            ' differs.
                            .FedGross = QSSNETBase.QSSHPNET.VarToQDBISignedNum(FedGross, 7, 2)
                            .FicaGross = QSSNETBase.QSSHPNET.VarToQDBISignedNum(FicaGross, 7, 2)
                            .Fica = QSSNETBase.QSSHPNET.VarToQDBISignedNum(Fica, 7, 2)
                            .MedicareGross = QSSNETBase.QSSHPNET.VarToQDBISignedNum(MedicareGross, 7, 2)
                            .Medicare = QSSNETBase.QSSHPNET.VarToQDBISignedNum(Medicare, 7, 2)
                            .Fit = QSSNETBase.QSSHPNET.VarToQDBISignedNum(Fit, 7, 2)
                            .Sit = QSSNETBase.QSSHPNET.VarToQDBISignedNum(Sit, 7, 2)
                            .Sdi = QSSNETBase.QSSHPNET.VarToQDBISignedNum(Sdi, 7, 2)
                            .Eic = QSSNETBase.QSSHPNET.VarToQDBISignedNum(Eic, 7, 2)
                            .CarAmount = QSSNETBase.QSSHPNET.VarToQDBISignedNum(CarAmount, 7, 2)
                            .FringeOther = QSSNETBase.QSSHPNET.VarToQDBISignedNum(FringeOther, 7, 2)
                            .NtxGross = QSSNETBase.QSSHPNET.VarToQDBISignedNum(NtxGross, 7, 2)
                            .Gli = QSSNETBase.QSSHPNET.VarToQDBISignedNum(Gli, 7, 2)
                            .Sui = QSSNETBase.QSSHPNET.VarToQDBISignedNum(Sui, 7, 2)
                            .NqpNon457 = QSSNETBase.QSSHPNET.VarToQDBISignedNum(NqpNon457, 7, 2)
                            .Nqp457 = QSSNETBase.QSSHPNET.VarToQDBISignedNum(Nqp457, 7, 2)
                            .Eme = QSSNETBase.QSSHPNET.VarToQDBISignedNum(Eme, 7, 2)
                            .StateGross = QSSNETBase.QSSHPNET.VarToQDBISignedNum(StateGross, 7, 2)
                            .RetAddBack = QSSNETBase.QSSHPNET.VarToQDBISignedNum(RetAddBack, 7, 2)
                            .DepCare = QSSNETBase.QSSHPNET.VarToQDBISignedNum(DepCare, 7, 2)
                            .LocalGross1 = QSSNETBase.QSSHPNET.VarToQDBISignedNum(LocalGross1, 7, 2)
                            .LocalTax1 = QSSNETBase.QSSHPNET.VarToQDBISignedNum(LocalTax1, 7, 2)
                            .LocalGross2 = QSSNETBase.QSSHPNET.VarToQDBISignedNum(LocalGross2, 7, 2)
                            .LocalTax2 = QSSNETBase.QSSHPNET.VarToQDBISignedNum(LocalTax2, 7, 2)
                            ' The local codes still follow the four local amounts here, matching
                            ' the QDBI branch order of assignment.
                            If LocalCode1 IsNot Nothing Then
                                .LocalCode1 = QSSNETBase.QSSHPNET.VBStrToHPStr(LocalCode1.PadRight(2), 2)
                            Else
                                .LocalCode1 = QSSNETBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If LocalCode2 IsNot Nothing Then
                                .LocalCode2 = QSSNETBase.QSSHPNET.VBStrToHPStr(LocalCode2.PadRight(2), 2)
                            Else
                                .LocalCode2 = QSSNETBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If DcCode IsNot Nothing Then
                                .DcCode = QSSNETBase.QSSHPNET.VBStrToHPStr(DcCode.PadRight(1), 1)
                            Else
                                .DcCode = QSSNETBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            .DcEmpe = QSSNETBase.QSSHPNET.VarToQDBISignedNum(DcEmpe, 7, 2)
                            .DcEmpr = QSSNETBase.QSSHPNET.VarToQDBISignedNum(DcEmpr, 7, 2)
                            ' Each additional code keeps its 1-wide text handling, followed by its
                            ' two amounts with 7 and 2.
                            If AddDcCode1 IsNot Nothing Then
                                .AddDcCode1 = QSSNETBase.QSSHPNET.VBStrToHPStr(AddDcCode1.PadRight(1), 1)
                            Else
                                .AddDcCode1 = QSSNETBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            .AddDcEmpe1 = QSSNETBase.QSSHPNET.VarToQDBISignedNum(AddDcEmpe1, 7, 2)
                            .AddDcEmpr1 = QSSNETBase.QSSHPNET.VarToQDBISignedNum(AddDcEmpr1, 7, 2)
                            If AddDcCode2 IsNot Nothing Then
                                .AddDcCode2 = QSSNETBase.QSSHPNET.VBStrToHPStr(AddDcCode2.PadRight(1), 1)
                            Else
                                .AddDcCode2 = QSSNETBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            .AddDcEmpe2 = QSSNETBase.QSSHPNET.VarToQDBISignedNum(AddDcEmpe2, 7, 2)
                            .AddDcEmpr2 = QSSNETBase.QSSHPNET.VarToQDBISignedNum(AddDcEmpr2, 7, 2)
                            If AddDcCode3 IsNot Nothing Then
                                .AddDcCode3 = QSSNETBase.QSSHPNET.VBStrToHPStr(AddDcCode3.PadRight(1), 1)
                            Else
                                .AddDcCode3 = QSSNETBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            .AddDcEmpe3 = QSSNETBase.QSSHPNET.VarToQDBISignedNum(AddDcEmpe3, 7, 2)
                            .AddDcEmpr3 = QSSNETBase.QSSHPNET.VarToQDBISignedNum(AddDcEmpr3, 7, 2)
                            .SickPay = QSSNETBase.QSSHPNET.VarToQDBISignedNum(SickPay, 7, 2)
                            .Ret1Ts = QSSNETBase.QSSHPNET.VarToQDBISignedNum(Ret1Ts, 7, 2)
                            .Ret2Ts = QSSNETBase.QSSHPNET.VarToQDBISignedNum(Ret2Ts, 7, 2)
                            .Ret3Ts = QSSNETBase.QSSHPNET.VarToQDBISignedNum(Ret3Ts, 7, 2)
                            .Section125 = QSSNETBase.QSSHPNET.VarToQDBISignedNum(Section125, 7, 2)
                            .OtherNtx = QSSNETBase.QSSHPNET.VarToQDBISignedNum(OtherNtx, 7, 2)
                            .UncollOasdi = QSSNETBase.QSSHPNET.VarToQDBISignedNum(UncollOasdi, 7, 2)
                            .UncollMedi = QSSNETBase.QSSHPNET.VarToQDBISignedNum(UncollMedi, 7, 2)
                            ' The city codes again come before their gross and tax amounts.
                            If CityCode1 IsNot Nothing Then
                                .CityCode1 = QSSNETBase.QSSHPNET.VBStrToHPStr(CityCode1.PadRight(2), 2)
                            Else
                                .CityCode1 = QSSNETBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If CityCode2 IsNot Nothing Then
                                .CityCode2 = QSSNETBase.QSSHPNET.VBStrToHPStr(CityCode2.PadRight(2), 2)
                            Else
                                .CityCode2 = QSSNETBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            .CityGross1 = QSSNETBase.QSSHPNET.VarToQDBISignedNum(CityGross1, 7, 2)
                            .CityTax1 = QSSNETBase.QSSHPNET.VarToQDBISignedNum(CityTax1, 7, 2)
                            .CityGross2 = QSSNETBase.QSSHPNET.VarToQDBISignedNum(CityGross2, 7, 2)
                            .CityTax2 = QSSNETBase.QSSHPNET.VarToQDBISignedNum(CityTax2, 7, 2)
                            .FitAddbackGross = QSSNETBase.QSSHPNET.VarToQDBISignedNum(FitAddbackGross, 7, 2)
                            .EmployerHsa = QSSNETBase.QSSHPNET.VarToQDBISignedNum(EmployerHsa, 7, 2)
                            .SitAddbackGross = QSSNETBase.QSSHPNET.VarToQDBISignedNum(SitAddbackGross, 7, 2)
                            .Roth401k = QSSNETBase.QSSHPNET.VarToQDBISignedNum(Roth401k, 7, 2)
                            .Roth403b = QSSNETBase.QSSHPNET.VarToQDBISignedNum(Roth403b, 7, 2)
                            .EmployerMsa = QSSNETBase.QSSHPNET.VarToQDBISignedNum(EmployerMsa, 7, 2)
                            .Seber = QSSNETBase.QSSHPNET.VarToQDBISignedNum(Seber, 7, 2)
                            .AdoptionBen = QSSNETBase.QSSHPNET.VarToQDBISignedNum(AdoptionBen, 7, 2)
                            .HireExemWages = QSSNETBase.QSSHPNET.VarToQDBISignedNum(HireExemWages, 7, 2)
                            .EmployerHealth = QSSNETBase.QSSHPNET.VarToQDBISignedNum(EmployerHealth, 7, 2)
                            .Roth457b = QSSNETBase.QSSHPNET.VarToQDBISignedNum(Roth457b, 7, 2)
                            .EmployerHealthAdj = QSSNETBase.QSSHPNET.VarToQDBISignedNum(EmployerHealthAdj, 7, 2)
                            .StateNtxGross = QSSNETBase.QSSHPNET.VarToQDBISignedNum(StateNtxGross, 7, 2)
                            .StateOtherNtx = QSSNETBase.QSSHPNET.VarToQDBISignedNum(StateOtherNtx, 7, 2)
                            ' The same array rule applies here: RfuAmt needs at least four
                            ' elements, and index 0 maps to RfuAmt_1.
                            .RfuAmt_1 = QSSNETBase.QSSHPNET.VarToQDBISignedNum(RfuAmt(0), 7, 2)
                            .RfuAmt_2 = QSSNETBase.QSSHPNET.VarToQDBISignedNum(RfuAmt(1), 7, 2)
                            .RfuAmt_3 = QSSNETBase.QSSHPNET.VarToQDBISignedNum(RfuAmt(2), 7, 2)
                            .RfuAmt_4 = QSSNETBase.QSSHPNET.VarToQDBISignedNum(RfuAmt(3), 7, 2)
                            If SsnChgDiSsn IsNot Nothing Then
                                .SsnChgDiSsn = QSSNETBase.QSSHPNET.VBStrToHPStr(SsnChgDiSsn.PadRight(12), 12)
                            Else
                                .SsnChgDiSsn = QSSNETBase.QSSHPNET.VBStrToHPStr(Space(12), 12)
                            End If
                            ' ActualSsn is converted with 9 and 0, the same as Ssn near the top of
                            ' this branch.
                            .ActualSsn = QSSNETBase.QSSHPNET.VarToHPUnsignedNum(ActualSsn, 9, 0)
                            If FaUseFlag IsNot Nothing Then
                                .FaUseFlag = QSSNETBase.QSSHPNET.VBStrToHPStr(FaUseFlag.PadRight(1), 1)
                            Else
                                .FaUseFlag = QSSNETBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' The Fa text members keep widths 23, 15, 2 and 34 after the 1-wide
                            ' FaUseFlag above.
                            If FaStateProvince IsNot Nothing Then
                                .FaStateProvince = QSSNETBase.QSSHPNET.VBStrToHPStr(FaStateProvince.PadRight(23), 23)
                            Else
                                .FaStateProvince = QSSNETBase.QSSHPNET.VBStrToHPStr(Space(23), 23)
                            End If
                            If FaPostalCode IsNot Nothing Then
                                .FaPostalCode = QSSNETBase.QSSHPNET.VBStrToHPStr(FaPostalCode.PadRight(15), 15)
                            Else
                                .FaPostalCode = QSSNETBase.QSSHPNET.VBStrToHPStr(Space(15), 15)
                            End If
                            If FaCountryCode IsNot Nothing Then
                                .FaCountryCode = QSSNETBase.QSSHPNET.VBStrToHPStr(FaCountryCode.PadRight(2), 2)
                            Else
                                .FaCountryCode = QSSNETBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If FaCountryName IsNot Nothing Then
                                .FaCountryName = QSSNETBase.QSSHPNET.VBStrToHPStr(FaCountryName.PadRight(34), 34)
                            Else
                                .FaCountryName = QSSNETBase.QSSHPNET.VBStrToHPStr(Space(34), 34)
                            End If
                            ' Here Rfu is padded to 83 before conversion, so a short value reaches
                            ' VBStrToHPStr already 83 characters long, and Nothing gives 83
                            ' spaces.
                            If Rfu IsNot Nothing Then
                                .Rfu = QSSNETBase.QSSHPNET.VBStrToHPStr(Rfu.PadRight(83), 83)
                            Else
                                .Rfu = QSSNETBase.QSSHPNET.VBStrToHPStr(Space(83), 83)
                            End If
                            ' The HP-format result comes from sHPInt's own AsString. The QDBI
                            ' buffer is left untouched by this call.
                            AsString = sHPInt.AsString
                        End With
                    Catch ex As System.Exception
                        ' This message text is identical to the one in the QDBI branch, so the
                        ' stack trace text is what shows which branch failed.
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>W2REC17.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        ' As in the QDBI branch, the caller always receives an
                        ' ApplicationException carrying the original details only as text.
                        Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>W2REC17.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
            End Select

        End Function

#End Region

#End Region

#End Region

    End Structure

#End Region
End Class
