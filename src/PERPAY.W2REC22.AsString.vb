Imports System.Data.SqlClient 'INCLUDE:
Imports LORROZO.QSSNETBase
Imports LORROZO.QSSNETSHARED
Partial Public Class PERPAY

#Region "Structures"


    'W2rec22
    Partial Public Structure W2REC22 : Implements IMasterfileRetriever

        ''' <summary>
        ''' Builds one fixed-width W2REC22 line from this record's fields, in either the QDBI
        ''' layout or the host layout. The format name is matched after Trim and UCase, so "
        ''' qdbi " selects QDBI too. Any other value, including an empty string, gives the host
        ''' layout. Both branches set the same fields in the same order and differ only in how
        ''' DiNo is laid out.
        ''' </summary>
        Public Function AsString(DataFormatString As String) As String Implements IMasterfileRetriever.AsString
            ' Trim and UCase from Microsoft.VisualBasic treat Nothing as an empty string, so a
            ' Nothing format falls to Case Else and does not throw.
            Select Case Trim(UCase(DataFormatString))
                ' Matching is on the trimmed, upper-cased text, so "qdbi", "Qdbi" and "QDBI" all
                ' land here. A value with extra characters inside, such as "QDBI2" or "Q DBI",
                ' does not match and is built in the host layout instead.
                Case "QDBI"
                    ' The Try wraps every field assignment and the final sQDBIInt.AsString call,
                    ' so a failure in any conversion helper, or in building the line itself, is
                    ' reported through the same Catch below.
                    Try
                        ' The fields are written into sQDBIInt, a member of this structure, so
                        ' after the call it still holds the last line built. A later call
                        ' writes the same fields over it.
                        With sQDBIInt
                            ' In QDBI, DiNo is one three-wide field built by InflateString
                            ' with a "0" fill. The host branch instead splits it into a
                            ' two-digit DiNo and a one-digit Filler.
                            .DiNo = QSSHPNET.InflateString(DiNo, 3, "0", False)
                            ' Ssn is taken as nine unsigned digits with no decimals. ActualSsn
                            ' further down uses the same width.
                            .Ssn = QSSHPNET.VarToHPUnsignedNum(Ssn, 9, 0)
                            ' Every text field has this Nothing check because calling PadRight
                            ' on Nothing throws. That exception would land in the Catch and
                            ' stop the whole line. An empty string and Nothing both end up as
                            ' the same run of blanks.
                            If EmpType IsNot Nothing Then
                                ' PadRight only lengthens a string. A value longer than the
                                ' width reaches VBStrToHPStr uncut, so the second argument is
                                ' the only width limit left in this path.
                                .EmpType = QSSHPNET.VBStrToHPStr(EmpType.PadRight(1), 1)
                            Else
                                ' Space(1) returns one blank. That is the same string the padded
                                ' branch gives for an empty EmpType, so on this path the string
                                ' handed to VBStrToHPStr is exactly as long as the width argument.
                                .EmpType = QSSHPNET.VBStrToHPStr(Microsoft.VisualBasic.Space(1), 1)
                            End If
                            ' ExtrefNo goes in as six unsigned digits with no decimals. Numeric
                            ' fields get no Nothing check, so how an empty or non-numeric ExtrefNo
                            ' is encoded is left to VarToHPUnsignedNum.
                            .ExtrefNo = QSSHPNET.VarToHPUnsignedNum(ExtrefNo, 6, 0)
                            ' TaxYear is carried as text, not as a number, so it is padded with
                            ' trailing blanks rather than filled with zeros. A two-character value
                            ' "99" goes out as "99" followed by two blanks.
                            If TaxYear IsNot Nothing Then
                                .TaxYear = QSSHPNET.VBStrToHPStr(TaxYear.PadRight(4), 4)
                            Else
                                ' A Nothing TaxYear leaves all four year positions blank rather
                                ' than zero.
                                .TaxYear = QSSHPNET.VBStrToHPStr(Microsoft.VisualBasic.Space(4), 4)
                            End If
                            ' VBDateToHPUnsignedNum takes no width argument here, so the
                            ' conversion itself sets the width of the date field.
                            .DateChanged = QSSHPNET.VBDateToHPUnsignedNum(DateChanged)
                            ' LastName, FirstName, Mi and Suffix ask for 20, 12, 2 and 4
                            ' positions, 38 in all, whatever the actual lengths of the names held
                            ' in the record.
                            If LastName IsNot Nothing Then
                                ' For example, "Smith" padded to 20 becomes "Smith" followed
                                ' by 15 spaces before conversion.
                                .LastName = QSSHPNET.VBStrToHPStr(LastName.PadRight(20), 20)
                            Else
                                .LastName = QSSHPNET.VBStrToHPStr(Microsoft.VisualBasic.Space(20), 20)
                            End If
                            ' FirstName is twelve wide, so "Ann" is padded to "Ann" and nine
                            ' blanks before it is converted.
                            If FirstName IsNot Nothing Then
                                .FirstName = QSSHPNET.VBStrToHPStr(FirstName.PadRight(12), 12)
                            Else
                                .FirstName = QSSHPNET.VBStrToHPStr(Microsoft.VisualBasic.Space(12), 12)
                            End If
                            If Mi IsNot Nothing Then
                                ' Mi is two wide, so a single initial "J" goes out as "J" and
                                ' a space.
                                .Mi = QSSHPNET.VBStrToHPStr(Mi.PadRight(2), 2)
                            Else
                                .Mi = QSSHPNET.VBStrToHPStr(Microsoft.VisualBasic.Space(2), 2)
                            End If
                            ' Suffix is four wide, so "JR" becomes "JR" followed by two blanks.
                            If Suffix IsNot Nothing Then
                                .Suffix = QSSHPNET.VBStrToHPStr(Suffix.PadRight(4), 4)
                            Else
                                .Suffix = QSSHPNET.VBStrToHPStr(Microsoft.VisualBasic.Space(4), 4)
                            End If
                            ' Street, City and State ask for 30, 18 and 2 positions, 50 in all,
                            ' ahead of the three ZIP fields.
                            If Street IsNot Nothing Then
                                .Street = QSSHPNET.VBStrToHPStr(Street.PadRight(30), 30)
                            Else
                                .Street = QSSHPNET.VBStrToHPStr(Microsoft.VisualBasic.Space(30), 30)
                            End If
                            If City IsNot Nothing Then
                                .City = QSSHPNET.VBStrToHPStr(City.PadRight(18), 18)
                            Else
                                .City = QSSHPNET.VBStrToHPStr(Microsoft.VisualBasic.Space(18), 18)
                            End If
                            ' State here and StateCode further down are separate two-wide fields.
                            ' Each is padded and converted from its own value, and nothing in this
                            ' method checks that the two agree.
                            If State IsNot Nothing Then
                                .State = QSSHPNET.VBStrToHPStr(State.PadRight(2), 2)
                            Else
                                .State = QSSHPNET.VBStrToHPStr(Microsoft.VisualBasic.Space(2), 2)
                            End If
                            If ZipCode IsNot Nothing Then
                                ' ZipCode, ZipDash and ZipExt are kept as separate fields,
                                ' five, one and four wide. A full ZIP+4 such as 12345-6789
                                ' fills ten positions. A five-digit ZIP alone leaves ZipDash
                                ' and ZipExt as five blanks.
                                .ZipCode = QSSHPNET.VBStrToHPStr(ZipCode.PadRight(5), 5)
                            Else
                                .ZipCode = QSSHPNET.VBStrToHPStr(Microsoft.VisualBasic.Space(5), 5)
                            End If
                            ' The method never inserts a dash itself. If ZipDash is Nothing while
                            ' ZipExt holds digits, the line has a blank between the ZIP code and
                            ' its extension: "12345", then a blank, then "6789".
                            If ZipDash IsNot Nothing Then
                                .ZipDash = QSSHPNET.VBStrToHPStr(ZipDash.PadRight(1), 1)
                            Else
                                .ZipDash = QSSHPNET.VBStrToHPStr(Microsoft.VisualBasic.Space(1), 1)
                            End If
                            ' ZipExt is read on its own and padded on the right, so a
                            ' three-character extension "678" goes out as "678" and one blank, not
                            ' zero-filled on the left.
                            If ZipExt IsNot Nothing Then
                                .ZipExt = QSSHPNET.VBStrToHPStr(ZipExt.PadRight(4), 4)
                            Else
                                .ZipExt = QSSHPNET.VBStrToHPStr(Microsoft.VisualBasic.Space(4), 4)
                            End If
                            ' PcNo and RetSystem are each two-wide text padded on the right, so a
                            ' single code "7" becomes "7" and a blank rather than "07".
                            If PcNo IsNot Nothing Then
                                .PcNo = QSSHPNET.VBStrToHPStr(PcNo.PadRight(2), 2)
                            Else
                                .PcNo = QSSHPNET.VBStrToHPStr(Microsoft.VisualBasic.Space(2), 2)
                            End If
                            If RetSystem IsNot Nothing Then
                                .RetSystem = QSSHPNET.VBStrToHPStr(RetSystem.PadRight(2), 2)
                            Else
                                .RetSystem = QSSHPNET.VBStrToHPStr(Microsoft.VisualBasic.Space(2), 2)
                            End If
                            ' PayLoc and PayLoc2 are built the same way, each four wide, from two
                            ' separate properties. Neither is derived from the other.
                            If PayLoc IsNot Nothing Then
                                .PayLoc = QSSHPNET.VBStrToHPStr(PayLoc.PadRight(4), 4)
                            Else
                                .PayLoc = QSSHPNET.VBStrToHPStr(Microsoft.VisualBasic.Space(4), 4)
                            End If
                            If PayLoc2 IsNot Nothing Then
                                .PayLoc2 = QSSHPNET.VBStrToHPStr(PayLoc2.PadRight(4), 4)
                            Else
                                .PayLoc2 = QSSHPNET.VBStrToHPStr(Microsoft.VisualBasic.Space(4), 4)
                            End If
                            ' BirthYear is text like TaxYear and is padded, not zero-filled, so a
                            ' one-character value "7" becomes "7" and three blanks.
                            If BirthYear IsNot Nothing Then
                                .BirthYear = QSSHPNET.VBStrToHPStr(BirthYear.PadRight(4), 4)
                            Else
                                .BirthYear = QSSHPNET.VBStrToHPStr(Microsoft.VisualBasic.Space(4), 4)
                            End If
                            ' ExemSit takes two positions. Counting only the text fields, the
                            ' widths asked for from EmpType through ExemSit add up to 121.
                            If ExemSit IsNot Nothing Then
                                .ExemSit = QSSHPNET.VBStrToHPStr(ExemSit.PadRight(2), 2)
                            Else
                                .ExemSit = QSSHPNET.VBStrToHPStr(Microsoft.VisualBasic.Space(2), 2)
                            End If
                            ' EmpInfoRfu asks for 36 positions, which brings the text widths from
                            ' EmpType through EmpInfoRfu to 157. The numeric fields ExtrefNo and
                            ' DateChanged sit among them and add their own widths.
                            If EmpInfoRfu IsNot Nothing Then
                                .EmpInfoRfu = QSSHPNET.VBStrToHPStr(EmpInfoRfu.PadRight(36), 36)
                            Else
                                .EmpInfoRfu = QSSHPNET.VBStrToHPStr(Microsoft.VisualBasic.Space(36), 36)
                            End If
                            ' ControlDi is three unsigned digits, wider than the two-digit
                            ' DiNo in the host layout.
                            .ControlDi = QSSHPNET.VarToHPUnsignedNum(ControlDi, 3, 0)
                            ' ControlSeq is text, five wide, even though ControlDi just before it
                            ' is numeric. A sequence "42" is left-aligned as "42" and three
                            ' blanks, not zero-filled to "00042".
                            If ControlSeq IsNot Nothing Then
                                .ControlSeq = QSSHPNET.VBStrToHPStr(ControlSeq.PadRight(5), 5)
                            Else
                                .ControlSeq = QSSHPNET.VBStrToHPStr(Microsoft.VisualBasic.Space(5), 5)
                            End If
                            ' StateCode takes two positions and is the last text field before the
                            ' run of one-character flags begins.
                            If StateCode IsNot Nothing Then
                                .StateCode = QSSHPNET.VBStrToHPStr(StateCode.PadRight(2), 2)
                            Else
                                .StateCode = QSSHPNET.VBStrToHPStr(Microsoft.VisualBasic.Space(2), 2)
                            End If
                            ' The flag fields are each one character wide. Only the first
                            ' character is meant to survive, but PadRight does not cut a
                            ' longer value.
                            If HandEnteredFlag IsNot Nothing Then
                                ' A Nothing flag becomes a blank, not "N" or "0". An unset flag
                                ' and a flag deliberately set to a blank therefore produce the
                                ' same character in the line.
                                .HandEnteredFlag = QSSHPNET.VBStrToHPStr(HandEnteredFlag.PadRight(1), 1)
                            Else
                                .HandEnteredFlag = QSSHPNET.VBStrToHPStr(Microsoft.VisualBasic.Space(1), 1)
                            End If
                            If RetFlag IsNot Nothing Then
                                .RetFlag = QSSHPNET.VBStrToHPStr(RetFlag.PadRight(1), 1)
                            Else
                                .RetFlag = QSSHPNET.VBStrToHPStr(Microsoft.VisualBasic.Space(1), 1)
                            End If
                            If SsnFlag IsNot Nothing Then
                                .SsnFlag = QSSHPNET.VBStrToHPStr(SsnFlag.PadRight(1), 1)
                            Else
                                .SsnFlag = QSSHPNET.VBStrToHPStr(Microsoft.VisualBasic.Space(1), 1)
                            End If
                            If W23pSlFlag IsNot Nothing Then
                                .W23pSlFlag = QSSHPNET.VBStrToHPStr(W23pSlFlag.PadRight(1), 1)
                            Else
                                .W23pSlFlag = QSSHPNET.VBStrToHPStr(Microsoft.VisualBasic.Space(1), 1)
                            End If
                            If RetplanFlag IsNot Nothing Then
                                .RetplanFlag = QSSHPNET.VBStrToHPStr(RetplanFlag.PadRight(1), 1)
                            Else
                                .RetplanFlag = QSSHPNET.VBStrToHPStr(Microsoft.VisualBasic.Space(1), 1)
                            End If
                            If StatEmployee IsNot Nothing Then
                                .StatEmployee = QSSHPNET.VBStrToHPStr(StatEmployee.PadRight(1), 1)
                            Else
                                .StatEmployee = QSSHPNET.VBStrToHPStr(Microsoft.VisualBasic.Space(1), 1)
                            End If
                            If RecordSource IsNot Nothing Then
                                .RecordSource = QSSHPNET.VBStrToHPStr(RecordSource.PadRight(1), 1)
                            Else
                                .RecordSource = QSSHPNET.VBStrToHPStr(Microsoft.VisualBasic.Space(1), 1)
                            End If
                            If StateGrossIsValid IsNot Nothing Then
                                .StateGrossIsValid = QSSHPNET.VBStrToHPStr(StateGrossIsValid.PadRight(1), 1)
                            Else
                                .StateGrossIsValid = QSSHPNET.VBStrToHPStr(Microsoft.VisualBasic.Space(1), 1)
                            End If
                            If SuffixIsValid IsNot Nothing Then
                                .SuffixIsValid = QSSHPNET.VBStrToHPStr(SuffixIsValid.PadRight(1), 1)
                            Else
                                .SuffixIsValid = QSSHPNET.VBStrToHPStr(Microsoft.VisualBasic.Space(1), 1)
                            End If
                            If SuppressW2Print IsNot Nothing Then
                                .SuppressW2Print = QSSHPNET.VBStrToHPStr(SuppressW2Print.PadRight(1), 1)
                            Else
                                .SuppressW2Print = QSSHPNET.VBStrToHPStr(Microsoft.VisualBasic.Space(1), 1)
                            End If
                            If SsnChgFlag IsNot Nothing Then
                                .SsnChgFlag = QSSHPNET.VBStrToHPStr(SsnChgFlag.PadRight(1), 1)
                            Else
                                .SsnChgFlag = QSSHPNET.VBStrToHPStr(Microsoft.VisualBasic.Space(1), 1)
                            End If
                            ' FlagRfu is nine wide. Together with the eleven one-character flags
                            ' from HandEnteredFlag through SsnChgFlag, the flag area asks for
                            ' twenty positions.
                            If FlagRfu IsNot Nothing Then
                                .FlagRfu = QSSHPNET.VBStrToHPStr(FlagRfu.PadRight(9), 9)
                            Else
                                .FlagRfu = QSSHPNET.VBStrToHPStr(Microsoft.VisualBasic.Space(9), 9)
                            End If
                            ' Every amount goes through VarToQDBISignedNum with 7 and 2, so
                            ' amounts keep their sign and two decimals. The host branch uses
                            ' the same call, so amounts are encoded the same way in both
                            ' layouts.
                            .FedGross = QSSHPNET.VarToQDBISignedNum(FedGross, 7, 2)
                            ' Unlike the text fields, the amounts get no Nothing check before
                            ' conversion. How an empty amount is encoded is decided by
                            ' VarToQDBISignedNum, not here.
                            .FicaGross = QSSHPNET.VarToQDBISignedNum(FicaGross, 7, 2)
                            ' Fica and Medicare each follow their own gross amount. Both the gross
                            ' and the tax are read as stored; the method does not compute either
                            ' one from the other.
                            .Fica = QSSHPNET.VarToQDBISignedNum(Fica, 7, 2)
                            .MedicareGross = QSSHPNET.VarToQDBISignedNum(MedicareGross, 7, 2)
                            .Medicare = QSSHPNET.VarToQDBISignedNum(Medicare, 7, 2)
                            .Fit = QSSHPNET.VarToQDBISignedNum(Fit, 7, 2)
                            .Sit = QSSHPNET.VarToQDBISignedNum(Sit, 7, 2)
                            .Sdi = QSSHPNET.VarToQDBISignedNum(Sdi, 7, 2)
                            .Eic = QSSHPNET.VarToQDBISignedNum(Eic, 7, 2)
                            .CarAmount = QSSHPNET.VarToQDBISignedNum(CarAmount, 7, 2)
                            .FringeOther = QSSHPNET.VarToQDBISignedNum(FringeOther, 7, 2)
                            .NtxGross = QSSHPNET.VarToQDBISignedNum(NtxGross, 7, 2)
                            .Gli = QSSHPNET.VarToQDBISignedNum(Gli, 7, 2)
                            .Sui = QSSHPNET.VarToQDBISignedNum(Sui, 7, 2)
                            ' NqpNon457 and Nqp457 are two distinct amounts read from separate
                            ' properties, and neither is derived from the other here.
                            .NqpNon457 = QSSHPNET.VarToQDBISignedNum(NqpNon457, 7, 2)
                            .Nqp457 = QSSHPNET.VarToQDBISignedNum(Nqp457, 7, 2)
                            .Eme = QSSHPNET.VarToQDBISignedNum(Eme, 7, 2)
                            ' StateGross is written whatever StateGrossIsValid holds. The method
                            ' never compares that flag with this amount.
                            .StateGross = QSSHPNET.VarToQDBISignedNum(StateGross, 7, 2)
                            .RetAddBack = QSSHPNET.VarToQDBISignedNum(RetAddBack, 7, 2)
                            .DepCare = QSSHPNET.VarToQDBISignedNum(DepCare, 7, 2)
                            .LocalGross1 = QSSHPNET.VarToQDBISignedNum(LocalGross1, 7, 2)
                            .LocalTax1 = QSSHPNET.VarToQDBISignedNum(LocalTax1, 7, 2)
                            .LocalGross2 = QSSHPNET.VarToQDBISignedNum(LocalGross2, 7, 2)
                            ' The local amounts alternate gross and tax for slot 1 and then slot
                            ' 2. Nothing here ties them to LocalCode1 and LocalCode2 except the
                            ' matching numbers in their names.
                            .LocalTax2 = QSSHPNET.VarToQDBISignedNum(LocalTax2, 7, 2)
                            ' LocalCode1 and LocalCode2 follow the four local amounts above,
                            ' so their position in the line is fixed by this sequence.
                            If LocalCode1 IsNot Nothing Then
                                ' LocalCode1 is two wide, so a one-character code "A" becomes "A"
                                ' and a blank.
                                .LocalCode1 = QSSHPNET.VBStrToHPStr(LocalCode1.PadRight(2), 2)
                            Else
                                .LocalCode1 = QSSHPNET.VBStrToHPStr(Microsoft.VisualBasic.Space(2), 2)
                            End If
                            If LocalCode2 IsNot Nothing Then
                                .LocalCode2 = QSSHPNET.VBStrToHPStr(LocalCode2.PadRight(2), 2)
                            Else
                                .LocalCode2 = QSSHPNET.VBStrToHPStr(Microsoft.VisualBasic.Space(2), 2)
                            End If
                            ' Each deferred-compensation code is one character and is followed
                            ' by its employee and employer amounts. DcCode and AddDcCode1 to
                            ' AddDcCode3 repeat the same three-field pattern.
                            If DcCode IsNot Nothing Then
                                .DcCode = QSSHPNET.VBStrToHPStr(DcCode.PadRight(1), 1)
                            Else
                                .DcCode = QSSHPNET.VBStrToHPStr(Microsoft.VisualBasic.Space(1), 1)
                            End If
                            ' DcEmpe and DcEmpr are written even when DcCode is blank. The method
                            ' never checks that a code is present before it writes that code's
                            ' amounts.
                            .DcEmpe = QSSHPNET.VarToQDBISignedNum(DcEmpe, 7, 2)
                            .DcEmpr = QSSHPNET.VarToQDBISignedNum(DcEmpr, 7, 2)
                            If AddDcCode1 IsNot Nothing Then
                                .AddDcCode1 = QSSHPNET.VBStrToHPStr(AddDcCode1.PadRight(1), 1)
                            Else
                                .AddDcCode1 = QSSHPNET.VBStrToHPStr(Microsoft.VisualBasic.Space(1), 1)
                            End If
                            ' AddDcEmpe1 and AddDcEmpr1 belong to AddDcCode1 only by their place
                            ' right after it and by the shared number in their names.
                            .AddDcEmpe1 = QSSHPNET.VarToQDBISignedNum(AddDcEmpe1, 7, 2)
                            .AddDcEmpr1 = QSSHPNET.VarToQDBISignedNum(AddDcEmpr1, 7, 2)
                            If AddDcCode2 IsNot Nothing Then
                                .AddDcCode2 = QSSHPNET.VBStrToHPStr(AddDcCode2.PadRight(1), 1)
                            Else
                                .AddDcCode2 = QSSHPNET.VBStrToHPStr(Microsoft.VisualBasic.Space(1), 1)
                            End If
                            .AddDcEmpe2 = QSSHPNET.VarToQDBISignedNum(AddDcEmpe2, 7, 2)
                            .AddDcEmpr2 = QSSHPNET.VarToQDBISignedNum(AddDcEmpr2, 7, 2)
                            ' DcCode and AddDcCode1 through AddDcCode3 give four code slots in
                            ' all. There is no fifth slot, so a record with more
                            ' deferred-compensation codes cannot be fully expressed in this line.
                            If AddDcCode3 IsNot Nothing Then
                                .AddDcCode3 = QSSHPNET.VBStrToHPStr(AddDcCode3.PadRight(1), 1)
                            Else
                                .AddDcCode3 = QSSHPNET.VBStrToHPStr(Microsoft.VisualBasic.Space(1), 1)
                            End If
                            .AddDcEmpe3 = QSSHPNET.VarToQDBISignedNum(AddDcEmpe3, 7, 2)
                            .AddDcEmpr3 = QSSHPNET.VarToQDBISignedNum(AddDcEmpr3, 7, 2)
                            ' SickPay through UncollMedi are eight amounts in a row with no codes
                            ' between them, each converted with the same signed call.
                            .SickPay = QSSHPNET.VarToQDBISignedNum(SickPay, 7, 2)
                            ' Ret1Ts, Ret2Ts and Ret3Ts are three separate amounts. None is added
                            ' into another or derived from another here.
                            .Ret1Ts = QSSHPNET.VarToQDBISignedNum(Ret1Ts, 7, 2)
                            .Ret2Ts = QSSHPNET.VarToQDBISignedNum(Ret2Ts, 7, 2)
                            .Ret3Ts = QSSHPNET.VarToQDBISignedNum(Ret3Ts, 7, 2)
                            .Section125 = QSSHPNET.VarToQDBISignedNum(Section125, 7, 2)
                            .OtherNtx = QSSHPNET.VarToQDBISignedNum(OtherNtx, 7, 2)
                            ' UncollOasdi and UncollMedi are written as stored. They are not
                            ' derived from Fica or Medicare.
                            .UncollOasdi = QSSHPNET.VarToQDBISignedNum(UncollOasdi, 7, 2)
                            .UncollMedi = QSSHPNET.VarToQDBISignedNum(UncollMedi, 7, 2)
                            ' CityCode1 and CityCode2 come before their gross and tax amounts
                            ' here, unlike the local codes, which come after theirs.
                            If CityCode1 IsNot Nothing Then
                                .CityCode1 = QSSHPNET.VBStrToHPStr(CityCode1.PadRight(2), 2)
                            Else
                                .CityCode1 = QSSHPNET.VBStrToHPStr(Microsoft.VisualBasic.Space(2), 2)
                            End If
                            If CityCode2 IsNot Nothing Then
                                .CityCode2 = QSSHPNET.VBStrToHPStr(CityCode2.PadRight(2), 2)
                            Else
                                .CityCode2 = QSSHPNET.VBStrToHPStr(Microsoft.VisualBasic.Space(2), 2)
                            End If
                            ' CityGross1 and CityTax1 go with CityCode1, and CityGross2 and
                            ' CityTax2 go with CityCode2, only by their numbering. Both codes are
                            ' written before any city amount.
                            .CityGross1 = QSSHPNET.VarToQDBISignedNum(CityGross1, 7, 2)
                            .CityTax1 = QSSHPNET.VarToQDBISignedNum(CityTax1, 7, 2)
                            .CityGross2 = QSSHPNET.VarToQDBISignedNum(CityGross2, 7, 2)
                            .CityTax2 = QSSHPNET.VarToQDBISignedNum(CityTax2, 7, 2)
                            ' From FitAddbackGross through StateOtherNtx, fourteen amounts use the
                            ' same conversion. Each is read straight from its own property, with
                            ' no arithmetic between them.
                            .FitAddbackGross = QSSHPNET.VarToQDBISignedNum(FitAddbackGross, 7, 2)
                            .EmployerHsa = QSSHPNET.VarToQDBISignedNum(EmployerHsa, 7, 2)
                            .SitAddbackGross = QSSHPNET.VarToQDBISignedNum(SitAddbackGross, 7, 2)
                            .Roth401k = QSSHPNET.VarToQDBISignedNum(Roth401k, 7, 2)
                            .Roth403b = QSSHPNET.VarToQDBISignedNum(Roth403b, 7, 2)
                            .EmployerMsa = QSSHPNET.VarToQDBISignedNum(EmployerMsa, 7, 2)
                            .Seber = QSSHPNET.VarToQDBISignedNum(Seber, 7, 2)
                            .AdoptionBen = QSSHPNET.VarToQDBISignedNum(AdoptionBen, 7, 2)
                            .HireExemWages = QSSHPNET.VarToQDBISignedNum(HireExemWages, 7, 2)
                            .EmployerHealth = QSSHPNET.VarToQDBISignedNum(EmployerHealth, 7, 2)
                            .Roth457b = QSSHPNET.VarToQDBISignedNum(Roth457b, 7, 2)
                            ' EmployerHealthAdj is written as its own amount. The method does not
                            ' add it to or subtract it from EmployerHealth.
                            .EmployerHealthAdj = QSSHPNET.VarToQDBISignedNum(EmployerHealthAdj, 7, 2)
                            .StateNtxGross = QSSHPNET.VarToQDBISignedNum(StateNtxGross, 7, 2)
                            .StateOtherNtx = QSSHPNET.VarToQDBISignedNum(StateOtherNtx, 7, 2)
                            ' RfuAmt must hold at least four entries. A missing or shorter one
                            ' throws here, which ends in the Catch and produces no line at
                            ' all.
                            .RfuAmt_1 = QSSHPNET.VarToQDBISignedNum(RfuAmt(0), 7, 2)
                            .RfuAmt_2 = QSSHPNET.VarToQDBISignedNum(RfuAmt(1), 7, 2)
                            .RfuAmt_3 = QSSHPNET.VarToQDBISignedNum(RfuAmt(2), 7, 2)
                            ' RfuAmt(3) is the last index read, so any entries past the fourth are
                            ' ignored by this method.
                            .RfuAmt_4 = QSSHPNET.VarToQDBISignedNum(RfuAmt(3), 7, 2)
                            If SsnChgDiSsn IsNot Nothing Then
                                ' SsnChgDiSsn is text, twelve wide, while ActualSsn below is a
                                ' nine-digit unsigned number.
                                .SsnChgDiSsn = QSSHPNET.VBStrToHPStr(SsnChgDiSsn.PadRight(12), 12)
                            Else
                                .SsnChgDiSsn = QSSHPNET.VBStrToHPStr(Microsoft.VisualBasic.Space(12), 12)
                            End If
                            ' ActualSsn is written separately from Ssn and with the same
                            ' nine-digit width. The method does not check that the two match.
                            .ActualSsn = QSSHPNET.VarToHPUnsignedNum(ActualSsn, 9, 0)
                            ' FaUseFlag is written before the foreign-address fields, but all four
                            ' of those fields are built whatever FaUseFlag holds.
                            If FaUseFlag IsNot Nothing Then
                                .FaUseFlag = QSSHPNET.VBStrToHPStr(FaUseFlag.PadRight(1), 1)
                            Else
                                .FaUseFlag = QSSHPNET.VBStrToHPStr(Microsoft.VisualBasic.Space(1), 1)
                            End If
                            ' The four foreign-address fields are 23, 15, 2 and 34 wide. A
                            ' blank value gives blanks of those widths, not zeros.
                            If FaStateProvince IsNot Nothing Then
                                .FaStateProvince = QSSHPNET.VBStrToHPStr(FaStateProvince.PadRight(23), 23)
                            Else
                                .FaStateProvince = QSSHPNET.VBStrToHPStr(Microsoft.VisualBasic.Space(23), 23)
                            End If
                            If FaPostalCode IsNot Nothing Then
                                ' FaPostalCode is text and is never converted to a number, so a
                                ' code with letters or leading zeros, such as "01234", is kept as
                                ' given and padded to 15.
                                .FaPostalCode = QSSHPNET.VBStrToHPStr(FaPostalCode.PadRight(15), 15)
                            Else
                                .FaPostalCode = QSSHPNET.VBStrToHPStr(Microsoft.VisualBasic.Space(15), 15)
                            End If
                            If FaCountryCode IsNot Nothing Then
                                ' FaCountryCode is two wide and FaCountryName is 34 wide. They are
                                ' filled from separate properties, and nothing checks that they
                                ' describe the same country.
                                .FaCountryCode = QSSHPNET.VBStrToHPStr(FaCountryCode.PadRight(2), 2)
                            Else
                                .FaCountryCode = QSSHPNET.VBStrToHPStr(Microsoft.VisualBasic.Space(2), 2)
                            End If
                            If FaCountryName IsNot Nothing Then
                                .FaCountryName = QSSHPNET.VBStrToHPStr(FaCountryName.PadRight(34), 34)
                            Else
                                .FaCountryName = QSSHPNET.VBStrToHPStr(Microsoft.VisualBasic.Space(34), 34)
                            End If
                            If Rfu IsNot Nothing Then
                                .Rfu = QSSHPNET.VBStrToHPStr(Rfu.PadRight(36), 83)
                            Else
                                .Rfu = QSSHPNET.VBStrToHPStr(Microsoft.VisualBasic.Space(36), 83)
                            End If
                            ' The return sits inside the With block, so the line is produced
                            ' right after the last field is set.
                            Return sQDBIInt.AsString
                        End With

                    Catch ex As Exception
                        ' The caught exception's message and stack trace are folded into this
                        ' text. The new exception carries no InnerException, so the original
                        ' exception type is not kept.
                        Dim errMessage As String = "Error in public AsString.  Class>PERPAY and structure>W2REC22.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString
                        ' MsgBox blocks until the dialog is dismissed, so the caller only
                        ' receives the exception after someone closes it.
                        MsgBox(errMessage)
                        ' The method rethrows rather than returning a partial line, so a
                        ' caller never gets a line built from some fields only.
                        Throw New ApplicationException(errMessage)

                    End Try
                ' The host layout is the default for every format name other than QDBI.
                Case Else
                    ' As in the QDBI branch, one Try covers every assignment and the call to
                    ' sHPInt.AsString, so any failure reaches the Catch below.
                    Try
                        ' The fields are written into sHPInt, a separate member from sQDBIInt,
                        ' so building one layout leaves the other untouched.
                        With sHPInt
                            ' In the host layout, DiNo is two unsigned digits and a separate
                            ' one-digit Filler follows it. Together they take the three
                            ' positions that QDBI gives to DiNo alone.
                            .DiNo = QSSHPNET.VarToHPUnsignedNum(DiNo, 2, 0)
                            ' Filler is read from this structure and written as one unsigned
                            ' digit. Only this branch uses Filler, so its value has no effect on
                            ' QDBI output.
                            .Filler = QSSHPNET.VarToHPUnsignedNum(Filler, 1, 0)
                            ' Ssn is nine unsigned digits, as in the QDBI branch.
                            .Ssn = QSSHPNET.VarToHPUnsignedNum(Ssn, 9, 0)
                            ' The Nothing checks serve the same purpose as in the QDBI branch:
                            ' PadRight on Nothing would throw, and the Catch would stop the
                            ' whole line.
                            If EmpType IsNot Nothing Then
                                ' PadRight only lengthens, so any value longer than the width
                                ' is passed on uncut to VBStrToHPStr.
                                .EmpType = QSSHPNET.VBStrToHPStr(EmpType.PadRight(1), 1)
                            Else
                                .EmpType = QSSHPNET.VBStrToHPStr(Microsoft.VisualBasic.Space(1), 1)
                            End If
                            ' ExtrefNo keeps the same six-digit width as in QDBI. A width change
                            ' here needs the matching change in the QDBI branch if the two layouts
                            ' are to stay alike everywhere except DiNo.
                            .ExtrefNo = QSSHPNET.VarToHPUnsignedNum(ExtrefNo, 6, 0)
                            ' TaxYear is four-wide text in both branches and is padded with
                            ' blanks, never zeros.
                            If TaxYear IsNot Nothing Then
                                .TaxYear = QSSHPNET.VBStrToHPStr(TaxYear.PadRight(4), 4)
                            Else
                                .TaxYear = QSSHPNET.VBStrToHPStr(Microsoft.VisualBasic.Space(4), 4)
                            End If
                            ' The date conversion takes no width argument and sets the field
                            ' width itself.
                            .DateChanged = QSSHPNET.VBDateToHPUnsignedNum(DateChanged)
                            ' The name, address and code widths below repeat the QDBI branch
                            ' exactly, starting with LastName 20, FirstName 12, Mi 2 and Suffix 4.
                            If LastName IsNot Nothing Then
                                .LastName = QSSHPNET.VBStrToHPStr(LastName.PadRight(20), 20)
                            Else
                                .LastName = QSSHPNET.VBStrToHPStr(Microsoft.VisualBasic.Space(20), 20)
                            End If
                            If FirstName IsNot Nothing Then
                                .FirstName = QSSHPNET.VBStrToHPStr(FirstName.PadRight(12), 12)
                            Else
                                .FirstName = QSSHPNET.VBStrToHPStr(Microsoft.VisualBasic.Space(12), 12)
                            End If
                            ' A two-letter value such as "JK" fills Mi exactly. Anything shorter
                            ' is padded on the right.
                            If Mi IsNot Nothing Then
                                .Mi = QSSHPNET.VBStrToHPStr(Mi.PadRight(2), 2)
                            Else
                                .Mi = QSSHPNET.VBStrToHPStr(Microsoft.VisualBasic.Space(2), 2)
                            End If
                            If Suffix IsNot Nothing Then
                                .Suffix = QSSHPNET.VBStrToHPStr(Suffix.PadRight(4), 4)
                            Else
                                .Suffix = QSSHPNET.VBStrToHPStr(Microsoft.VisualBasic.Space(4), 4)
                            End If
                            ' Street, City and State again ask for 30, 18 and 2 positions.
                            If Street IsNot Nothing Then
                                .Street = QSSHPNET.VBStrToHPStr(Street.PadRight(30), 30)
                            Else
                                .Street = QSSHPNET.VBStrToHPStr(Microsoft.VisualBasic.Space(30), 30)
                            End If
                            If City IsNot Nothing Then
                                .City = QSSHPNET.VBStrToHPStr(City.PadRight(18), 18)
                            Else
                                .City = QSSHPNET.VBStrToHPStr(Microsoft.VisualBasic.Space(18), 18)
                            End If
                            If State IsNot Nothing Then
                                .State = QSSHPNET.VBStrToHPStr(State.PadRight(2), 2)
                            Else
                                .State = QSSHPNET.VBStrToHPStr(Microsoft.VisualBasic.Space(2), 2)
                            End If
                            If ZipCode IsNot Nothing Then
                                ' ZIP+4 is split into five, one and four characters. A
                                ' five-digit ZIP alone leaves six trailing blanks across the
                                ' zip fields.
                                .ZipCode = QSSHPNET.VBStrToHPStr(ZipCode.PadRight(5), 5)
                            Else
                                .ZipCode = QSSHPNET.VBStrToHPStr(Microsoft.VisualBasic.Space(5), 5)
                            End If
                            ' As in QDBI, a Nothing ZipDash becomes a blank, and this method never
                            ' supplies the dash itself.
                            If ZipDash IsNot Nothing Then
                                .ZipDash = QSSHPNET.VBStrToHPStr(ZipDash.PadRight(1), 1)
                            Else
                                .ZipDash = QSSHPNET.VBStrToHPStr(Microsoft.VisualBasic.Space(1), 1)
                            End If
                            If ZipExt IsNot Nothing Then
                                .ZipExt = QSSHPNET.VBStrToHPStr(ZipExt.PadRight(4), 4)
                            Else
                                .ZipExt = QSSHPNET.VBStrToHPStr(Microsoft.VisualBasic.Space(4), 4)
                            End If
                            ' PcNo, RetSystem, PayLoc and PayLoc2 keep the widths 2, 2, 4 and 4
                            ' used in the QDBI branch.
                            If PcNo IsNot Nothing Then
                                .PcNo = QSSHPNET.VBStrToHPStr(PcNo.PadRight(2), 2)
                            Else
                                .PcNo = QSSHPNET.VBStrToHPStr(Microsoft.VisualBasic.Space(2), 2)
                            End If
                            If RetSystem IsNot Nothing Then
                                .RetSystem = QSSHPNET.VBStrToHPStr(RetSystem.PadRight(2), 2)
                            Else
                                .RetSystem = QSSHPNET.VBStrToHPStr(Microsoft.VisualBasic.Space(2), 2)
                            End If
                            If PayLoc IsNot Nothing Then
                                .PayLoc = QSSHPNET.VBStrToHPStr(PayLoc.PadRight(4), 4)
                            Else
                                .PayLoc = QSSHPNET.VBStrToHPStr(Microsoft.VisualBasic.Space(4), 4)
                            End If
                            If PayLoc2 IsNot Nothing Then
                                .PayLoc2 = QSSHPNET.VBStrToHPStr(PayLoc2.PadRight(4), 4)
                            Else
                                .PayLoc2 = QSSHPNET.VBStrToHPStr(Microsoft.VisualBasic.Space(4), 4)
                            End If
                            ' BirthYear is four-wide text, padded on the right, so "7" becomes "7"
                            ' and three blanks.
                            If BirthYear IsNot Nothing Then
                                .BirthYear = QSSHPNET.VBStrToHPStr(BirthYear.PadRight(4), 4)
                            Else
                                .BirthYear = QSSHPNET.VBStrToHPStr(Microsoft.VisualBasic.Space(4), 4)
                            End If
                            If ExemSit IsNot Nothing Then
                                .ExemSit = QSSHPNET.VBStrToHPStr(ExemSit.PadRight(2), 2)
                            Else
                                .ExemSit = QSSHPNET.VBStrToHPStr(Microsoft.VisualBasic.Space(2), 2)
                            End If
                            ' EmpInfoRfu is 36 wide in both layouts. A Nothing value gives 36
                            ' blanks.
                            If EmpInfoRfu IsNot Nothing Then
                                .EmpInfoRfu = QSSHPNET.VBStrToHPStr(EmpInfoRfu.PadRight(36), 36)
                            Else
                                .EmpInfoRfu = QSSHPNET.VBStrToHPStr(Microsoft.VisualBasic.Space(36), 36)
                            End If
                            ' ControlDi is three unsigned digits in both layouts.
                            .ControlDi = QSSHPNET.VarToHPUnsignedNum(ControlDi, 3, 0)
                            ' ControlSeq is padded text, so "42" goes out as "42" and three
                            ' blanks, the same as in QDBI.
                            If ControlSeq IsNot Nothing Then
                                .ControlSeq = QSSHPNET.VBStrToHPStr(ControlSeq.PadRight(5), 5)
                            Else
                                .ControlSeq = QSSHPNET.VBStrToHPStr(Microsoft.VisualBasic.Space(5), 5)
                            End If
                            If StateCode IsNot Nothing Then
                                .StateCode = QSSHPNET.VBStrToHPStr(StateCode.PadRight(2), 2)
                            Else
                                .StateCode = QSSHPNET.VBStrToHPStr(Microsoft.VisualBasic.Space(2), 2)
                            End If
                            ' From here on the eleven one-character flags mirror the QDBI branch:
                            ' a Nothing flag gives a blank, and no default letter is supplied.
                            If HandEnteredFlag IsNot Nothing Then
                                .HandEnteredFlag = QSSHPNET.VBStrToHPStr(HandEnteredFlag.PadRight(1), 1)
                            Else
                                .HandEnteredFlag = QSSHPNET.VBStrToHPStr(Microsoft.VisualBasic.Space(1), 1)
                            End If
                            If RetFlag IsNot Nothing Then
                                .RetFlag = QSSHPNET.VBStrToHPStr(RetFlag.PadRight(1), 1)
                            Else
                                .RetFlag = QSSHPNET.VBStrToHPStr(Microsoft.VisualBasic.Space(1), 1)
                            End If
                            If SsnFlag IsNot Nothing Then
                                .SsnFlag = QSSHPNET.VBStrToHPStr(SsnFlag.PadRight(1), 1)
                            Else
                                .SsnFlag = QSSHPNET.VBStrToHPStr(Microsoft.VisualBasic.Space(1), 1)
                            End If
                            If W23pSlFlag IsNot Nothing Then
                                .W23pSlFlag = QSSHPNET.VBStrToHPStr(W23pSlFlag.PadRight(1), 1)
                            Else
                                .W23pSlFlag = QSSHPNET.VBStrToHPStr(Microsoft.VisualBasic.Space(1), 1)
                            End If
                            If RetplanFlag IsNot Nothing Then
                                .RetplanFlag = QSSHPNET.VBStrToHPStr(RetplanFlag.PadRight(1), 1)
                            Else
                                .RetplanFlag = QSSHPNET.VBStrToHPStr(Microsoft.VisualBasic.Space(1), 1)
                            End If
                            If StatEmployee IsNot Nothing Then
                                .StatEmployee = QSSHPNET.VBStrToHPStr(StatEmployee.PadRight(1), 1)
                            Else
                                .StatEmployee = QSSHPNET.VBStrToHPStr(Microsoft.VisualBasic.Space(1), 1)
                            End If
                            If RecordSource IsNot Nothing Then
                                .RecordSource = QSSHPNET.VBStrToHPStr(RecordSource.PadRight(1), 1)
                            Else
                                .RecordSource = QSSHPNET.VBStrToHPStr(Microsoft.VisualBasic.Space(1), 1)
                            End If
                            If StateGrossIsValid IsNot Nothing Then
                                .StateGrossIsValid = QSSHPNET.VBStrToHPStr(StateGrossIsValid.PadRight(1), 1)
                            Else
                                .StateGrossIsValid = QSSHPNET.VBStrToHPStr(Microsoft.VisualBasic.Space(1), 1)
                            End If
                            If SuffixIsValid IsNot Nothing Then
                                .SuffixIsValid = QSSHPNET.VBStrToHPStr(SuffixIsValid.PadRight(1), 1)
                            Else
                                .SuffixIsValid = QSSHPNET.VBStrToHPStr(Microsoft.VisualBasic.Space(1), 1)
                            End If
                            If SuppressW2Print IsNot Nothing Then
                                .SuppressW2Print = QSSHPNET.VBStrToHPStr(SuppressW2Print.PadRight(1), 1)
                            Else
                                .SuppressW2Print = QSSHPNET.VBStrToHPStr(Microsoft.VisualBasic.Space(1), 1)
                            End If
                            If SsnChgFlag IsNot Nothing Then
                                .SsnChgFlag = QSSHPNET.VBStrToHPStr(SsnChgFlag.PadRight(1), 1)
                            Else
                                .SsnChgFlag = QSSHPNET.VBStrToHPStr(Microsoft.VisualBasic.Space(1), 1)
                            End If
                            ' FlagRfu is nine wide, so the flag area again asks for twenty
                            ' positions.
                            If FlagRfu IsNot Nothing Then
                                .FlagRfu = QSSHPNET.VBStrToHPStr(FlagRfu.PadRight(9), 9)
                            Else
                                .FlagRfu = QSSHPNET.VBStrToHPStr(Microsoft.VisualBasic.Space(9), 9)
                            End If
                            ' The amounts use the same signed two-decimal conversion as the
                            ' QDBI branch, so both layouts encode a given amount identically.
                            .FedGross = QSSHPNET.VarToQDBISignedNum(FedGross, 7, 2)
                            ' Each amount in this branch uses the same VarToQDBISignedNum call
                            ' with 7 and 2 as the QDBI branch, even though the rest of this layout
                            ' uses the host conversions.
                            .FicaGross = QSSHPNET.VarToQDBISignedNum(FicaGross, 7, 2)
                            .Fica = QSSHPNET.VarToQDBISignedNum(Fica, 7, 2)
                            .MedicareGross = QSSHPNET.VarToQDBISignedNum(MedicareGross, 7, 2)
                            .Medicare = QSSHPNET.VarToQDBISignedNum(Medicare, 7, 2)
                            .Fit = QSSHPNET.VarToQDBISignedNum(Fit, 7, 2)
                            .Sit = QSSHPNET.VarToQDBISignedNum(Sit, 7, 2)
                            .Sdi = QSSHPNET.VarToQDBISignedNum(Sdi, 7, 2)
                            .Eic = QSSHPNET.VarToQDBISignedNum(Eic, 7, 2)
                            .CarAmount = QSSHPNET.VarToQDBISignedNum(CarAmount, 7, 2)
                            .FringeOther = QSSHPNET.VarToQDBISignedNum(FringeOther, 7, 2)
                            .NtxGross = QSSHPNET.VarToQDBISignedNum(NtxGross, 7, 2)
                            .Gli = QSSHPNET.VarToQDBISignedNum(Gli, 7, 2)
                            .Sui = QSSHPNET.VarToQDBISignedNum(Sui, 7, 2)
                            .NqpNon457 = QSSHPNET.VarToQDBISignedNum(NqpNon457, 7, 2)
                            .Nqp457 = QSSHPNET.VarToQDBISignedNum(Nqp457, 7, 2)
                            .Eme = QSSHPNET.VarToQDBISignedNum(Eme, 7, 2)
                            ' StateGross is again written without regard to StateGrossIsValid.
                            .StateGross = QSSHPNET.VarToQDBISignedNum(StateGross, 7, 2)
                            .RetAddBack = QSSHPNET.VarToQDBISignedNum(RetAddBack, 7, 2)
                            .DepCare = QSSHPNET.VarToQDBISignedNum(DepCare, 7, 2)
                            .LocalGross1 = QSSHPNET.VarToQDBISignedNum(LocalGross1, 7, 2)
                            .LocalTax1 = QSSHPNET.VarToQDBISignedNum(LocalTax1, 7, 2)
                            .LocalGross2 = QSSHPNET.VarToQDBISignedNum(LocalGross2, 7, 2)
                            .LocalTax2 = QSSHPNET.VarToQDBISignedNum(LocalTax2, 7, 2)
                            ' LocalCode1 and LocalCode2 come after the four local amounts, the
                            ' same order as in QDBI.
                            If LocalCode1 IsNot Nothing Then
                                .LocalCode1 = QSSHPNET.VBStrToHPStr(LocalCode1.PadRight(2), 2)
                            Else
                                .LocalCode1 = QSSHPNET.VBStrToHPStr(Microsoft.VisualBasic.Space(2), 2)
                            End If
                            If LocalCode2 IsNot Nothing Then
                                .LocalCode2 = QSSHPNET.VBStrToHPStr(LocalCode2.PadRight(2), 2)
                            Else
                                .LocalCode2 = QSSHPNET.VBStrToHPStr(Microsoft.VisualBasic.Space(2), 2)
                            End If
                            If DcCode IsNot Nothing Then
                                .DcCode = QSSHPNET.VBStrToHPStr(DcCode.PadRight(1), 1)
                            Else
                                .DcCode = QSSHPNET.VBStrToHPStr(Microsoft.VisualBasic.Space(1), 1)
                            End If
                            ' DcEmpe and DcEmpr are written whether or not DcCode is set.
                            .DcEmpe = QSSHPNET.VarToQDBISignedNum(DcEmpe, 7, 2)
                            .DcEmpr = QSSHPNET.VarToQDBISignedNum(DcEmpr, 7, 2)
                            If AddDcCode1 IsNot Nothing Then
                                .AddDcCode1 = QSSHPNET.VBStrToHPStr(AddDcCode1.PadRight(1), 1)
                            Else
                                .AddDcCode1 = QSSHPNET.VBStrToHPStr(Microsoft.VisualBasic.Space(1), 1)
                            End If
                            .AddDcEmpe1 = QSSHPNET.VarToQDBISignedNum(AddDcEmpe1, 7, 2)
                            .AddDcEmpr1 = QSSHPNET.VarToQDBISignedNum(AddDcEmpr1, 7, 2)
                            If AddDcCode2 IsNot Nothing Then
                                .AddDcCode2 = QSSHPNET.VBStrToHPStr(AddDcCode2.PadRight(1), 1)
                            Else
                                .AddDcCode2 = QSSHPNET.VBStrToHPStr(Microsoft.VisualBasic.Space(1), 1)
                            End If
                            .AddDcEmpe2 = QSSHPNET.VarToQDBISignedNum(AddDcEmpe2, 7, 2)
                            .AddDcEmpr2 = QSSHPNET.VarToQDBISignedNum(AddDcEmpr2, 7, 2)
                            ' AddDcCode3 is the last of the four code slots in this layout too.
                            If AddDcCode3 IsNot Nothing Then
                                .AddDcCode3 = QSSHPNET.VBStrToHPStr(AddDcCode3.PadRight(1), 1)
                            Else
                                .AddDcCode3 = QSSHPNET.VBStrToHPStr(Microsoft.VisualBasic.Space(1), 1)
                            End If
                            .AddDcEmpe3 = QSSHPNET.VarToQDBISignedNum(AddDcEmpe3, 7, 2)
                            .AddDcEmpr3 = QSSHPNET.VarToQDBISignedNum(AddDcEmpr3, 7, 2)
                            ' SickPay through UncollMedi are again eight amounts in a row with no
                            ' codes among them.
                            .SickPay = QSSHPNET.VarToQDBISignedNum(SickPay, 7, 2)
                            .Ret1Ts = QSSHPNET.VarToQDBISignedNum(Ret1Ts, 7, 2)
                            .Ret2Ts = QSSHPNET.VarToQDBISignedNum(Ret2Ts, 7, 2)
                            .Ret3Ts = QSSHPNET.VarToQDBISignedNum(Ret3Ts, 7, 2)
                            .Section125 = QSSHPNET.VarToQDBISignedNum(Section125, 7, 2)
                            .OtherNtx = QSSHPNET.VarToQDBISignedNum(OtherNtx, 7, 2)
                            .UncollOasdi = QSSHPNET.VarToQDBISignedNum(UncollOasdi, 7, 2)
                            .UncollMedi = QSSHPNET.VarToQDBISignedNum(UncollMedi, 7, 2)
                            ' The two city codes come before the four city amounts here as well.
                            If CityCode1 IsNot Nothing Then
                                .CityCode1 = QSSHPNET.VBStrToHPStr(CityCode1.PadRight(2), 2)
                            Else
                                .CityCode1 = QSSHPNET.VBStrToHPStr(Microsoft.VisualBasic.Space(2), 2)
                            End If
                            If CityCode2 IsNot Nothing Then
                                .CityCode2 = QSSHPNET.VBStrToHPStr(CityCode2.PadRight(2), 2)
                            Else
                                .CityCode2 = QSSHPNET.VBStrToHPStr(Microsoft.VisualBasic.Space(2), 2)
                            End If
                            .CityGross1 = QSSHPNET.VarToQDBISignedNum(CityGross1, 7, 2)
                            .CityTax1 = QSSHPNET.VarToQDBISignedNum(CityTax1, 7, 2)
                            .CityGross2 = QSSHPNET.VarToQDBISignedNum(CityGross2, 7, 2)
                            .CityTax2 = QSSHPNET.VarToQDBISignedNum(CityTax2, 7, 2)
                            ' The same fourteen amounts from FitAddbackGross through StateOtherNtx
                            ' follow, in the same order as in QDBI.
                            .FitAddbackGross = QSSHPNET.VarToQDBISignedNum(FitAddbackGross, 7, 2)
                            .EmployerHsa = QSSHPNET.VarToQDBISignedNum(EmployerHsa, 7, 2)
                            .SitAddbackGross = QSSHPNET.VarToQDBISignedNum(SitAddbackGross, 7, 2)
                            .Roth401k = QSSHPNET.VarToQDBISignedNum(Roth401k, 7, 2)
                            .Roth403b = QSSHPNET.VarToQDBISignedNum(Roth403b, 7, 2)
                            .EmployerMsa = QSSHPNET.VarToQDBISignedNum(EmployerMsa, 7, 2)
                            .Seber = QSSHPNET.VarToQDBISignedNum(Seber, 7, 2)
                            .AdoptionBen = QSSHPNET.VarToQDBISignedNum(AdoptionBen, 7, 2)
                            .HireExemWages = QSSHPNET.VarToQDBISignedNum(HireExemWages, 7, 2)
                            .EmployerHealth = QSSHPNET.VarToQDBISignedNum(EmployerHealth, 7, 2)
                            .Roth457b = QSSHPNET.VarToQDBISignedNum(Roth457b, 7, 2)
                            .EmployerHealthAdj = QSSHPNET.VarToQDBISignedNum(EmployerHealthAdj, 7, 2)
                            .StateNtxGross = QSSHPNET.VarToQDBISignedNum(StateNtxGross, 7, 2)
                            .StateOtherNtx = QSSHPNET.VarToQDBISignedNum(StateOtherNtx, 7, 2)
                            ' RfuAmt needs at least four entries here as well. A shorter or
                            ' missing one throws into the Catch below.
                            .RfuAmt_1 = QSSHPNET.VarToQDBISignedNum(RfuAmt(0), 7, 2)
                            ' Index 3 is the highest read, so an RfuAmt with more than four
                            ' entries has its extra entries ignored.
                            .RfuAmt_2 = QSSHPNET.VarToQDBISignedNum(RfuAmt(1), 7, 2)
                            .RfuAmt_3 = QSSHPNET.VarToQDBISignedNum(RfuAmt(2), 7, 2)
                            .RfuAmt_4 = QSSHPNET.VarToQDBISignedNum(RfuAmt(3), 7, 2)
                            ' Because SsnChgDiSsn is text, any dashes or spaces it holds are kept.
                            ' An 11-character value gets one trailing blank to reach 12.
                            If SsnChgDiSsn IsNot Nothing Then
                                .SsnChgDiSsn = QSSHPNET.VBStrToHPStr(SsnChgDiSsn.PadRight(12), 12)
                            Else
                                .SsnChgDiSsn = QSSHPNET.VBStrToHPStr(Microsoft.VisualBasic.Space(12), 12)
                            End If
                            ' ActualSsn and Ssn are both nine-digit unsigned fields and are not
                            ' compared with each other here.
                            .ActualSsn = QSSHPNET.VarToHPUnsignedNum(ActualSsn, 9, 0)
                            ' FaUseFlag does not decide whether the foreign-address fields below
                            ' are built; they are always set.
                            If FaUseFlag IsNot Nothing Then
                                .FaUseFlag = QSSHPNET.VBStrToHPStr(FaUseFlag.PadRight(1), 1)
                            Else
                                .FaUseFlag = QSSHPNET.VBStrToHPStr(Microsoft.VisualBasic.Space(1), 1)
                            End If
                            ' FaStateProvince, FaPostalCode, FaCountryCode and FaCountryName ask
                            ' for 23, 15, 2 and 34 positions, 74 in all.
                            If FaStateProvince IsNot Nothing Then
                                .FaStateProvince = QSSHPNET.VBStrToHPStr(FaStateProvince.PadRight(23), 23)
                            Else
                                .FaStateProvince = QSSHPNET.VBStrToHPStr(Microsoft.VisualBasic.Space(23), 23)
                            End If
                            If FaPostalCode IsNot Nothing Then
                                .FaPostalCode = QSSHPNET.VBStrToHPStr(FaPostalCode.PadRight(15), 15)
                            Else
                                .FaPostalCode = QSSHPNET.VBStrToHPStr(Microsoft.VisualBasic.Space(15), 15)
                            End If
                            ' FaCountryCode is two wide, so a one-letter value gets one trailing
                            ' blank.
                            If FaCountryCode IsNot Nothing Then
                                .FaCountryCode = QSSHPNET.VBStrToHPStr(FaCountryCode.PadRight(2), 2)
                            Else
                                .FaCountryCode = QSSHPNET.VBStrToHPStr(Microsoft.VisualBasic.Space(2), 2)
                            End If
                            If FaCountryName IsNot Nothing Then
                                .FaCountryName = QSSHPNET.VBStrToHPStr(FaCountryName.PadRight(34), 34)
                            Else
                                .FaCountryName = QSSHPNET.VBStrToHPStr(Microsoft.VisualBasic.Space(34), 34)
                            End If
                            ' Here PadRight and the width argument both use 83, so a short Rfu,
                            ' even an empty one, reaches VBStrToHPStr as exactly 83 characters.
                            If Rfu IsNot Nothing Then
                                ' The host Rfu field is 83 wide. A Nothing Rfu gives 83
                                ' blanks.
                                .Rfu = QSSHPNET.VBStrToHPStr(Rfu.PadRight(83), 83)
                            Else
                                .Rfu = QSSHPNET.VBStrToHPStr(Microsoft.VisualBasic.Space(83), 83)
                            End If
                            ' The return is inside the With block, after every field of sHPInt
                            ' has been set.
                            Return sHPInt.AsString
                        End With

                    Catch ex As Exception
                        ' The message carries the original message and stack trace as text
                        ' only. No InnerException is kept.
                        Dim errMessage As String = "Error in public AsString.  Class>PERPAY and structure>W2REC22.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString
                        ' The dialog blocks until it is dismissed, and the rethrow follows
                        ' only after that.
                        MsgBox(errMessage)
                        ' Rethrowing means a failed field never yields a partial host line.
                        Throw New ApplicationException(errMessage)

                    End Try
            End Select

        End Function
    End Structure

#End Region

End Class
