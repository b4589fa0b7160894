Option Strict Off
Option Explicit On

Imports System
Imports LorroZo.TELTANORNetBase


Partial Public Class PERPAY

    Partial Structure PER_PAY
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever
        ''' <summary>
        ''' Builds one fixed-width record from this structure's fields in one of two layouts and
        ''' returns the layout's own AsString. The layout is a member of this structure rather than
        ''' a local, so each call overwrites that member's fields on this instance before returning
        ''' the text.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString

            ' The format name is upper-cased and trimmed before the compare, so " qdbi " also
            ' selects this branch. Any other value, including Nothing, falls through to the sHPInt
            ' layout; there is no error for an unknown format name.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                ' The Try spans the whole QDBI branch, from the first field conversion to the call
                ' on sQDBIInt.AsString, so an exception from any converter or from the layout's
                ' own AsString lands in the single Catch below. Fields already set on sQDBIInt
                ' before the failure are left there; nothing is rolled back.
                Try
                    ' This layout differs from the sHPInt branch in several ways. DiSsn is three
                    ' wide through InflateString, and there is no Ssn0, DiNo, DiEmp or ApplSsn0.
                    ' Numbers and dates use the HPUnsignedNum and QDBISignedNum converters instead
                    ' of COMP and COMP3. AuditId is eight wide, and PrefLastName exists only here.
                    ' A field added to one branch has to be considered for the other.
                    With sQDBIInt
                        If DiSsn IsNot Nothing Then
                            ' Only this layout passes DiSsn through InflateString, with width 3,
                            ' fill "0" and False. A missing DiSsn is still sent through
                            ' InflateString as three spaces rather than skipped.
                            .DiSsn = QSSHPNET.InflateString(DiSsn.PadRight(3), 3, "0", False)
                        Else
                            .DiSsn = QSSHPNET.InflateString(Space(3), 3, "0", False)
                        End If
                        ' Ssn is nine places with zero decimals and has no Ssn0 before it in this
                        ' branch. FromString reads it back with HPUnsignedNumToVar and the same
                        ' zero, so a change to the decimal count here has to be made there as
                        ' well.
                        .Ssn = QSSHPNET.VarToHPUnsignedNum(Ssn, 9, 0)

                        ' Each text field follows one pattern: a value is right-padded with spaces
                        ' to the field width, and Nothing becomes that many spaces, so no field is
                        ' left unset and the record keeps its width. For example, LastName "Smith"
                        ' is sent as "Smith" plus 15 spaces, 20 characters in all. PadRight never
                        ' shortens a string, so a longer value reaches VBStrToHPStr at full length
                        ' together with the width argument.
                        If Appel IsNot Nothing Then .Appel = QSSHPNET.VBStrToHPStr(Appel.PadRight(4), 4) Else .Appel = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        If LastName IsNot Nothing Then .LastName = QSSHPNET.VBStrToHPStr(LastName.PadRight(20), 20) Else .LastName = QSSHPNET.VBStrToHPStr(Space(20), 20)
                        If FirstName IsNot Nothing Then .FirstName = QSSHPNET.VBStrToHPStr(FirstName.PadRight(12), 12) Else .FirstName = QSSHPNET.VBStrToHPStr(Space(12), 12)
                        If MidInit IsNot Nothing Then .MidInit = QSSHPNET.VBStrToHPStr(MidInit.PadRight(2), 2) Else .MidInit = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        ' Address parts are written as separate fixed slots: Street 30, City 18,
                        ' State 2, ZipCode 10 and ZipRfu 6. That makes 30 + 18 + 2 + 10 + 6 = 66
                        ' characters of padded address text, whatever the address holds.
                        If Street IsNot Nothing Then .Street = QSSHPNET.VBStrToHPStr(Street.PadRight(30), 30) Else .Street = QSSHPNET.VBStrToHPStr(Space(30), 30)
                        If City IsNot Nothing Then .City = QSSHPNET.VBStrToHPStr(City.PadRight(18), 18) Else .City = QSSHPNET.VBStrToHPStr(Space(18), 18)
                        If State IsNot Nothing Then .State = QSSHPNET.VBStrToHPStr(State.PadRight(2), 2) Else .State = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        ' ZipCode is text, not a number, so a value such as "01234" keeps its
                        ' leading zero as a character and is padded to "01234" plus five spaces.
                        If ZipCode IsNot Nothing Then .ZipCode = QSSHPNET.VBStrToHPStr(ZipCode.PadRight(10), 10) Else .ZipCode = QSSHPNET.VBStrToHPStr(Space(10), 10)
                        If ZipRfu IsNot Nothing Then .ZipRfu = QSSHPNET.VBStrToHPStr(ZipRfu.PadRight(6), 6) Else .ZipRfu = QSSHPNET.VBStrToHPStr(Space(6), 6)

                        ' Numeric fields get no Nothing check here; whatever they hold goes
                        ' straight to the converter. The second and third arguments for each
                        ' numeric field are the same in both branches (for example 9, 2 for
                        ' ContractAmount and 3, 4 for Fte), so a change to one branch has to be
                        ' mirrored in the other.
                        .AreaCode = QSSHPNET.VarToHPUnsignedNum(AreaCode, 3, 0)
                        ' The home phone is split into AreaCode at three places and PhoneNo at
                        ' seven, both unsigned with no decimals. This method only converts the two
                        ' parts it is given and does not split a longer number itself.
                        .PhoneNo = QSSHPNET.VarToHPUnsignedNum(PhoneNo, 7, 0)
                        ' Restriction flags are one character wide. A one-character value such as
                        ' "Y" passes through PadRight(1) unchanged, and Nothing becomes a single
                        ' space.
                        If RestrictAddr IsNot Nothing Then .RestrictAddr = QSSHPNET.VBStrToHPStr(RestrictAddr.PadRight(1), 1) Else .RestrictAddr = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        If RestrictPhone IsNot Nothing Then .RestrictPhone = QSSHPNET.VBStrToHPStr(RestrictPhone.PadRight(1), 1) Else .RestrictPhone = QSSHPNET.VBStrToHPStr(Space(1), 1)

                        ' The work phone mirrors the home phone: three plus seven unsigned places,
                        ' written with the same converter in both branches.
                        .WorkAreaCode = QSSHPNET.VarToHPUnsignedNum(WorkAreaCode, 3, 0)
                        .WorkPhoneNo = QSSHPNET.VarToHPUnsignedNum(WorkPhoneNo, 7, 0)
                        ' The extension is text rather than a number, so it keeps whatever
                        ' characters it holds, padded to ten. For example, "123" becomes "123"
                        ' followed by seven spaces.
                        If WorkPhoneExt IsNot Nothing Then .WorkPhoneExt = QSSHPNET.VBStrToHPStr(WorkPhoneExt.PadRight(10), 10) Else .WorkPhoneExt = QSSHPNET.VBStrToHPStr(Space(10), 10)
                        ' The two e-mail addresses are the widest fields in this record at 60
                        ' characters each, so together they take 120 characters of padded text.
                        If InetEmailWork IsNot Nothing Then .InetEmailWork = QSSHPNET.VBStrToHPStr(InetEmailWork.PadRight(60), 60) Else .InetEmailWork = QSSHPNET.VBStrToHPStr(Space(60), 60)
                        If InetEmailHome IsNot Nothing Then .InetEmailHome = QSSHPNET.VBStrToHPStr(InetEmailHome.PadRight(60), 60) Else .InetEmailHome = QSSHPNET.VBStrToHPStr(Space(60), 60)
                        ' InetPin is passed as plain padded text, eight wide, with no numeric
                        ' conversion, so a PIN with leading zeros keeps them.
                        If InetPin IsNot Nothing Then .InetPin = QSSHPNET.VBStrToHPStr(InetPin.PadRight(8), 8) Else .InetPin = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        If InetFlags IsNot Nothing Then .InetFlags = QSSHPNET.VBStrToHPStr(InetFlags.PadRight(6), 6) Else .InetFlags = QSSHPNET.VBStrToHPStr(Space(6), 6)
                        ' The one-character flags from Sex through I9CStat follow the one-wide
                        ' pattern. The same order is used in the sHPInt branch and in both parts
                        ' of FromString.
                        If Sex IsNot Nothing Then .Sex = QSSHPNET.VBStrToHPStr(Sex.PadRight(1), 1) Else .Sex = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        If Bilingual IsNot Nothing Then .Bilingual = QSSHPNET.VBStrToHPStr(Bilingual.PadRight(1), 1) Else .Bilingual = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        If Fringe IsNot Nothing Then .Fringe = QSSHPNET.VBStrToHPStr(Fringe.PadRight(1), 1) Else .Fringe = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        If Handicapped IsNot Nothing Then .Handicapped = QSSHPNET.VBStrToHPStr(Handicapped.PadRight(1), 1) Else .Handicapped = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        If Veteran IsNot Nothing Then .Veteran = QSSHPNET.VBStrToHPStr(Veteran.PadRight(1), 1) Else .Veteran = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        If LoyaltyOath IsNot Nothing Then .LoyaltyOath = QSSHPNET.VBStrToHPStr(LoyaltyOath.PadRight(1), 1) Else .LoyaltyOath = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        If CsisStatus IsNot Nothing Then .CsisStatus = QSSHPNET.VBStrToHPStr(CsisStatus.PadRight(1), 1) Else .CsisStatus = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        If Group IsNot Nothing Then .Group = QSSHPNET.VBStrToHPStr(Group.PadRight(1), 1) Else .Group = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        If PhoneType IsNot Nothing Then .PhoneType = QSSHPNET.VBStrToHPStr(PhoneType.PadRight(1), 1) Else .PhoneType = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        If WorkPhoneType IsNot Nothing Then .WorkPhoneType = QSSHPNET.VBStrToHPStr(WorkPhoneType.PadRight(1), 1) Else .WorkPhoneType = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        If I9BStat IsNot Nothing Then .I9BStat = QSSHPNET.VBStrToHPStr(I9BStat.PadRight(1), 1) Else .I9BStat = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        If I9CStat IsNot Nothing Then .I9CStat = QSSHPNET.VBStrToHPStr(I9CStat.PadRight(1), 1) Else .I9CStat = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        ' NoDependents is stored as two characters of text, not as a number. A
                        ' count given as "3" is therefore written as "3" and a space, left-aligned
                        ' rather than zero-filled.
                        If NoDependents IsNot Nothing Then .NoDependents = QSSHPNET.VBStrToHPStr(NoDependents.PadRight(2), 2) Else .NoDependents = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Ethnic IsNot Nothing Then .Ethnic = QSSHPNET.VBStrToHPStr(Ethnic.PadRight(2), 2) Else .Ethnic = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If EmpType IsNot Nothing Then .EmpType = QSSHPNET.VBStrToHPStr(EmpType.PadRight(2), 2) Else .EmpType = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        ' Work locations are four unsigned places with zero decimals here. The
                        ' sHPInt branch passes the same 4, 0 to VarToCOMP instead.
                        .WorkLoc1 = QSSHPNET.VarToHPUnsignedNum(WorkLoc1, 4, 0)
                        .WorkLoc2 = QSSHPNET.VarToHPUnsignedNum(WorkLoc2, 4, 0)
                        If RcNo IsNot Nothing Then .RcNo = QSSHPNET.VBStrToHPStr(RcNo.PadRight(2), 2) Else .RcNo = QSSHPNET.VBStrToHPStr(Space(2), 2)


                        ' Dates, like numbers, are not checked for Nothing here. Each of the ten
                        ' dates below is converted with no width argument, so its size comes from
                        ' VBDateToHPUnsignedNum alone.
                        .BirthDate = QSSHPNET.VBDateToHPUnsignedNum(BirthDate)
                        .HireDate = QSSHPNET.VBDateToHPUnsignedNum(HireDate)
                        .RehireDate = QSSHPNET.VBDateToHPUnsignedNum(RehireDate)
                        .AnnBaseDate = QSSHPNET.VBDateToHPUnsignedNum(AnnBaseDate)
                        .LongBaseDate = QSSHPNET.VBDateToHPUnsignedNum(LongBaseDate)
                        .EvalDueDate = QSSHPNET.VBDateToHPUnsignedNum(EvalDueDate)
                        .OrigHireDate = QSSHPNET.VBDateToHPUnsignedNum(OrigHireDate)
                        .FingerprintDate = QSSHPNET.VBDateToHPUnsignedNum(FingerprintDate)
                        .SenDate = QSSHPNET.VBDateToHPUnsignedNum(SenDate)
                        .PrevSenDate = QSSHPNET.VBDateToHPUnsignedNum(PrevSenDate)

                        ' Job numbers are JbNo at four and JcNo at six unsigned places. FromString
                        ' reads both back with a decimal count of zero.
                        .JbNo = QSSHPNET.VarToHPUnsignedNum(JbNo, 4, 0)
                        .JcNo = QSSHPNET.VarToHPUnsignedNum(JcNo, 6, 0)
                        ' BuNo sits among the numeric job fields but is two-character text, so it
                        ' gets the Nothing check that the numeric fields do not.
                        If BuNo IsNot Nothing Then .BuNo = QSSHPNET.VBStrToHPStr(BuNo.PadRight(2), 2) Else .BuNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        ' Pay and workload values use the signed converter with a nonzero third
                        ' argument. Identifiers, counts and phone parts use the unsigned converter
                        ' with zero.
                        .ContractAmount = QSSHPNET.VarToQDBISignedNum(ContractAmount, 9, 2)
                        ' SalarySched, RangeOrClass and Step are text of 2, 4 and 2 characters.
                        ' For example, a RangeOrClass of "A" becomes "A" plus three spaces.
                        If SalarySched IsNot Nothing Then .SalarySched = QSSHPNET.VBStrToHPStr(SalarySched.PadRight(2), 2) Else .SalarySched = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If RangeOrClass IsNot Nothing Then .RangeOrClass = QSSHPNET.VBStrToHPStr(RangeOrClass.PadRight(4), 4) Else .RangeOrClass = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        ' Step is a Visual Basic keyword, so the PER_PAY member is written [Step]
                        ' in brackets. After the dot of the With block, .Step needs no brackets.
                        If [Step] IsNot Nothing Then .Step = QSSHPNET.VBStrToHPStr([Step].PadRight(2), 2) Else .Step = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        ' Fte keeps four decimals and is the only numeric field here whose third
                        ' argument is neither 0 nor 2. FromString passes the same 4 to
                        ' QDBISignedNumToVar, so the two have to be changed together.
                        .Fte = QSSHPNET.VarToQDBISignedNum(Fte, 3, 4)
                        If WorkWeek IsNot Nothing Then .WorkWeek = QSSHPNET.VBStrToHPStr(WorkWeek.PadRight(2), 2) Else .WorkWeek = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        ' The six workload and unit fields from HoursPerDay to InserviceUnits
                        ' share the arguments 5 and 2 and the signed converter. FromString reads
                        ' each of them with a scale of 2.
                        .HoursPerDay = QSSHPNET.VarToQDBISignedNum(HoursPerDay, 5, 2)
                        .DaysPerWeek = QSSHPNET.VarToQDBISignedNum(DaysPerWeek, 5, 2)
                        .MonthsPerYear = QSSHPNET.VarToQDBISignedNum(MonthsPerYear, 5, 2)
                        .DaysPerYear = QSSHPNET.VarToQDBISignedNum(DaysPerYear, 5, 2)
                        .CollegeUnits = QSSHPNET.VarToQDBISignedNum(CollegeUnits, 5, 2)
                        .InserviceUnits = QSSHPNET.VarToQDBISignedNum(InserviceUnits, 5, 2)
                        ' Seniority years use the unsigned converter at two places with zero
                        ' decimals, in this branch and in the sHPInt branch alike.
                        .SeniorityInState = QSSHPNET.VarToHPUnsignedNum(SeniorityInState, 2, 0)
                        .SeniorityOutState = QSSHPNET.VarToHPUnsignedNum(SeniorityOutState, 2, 0)
                        If ExpDistrict IsNot Nothing Then .ExpDistrict = QSSHPNET.VBStrToHPStr(ExpDistrict.PadRight(2), 2) Else .ExpDistrict = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If SeniorityClass IsNot Nothing Then .SeniorityClass = QSSHPNET.VBStrToHPStr(SeniorityClass.PadRight(2), 2) Else .SeniorityClass = QSSHPNET.VBStrToHPStr(Space(2), 2)

                        ' SeniorityNo is four unsigned places here. The sHPInt branch sends the
                        ' same 4, 0 to VarToCOMP.
                        .SeniorityNo = QSSHPNET.VarToHPUnsignedNum(SeniorityNo, 4, 0)

                        If LeaveGroup IsNot Nothing Then .LeaveGroup = QSSHPNET.VBStrToHPStr(LeaveGroup.PadRight(2), 2) Else .LeaveGroup = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        ' LeaveStart and LeaveEnd are numeric with eight places and zero, not
                        ' dates, so they do not pass through the date converters that HireDate and
                        ' the others use.
                        .LeaveStart = QSSHPNET.VarToHPUnsignedNum(LeaveStart, 8, 0)
                        ' LeaveEnd takes the same eight places as LeaveStart, so a start and an
                        ' end given in the same numeric form occupy slots of equal size.
                        .LeaveEnd = QSSHPNET.VarToHPUnsignedNum(LeaveEnd, 8, 0)
                        If LeaveFlag IsNot Nothing Then .LeaveFlag = QSSHPNET.VBStrToHPStr(LeaveFlag.PadRight(1), 1) Else .LeaveFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        ' Rfu1 is one character of text and is written like any other flag. Its
                        ' value is not checked.
                        If Rfu1 IsNot Nothing Then .Rfu1 = QSSHPNET.VBStrToHPStr(Rfu1.PadRight(1), 1) Else .Rfu1 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        If HispanicLatino IsNot Nothing Then .HispanicLatino = QSSHPNET.VBStrToHPStr(HispanicLatino.PadRight(1), 1) Else .HispanicLatino = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        ' RaceEthnic is a single two-character text field, separate from the five
                        ' three-character Race entries that follow.
                        If RaceEthnic IsNot Nothing Then .RaceEthnic = QSSHPNET.VBStrToHPStr(RaceEthnic.PadRight(2), 2) Else .RaceEthnic = QSSHPNET.VBStrToHPStr(Space(2), 2)

                        ' Race must hold at least five elements, indexed 0 to 4, for Race_1 to
                        ' Race_5. A shorter array or a Race of Nothing raises an exception here,
                        ' which the Catch below reports and rethrows. A single element that is
                        ' Nothing becomes three spaces, like the other text fields.
                        If Race(0) IsNot Nothing Then .Race_1 = QSSHPNET.VBStrToHPStr(Race(0).PadRight(3), 3) Else .Race_1 = QSSHPNET.VBStrToHPStr(Space(3), 3)
                        If Race(1) IsNot Nothing Then .Race_2 = QSSHPNET.VBStrToHPStr(Race(1).PadRight(3), 3) Else .Race_2 = QSSHPNET.VBStrToHPStr(Space(3), 3)
                        If Race(2) IsNot Nothing Then .Race_3 = QSSHPNET.VBStrToHPStr(Race(2).PadRight(3), 3) Else .Race_3 = QSSHPNET.VBStrToHPStr(Space(3), 3)
                        If Race(3) IsNot Nothing Then .Race_4 = QSSHPNET.VBStrToHPStr(Race(3).PadRight(3), 3) Else .Race_4 = QSSHPNET.VBStrToHPStr(Space(3), 3)
                        If Race(4) IsNot Nothing Then .Race_5 = QSSHPNET.VBStrToHPStr(Race(4).PadRight(3), 3) Else .Race_5 = QSSHPNET.VBStrToHPStr(Space(3), 3)

                        ' MiscDate uses the same date converter as the earlier dates, but it is
                        ' written after the Race entries rather than with them.
                        .MiscDate = QSSHPNET.VBDateToHPUnsignedNum(MiscDate)
                        ' PrefName uses the same twelve-character width as FirstName, so a value
                        ' that fits one fits the other.
                        If PrefName IsNot Nothing Then .PrefName = QSSHPNET.VBStrToHPStr(PrefName.PadRight(12), 12) Else .PrefName = QSSHPNET.VBStrToHPStr(Space(12), 12)
                        If FingerprintFlag IsNot Nothing Then .FingerprintFlag = QSSHPNET.VBStrToHPStr(FingerprintFlag.PadRight(1), 1) Else .FingerprintFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        ' SeidFlag and Seid are written next to each other, as one character and
                        ' ten characters of text.
                        If SeidFlag IsNot Nothing Then .SeidFlag = QSSHPNET.VBStrToHPStr(SeidFlag.PadRight(1), 1) Else .SeidFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        If Seid IsNot Nothing Then .Seid = QSSHPNET.VBStrToHPStr(Seid.PadRight(10), 10) Else .Seid = QSSHPNET.VBStrToHPStr(Space(10), 10)

                        ' Rfu4 is four characters of text, copied like the other text fields with
                        ' no check of its content.
                        If Rfu4 IsNot Nothing Then .Rfu4 = QSSHPNET.VBStrToHPStr(Rfu4.PadRight(4), 4) Else .Rfu4 = QSSHPNET.VBStrToHPStr(Space(4), 4)

                        ' TermDate uses the same date converter as HireDate. FromString reads it
                        ' back with HPUnsignedNumToVBDate.
                        .TermDate = QSSHPNET.VBDateToHPUnsignedNum(TermDate)
                        If TrNo IsNot Nothing Then .TrNo = QSSHPNET.VBStrToHPStr(TrNo.PadRight(2), 2) Else .TrNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If EligibleForRehire IsNot Nothing Then .EligibleForRehire = QSSHPNET.VBStrToHPStr(EligibleForRehire.PadRight(1), 1) Else .EligibleForRehire = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        If OkToPay IsNot Nothing Then .OkToPay = QSSHPNET.VBStrToHPStr(OkToPay.PadRight(1), 1) Else .OkToPay = QSSHPNET.VBStrToHPStr(Space(1), 1)

                        ' Soundex is taken as eight characters of text exactly as it is held on
                        ' this structure. It is not computed from LastName here.
                        If Soundex IsNot Nothing Then .Soundex = QSSHPNET.VBStrToHPStr(Soundex.PadRight(8), 8) Else .Soundex = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        ' EmpNo is six unsigned places and uses the same converter in both
                        ' branches.
                        .EmpNo = QSSHPNET.VarToHPUnsignedNum(EmpNo, 6, 0)

                        ' ApplSsn is nine places with no ApplSsn0 before it, matching how Ssn is
                        ' written in this branch.
                        .ApplSsn = QSSHPNET.VarToHPUnsignedNum(ApplSsn, 9, 0)

                        If AuditId IsNot Nothing Then .AuditId = QSSHPNET.VBStrToHPStr(AuditId.PadRight(8), 8) Else .AuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        ' AuditDate goes through the date converter, while AuditTime is a plain
                        ' eight-place unsigned number, not a date.
                        .AuditDate = QSSHPNET.VBDateToHPUnsignedNum(AuditDate)
                        .AuditTime = QSSHPNET.VarToHPUnsignedNum(AuditTime, 8, 0)

                        ' PrefLastName is written only in the QDBI layout; the other branch never
                        ' reads it.
                        If PrefLastName IsNot Nothing Then .PrefLastName = QSSHPNET.VBStrToHPStr(PrefLastName.PadRight(20), 20) Else .PrefLastName = QSSHPNET.VBStrToHPStr(Space(20), 20)

                    End With

                    ' The text comes from the layout structure's own AsString. No length check is
                    ' made here, so the record's width depends only on that structure and the
                    ' converters.
                    Return sQDBIInt.AsString

                Catch e As Exception
                    ' MsgBox opens a modal dialog, so the exception is not rethrown until someone
                    ' dismisses it. Every failure in this branch is both shown and thrown, so
                    ' callers should not show it again.
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>PER_PAY.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    ' The new ApplicationException carries the original message and stack trace
                    ' only as text. The caught exception is not attached as InnerException, so
                    ' callers can catch only ApplicationException and cannot test for the original
                    ' exception type.
                    Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>PER_PAY.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try

            Else
                ' This Try mirrors the QDBI one. It wraps every assignment into sHPInt and the
                ' final call on sHPInt.AsString, and the Catch below handles any exception raised
                ' along the way.
                Try
                    ' This is the default layout for any format name other than QDBI. It adds
                    ' Ssn0, DiNo, DiEmp and ApplSsn0. It writes DiSsn two wide and AuditId four
                    ' wide, and it has no PrefLastName.
                    With sHPInt
                        If DiSsn IsNot Nothing Then
                            ' DiSsn is two wide in this layout, against three in the QDBI layout,
                            ' and it is a plain padded string.
                            .DiSsn = QSSHPNET.VBStrToHPStr(DiSsn.PadRight(2), 2)
                        Else
                            .DiSsn = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If

                        ' Ssn0 is a separate one-place field written ahead of the nine-place Ssn.
                        ' It exists only in this layout; ApplSsn0 below follows the same scheme.
                        .Ssn0 = QSSHPNET.VarToHPUnsignedNum(Ssn0, 1, 0)
                        ' Ssn keeps its nine places and zero decimals here too; only the extra
                        ' Ssn0 before it differs between the layouts.
                        .Ssn = QSSHPNET.VarToHPUnsignedNum(Ssn, 9, 0)

                        ' DiNo is two-character text that appears only in this layout. FromString
                        ' fills it only in its sHPInt branch.
                        If DiNo IsNot Nothing Then .DiNo = QSSHPNET.VBStrToHPStr(DiNo.PadRight(2), 2) Else .DiNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        ' From Appel through EmpType, the text and phone fields repeat the QDBI
                        ' branch with the same widths and converters, so a width change in one
                        ' list needs the same change in the other.
                        If Appel IsNot Nothing Then .Appel = QSSHPNET.VBStrToHPStr(Appel.PadRight(4), 4) Else .Appel = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        If LastName IsNot Nothing Then .LastName = QSSHPNET.VBStrToHPStr(LastName.PadRight(20), 20) Else .LastName = QSSHPNET.VBStrToHPStr(Space(20), 20)
                        If FirstName IsNot Nothing Then .FirstName = QSSHPNET.VBStrToHPStr(FirstName.PadRight(12), 12) Else .FirstName = QSSHPNET.VBStrToHPStr(Space(12), 12)
                        If MidInit IsNot Nothing Then .MidInit = QSSHPNET.VBStrToHPStr(MidInit.PadRight(2), 2) Else .MidInit = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Street IsNot Nothing Then .Street = QSSHPNET.VBStrToHPStr(Street.PadRight(30), 30) Else .Street = QSSHPNET.VBStrToHPStr(Space(30), 30)
                        If City IsNot Nothing Then .City = QSSHPNET.VBStrToHPStr(City.PadRight(18), 18) Else .City = QSSHPNET.VBStrToHPStr(Space(18), 18)
                        If State IsNot Nothing Then .State = QSSHPNET.VBStrToHPStr(State.PadRight(2), 2) Else .State = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If ZipCode IsNot Nothing Then .ZipCode = QSSHPNET.VBStrToHPStr(ZipCode.PadRight(10), 10) Else .ZipCode = QSSHPNET.VBStrToHPStr(Space(10), 10)
                        If ZipRfu IsNot Nothing Then .ZipRfu = QSSHPNET.VBStrToHPStr(ZipRfu.PadRight(6), 6) Else .ZipRfu = QSSHPNET.VBStrToHPStr(Space(6), 6)

                        .AreaCode = QSSHPNET.VarToHPUnsignedNum(AreaCode, 3, 0)
                        .PhoneNo = QSSHPNET.VarToHPUnsignedNum(PhoneNo, 7, 0)
                        If RestrictAddr IsNot Nothing Then .RestrictAddr = QSSHPNET.VBStrToHPStr(RestrictAddr.PadRight(1), 1) Else .RestrictAddr = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        If RestrictPhone IsNot Nothing Then .RestrictPhone = QSSHPNET.VBStrToHPStr(RestrictPhone.PadRight(1), 1) Else .RestrictPhone = QSSHPNET.VBStrToHPStr(Space(1), 1)

                        .WorkAreaCode = QSSHPNET.VarToHPUnsignedNum(WorkAreaCode, 3, 0)
                        .WorkPhoneNo = QSSHPNET.VarToHPUnsignedNum(WorkPhoneNo, 7, 0)
                        If WorkPhoneExt IsNot Nothing Then .WorkPhoneExt = QSSHPNET.VBStrToHPStr(WorkPhoneExt.PadRight(10), 10) Else .WorkPhoneExt = QSSHPNET.VBStrToHPStr(Space(10), 10)
                        If InetEmailWork IsNot Nothing Then .InetEmailWork = QSSHPNET.VBStrToHPStr(InetEmailWork.PadRight(60), 60) Else .InetEmailWork = QSSHPNET.VBStrToHPStr(Space(60), 60)
                        If InetEmailHome IsNot Nothing Then .InetEmailHome = QSSHPNET.VBStrToHPStr(InetEmailHome.PadRight(60), 60) Else .InetEmailHome = QSSHPNET.VBStrToHPStr(Space(60), 60)
                        If InetPin IsNot Nothing Then .InetPin = QSSHPNET.VBStrToHPStr(InetPin.PadRight(8), 8) Else .InetPin = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        If InetFlags IsNot Nothing Then .InetFlags = QSSHPNET.VBStrToHPStr(InetFlags.PadRight(6), 6) Else .InetFlags = QSSHPNET.VBStrToHPStr(Space(6), 6)
                        If Sex IsNot Nothing Then .Sex = QSSHPNET.VBStrToHPStr(Sex.PadRight(1), 1) Else .Sex = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        If Bilingual IsNot Nothing Then .Bilingual = QSSHPNET.VBStrToHPStr(Bilingual.PadRight(1), 1) Else .Bilingual = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        If Fringe IsNot Nothing Then .Fringe = QSSHPNET.VBStrToHPStr(Fringe.PadRight(1), 1) Else .Fringe = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        If Handicapped IsNot Nothing Then .Handicapped = QSSHPNET.VBStrToHPStr(Handicapped.PadRight(1), 1) Else .Handicapped = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        If Veteran IsNot Nothing Then .Veteran = QSSHPNET.VBStrToHPStr(Veteran.PadRight(1), 1) Else .Veteran = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        If LoyaltyOath IsNot Nothing Then .LoyaltyOath = QSSHPNET.VBStrToHPStr(LoyaltyOath.PadRight(1), 1) Else .LoyaltyOath = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        If CsisStatus IsNot Nothing Then .CsisStatus = QSSHPNET.VBStrToHPStr(CsisStatus.PadRight(1), 1) Else .CsisStatus = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        If Group IsNot Nothing Then .Group = QSSHPNET.VBStrToHPStr(Group.PadRight(1), 1) Else .Group = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        If PhoneType IsNot Nothing Then .PhoneType = QSSHPNET.VBStrToHPStr(PhoneType.PadRight(1), 1) Else .PhoneType = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        If WorkPhoneType IsNot Nothing Then .WorkPhoneType = QSSHPNET.VBStrToHPStr(WorkPhoneType.PadRight(1), 1) Else .WorkPhoneType = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        If I9BStat IsNot Nothing Then .I9BStat = QSSHPNET.VBStrToHPStr(I9BStat.PadRight(1), 1) Else .I9BStat = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        If I9CStat IsNot Nothing Then .I9CStat = QSSHPNET.VBStrToHPStr(I9CStat.PadRight(1), 1) Else .I9CStat = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        If NoDependents IsNot Nothing Then .NoDependents = QSSHPNET.VBStrToHPStr(NoDependents.PadRight(2), 2) Else .NoDependents = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Ethnic IsNot Nothing Then .Ethnic = QSSHPNET.VBStrToHPStr(Ethnic.PadRight(2), 2) Else .Ethnic = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If EmpType IsNot Nothing Then .EmpType = QSSHPNET.VBStrToHPStr(EmpType.PadRight(2), 2) Else .EmpType = QSSHPNET.VBStrToHPStr(Space(2), 2)

                        ' In this layout, work locations, job numbers, seniority number, leave
                        ' range and audit time go through VarToCOMP. Ssn, phone parts, seniority
                        ' years and EmpNo still go through VarToHPUnsignedNum, the same as in the
                        ' QDBI branch.
                        .WorkLoc1 = QSSHPNET.VarToCOMP(WorkLoc1, 4, 0)
                        ' WorkLoc2 matches WorkLoc1: four places and zero decimals, written with
                        ' VarToCOMP in this layout.
                        .WorkLoc2 = QSSHPNET.VarToCOMP(WorkLoc2, 4, 0)
                        If RcNo IsNot Nothing Then .RcNo = QSSHPNET.VBStrToHPStr(RcNo.PadRight(2), 2) Else .RcNo = QSSHPNET.VBStrToHPStr(Space(2), 2)

                        ' Dates in this layout go through VBDateToCOMP instead of the QDBI
                        ' branch's VBDateToHPUnsignedNum. The same eleven date fields are written,
                        ' counting MiscDate, TermDate and AuditDate further down.
                        .BirthDate = QSSHPNET.VBDateToCOMP(BirthDate)
                        .HireDate = QSSHPNET.VBDateToCOMP(HireDate)
                        .RehireDate = QSSHPNET.VBDateToCOMP(RehireDate)
                        .AnnBaseDate = QSSHPNET.VBDateToCOMP(AnnBaseDate)
                        .LongBaseDate = QSSHPNET.VBDateToCOMP(LongBaseDate)
                        .EvalDueDate = QSSHPNET.VBDateToCOMP(EvalDueDate)
                        .OrigHireDate = QSSHPNET.VBDateToCOMP(OrigHireDate)
                        .FingerprintDate = QSSHPNET.VBDateToCOMP(FingerprintDate)
                        .SenDate = QSSHPNET.VBDateToCOMP(SenDate)
                        .PrevSenDate = QSSHPNET.VBDateToCOMP(PrevSenDate)

                        ' JbNo and JcNo keep their widths of four and six but switch to VarToCOMP.
                        ' FromString reads them back with COMPToVar.
                        .JbNo = QSSHPNET.VarToCOMP(JbNo, 4, 0)
                        .JcNo = QSSHPNET.VarToCOMP(JcNo, 6, 0)
                        If BuNo IsNot Nothing Then .BuNo = QSSHPNET.VBStrToHPStr(BuNo.PadRight(2), 2) Else .BuNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        ' Fractional and amount fields go through VarToCOMP3 here, taking the
                        ' place of VarToQDBISignedNum in the QDBI branch with the same argument
                        ' pairs.
                        .ContractAmount = QSSHPNET.VarToCOMP3(ContractAmount, 9, 2)
                        If SalarySched IsNot Nothing Then .SalarySched = QSSHPNET.VBStrToHPStr(SalarySched.PadRight(2), 2) Else .SalarySched = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If RangeOrClass IsNot Nothing Then .RangeOrClass = QSSHPNET.VBStrToHPStr(RangeOrClass.PadRight(4), 4) Else .RangeOrClass = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        If [Step] IsNot Nothing Then .Step = QSSHPNET.VBStrToHPStr([Step].PadRight(2), 2) Else .Step = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        ' Fte keeps its 3, 4 pair under VarToCOMP3. FromString's COMP3ToVar takes
                        ' both numbers, 3 and 4, not just the scale.
                        .Fte = QSSHPNET.VarToCOMP3(Fte, 3, 4)
                        If WorkWeek IsNot Nothing Then .WorkWeek = QSSHPNET.VBStrToHPStr(WorkWeek.PadRight(2), 2) Else .WorkWeek = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        ' These six fields keep the 5, 2 pair, and their readers in FromString
                        ' also pass 5 and 2.
                        .HoursPerDay = QSSHPNET.VarToCOMP3(HoursPerDay, 5, 2)
                        .DaysPerWeek = QSSHPNET.VarToCOMP3(DaysPerWeek, 5, 2)
                        .MonthsPerYear = QSSHPNET.VarToCOMP3(MonthsPerYear, 5, 2)
                        .DaysPerYear = QSSHPNET.VarToCOMP3(DaysPerYear, 5, 2)
                        .CollegeUnits = QSSHPNET.VarToCOMP3(CollegeUnits, 5, 2)
                        .InserviceUnits = QSSHPNET.VarToCOMP3(InserviceUnits, 5, 2)
                        ' Unlike the numeric fields on either side of them in this layout, the
                        ' seniority years stay on VarToHPUnsignedNum with 2, 0.
                        .SeniorityInState = QSSHPNET.VarToHPUnsignedNum(SeniorityInState, 2, 0)
                        .SeniorityOutState = QSSHPNET.VarToHPUnsignedNum(SeniorityOutState, 2, 0)
                        If ExpDistrict IsNot Nothing Then .ExpDistrict = QSSHPNET.VBStrToHPStr(ExpDistrict.PadRight(2), 2) Else .ExpDistrict = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If SeniorityClass IsNot Nothing Then .SeniorityClass = QSSHPNET.VBStrToHPStr(SeniorityClass.PadRight(2), 2) Else .SeniorityClass = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        ' SeniorityNo switches to VarToCOMP with 4, 0 here, while the seniority
                        ' years just above do not.
                        .SeniorityNo = QSSHPNET.VarToCOMP(SeniorityNo, 4, 0)
                        If LeaveGroup IsNot Nothing Then .LeaveGroup = QSSHPNET.VBStrToHPStr(LeaveGroup.PadRight(2), 2) Else .LeaveGroup = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        ' LeaveStart and LeaveEnd go through VarToCOMP with eight places. In this
                        ' layout too they are numbers rather than dates.
                        .LeaveStart = QSSHPNET.VarToCOMP(LeaveStart, 8, 0)
                        .LeaveEnd = QSSHPNET.VarToCOMP(LeaveEnd, 8, 0)
                        If LeaveFlag IsNot Nothing Then .LeaveFlag = QSSHPNET.VBStrToHPStr(LeaveFlag.PadRight(1), 1) Else .LeaveFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        If Rfu1 IsNot Nothing Then .Rfu1 = QSSHPNET.VBStrToHPStr(Rfu1.PadRight(1), 1) Else .Rfu1 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        If HispanicLatino IsNot Nothing Then .HispanicLatino = QSSHPNET.VBStrToHPStr(HispanicLatino.PadRight(1), 1) Else .HispanicLatino = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        If RaceEthnic IsNot Nothing Then .RaceEthnic = QSSHPNET.VBStrToHPStr(RaceEthnic.PadRight(2), 2) Else .RaceEthnic = QSSHPNET.VBStrToHPStr(Space(2), 2)

                        ' Race is indexed 0 to 4 here just as in the QDBI branch, so the same
                        ' five-element requirement applies.
                        If Race(0) IsNot Nothing Then .Race_1 = QSSHPNET.VBStrToHPStr(Race(0).PadRight(3), 3) Else .Race_1 = QSSHPNET.VBStrToHPStr(Space(3), 3)
                        If Race(1) IsNot Nothing Then .Race_2 = QSSHPNET.VBStrToHPStr(Race(1).PadRight(3), 3) Else .Race_2 = QSSHPNET.VBStrToHPStr(Space(3), 3)
                        If Race(2) IsNot Nothing Then .Race_3 = QSSHPNET.VBStrToHPStr(Race(2).PadRight(3), 3) Else .Race_3 = QSSHPNET.VBStrToHPStr(Space(3), 3)
                        If Race(3) IsNot Nothing Then .Race_4 = QSSHPNET.VBStrToHPStr(Race(3).PadRight(3), 3) Else .Race_4 = QSSHPNET.VBStrToHPStr(Space(3), 3)
                        If Race(4) IsNot Nothing Then .Race_5 = QSSHPNET.VBStrToHPStr(Race(4).PadRight(3), 3) Else .Race_5 = QSSHPNET.VBStrToHPStr(Space(3), 3)

                        ' MiscDate is converted with VBDateToCOMP, like the other dates in this
                        ' layout.
                        .MiscDate = QSSHPNET.VBDateToCOMP(MiscDate)
                        If PrefName IsNot Nothing Then .PrefName = QSSHPNET.VBStrToHPStr(PrefName.PadRight(12), 12) Else .PrefName = QSSHPNET.VBStrToHPStr(Space(12), 12)
                        If FingerprintFlag IsNot Nothing Then .FingerprintFlag = QSSHPNET.VBStrToHPStr(FingerprintFlag.PadRight(1), 1) Else .FingerprintFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        If SeidFlag IsNot Nothing Then .SeidFlag = QSSHPNET.VBStrToHPStr(SeidFlag.PadRight(1), 1) Else .SeidFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        If Seid IsNot Nothing Then .Seid = QSSHPNET.VBStrToHPStr(Seid.PadRight(10), 10) Else .Seid = QSSHPNET.VBStrToHPStr(Space(10), 10)
                        If Rfu4 IsNot Nothing Then .Rfu4 = QSSHPNET.VBStrToHPStr(Rfu4.PadRight(4), 4) Else .Rfu4 = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        ' TermDate uses VBDateToCOMP, and FromString reads it back with
                        ' COMPToVBDate.
                        .TermDate = QSSHPNET.VBDateToCOMP(TermDate)
                        If TrNo IsNot Nothing Then .TrNo = QSSHPNET.VBStrToHPStr(TrNo.PadRight(2), 2) Else .TrNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If EligibleForRehire IsNot Nothing Then .EligibleForRehire = QSSHPNET.VBStrToHPStr(EligibleForRehire.PadRight(1), 1) Else .EligibleForRehire = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        If OkToPay IsNot Nothing Then .OkToPay = QSSHPNET.VBStrToHPStr(OkToPay.PadRight(1), 1) Else .OkToPay = QSSHPNET.VBStrToHPStr(Space(1), 1)

                        If Soundex IsNot Nothing Then .Soundex = QSSHPNET.VBStrToHPStr(Soundex.PadRight(8), 8) Else .Soundex = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        ' DiEmp is written only in this layout and sits just before EmpNo.
                        If DiEmp IsNot Nothing Then .DiEmp = QSSHPNET.VBStrToHPStr(DiEmp.PadRight(2), 2) Else .DiEmp = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        ' EmpNo stays on VarToHPUnsignedNum with 6, 0 in this layout, the same as
                        ' in the QDBI branch.
                        .EmpNo = QSSHPNET.VarToHPUnsignedNum(EmpNo, 6, 0)
                        .ApplSsn0 = QSSHPNET.VarToHPUnsignedNum(ApplSsn0, 1, 0)
                        ' ApplSsn follows its one-place ApplSsn0 just as Ssn follows Ssn0 at the
                        ' top of this branch.
                        .ApplSsn = QSSHPNET.VarToHPUnsignedNum(ApplSsn, 9, 0)
                        ' AuditId is padded to 4 here but to 8 in the QDBI branch. The same value
                        ' can therefore reach the two converters with different widths.
                        If AuditId IsNot Nothing Then .AuditId = QSSHPNET.VBStrToHPStr(AuditId.PadRight(4), 4) Else .AuditId = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        ' AuditDate uses VBDateToCOMP and AuditTime uses VarToCOMP with eight
                        ' places, so both audit stamps change converter together between the
                        ' layouts.
                        .AuditDate = QSSHPNET.VBDateToCOMP(AuditDate)
                        .AuditTime = QSSHPNET.VarToCOMP(AuditTime, 8, 0)
                    End With

                    ' As in the QDBI branch, the returned text is whatever sHPInt.AsString
                    ' produces from the fields just set.
                    Return sHPInt.AsString
                Catch e As Exception
                    ' The dialog text and the thrown message are built from the same pieces, so
                    ' what the dialog shows matches the exception's Message.
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>PER_PAY.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    ' This reports and rethrows the same way as the QDBI branch, so callers see
                    ' one exception type whichever layout failed.
                    Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>PER_PAY.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End If


        End Function

        ''' <summary>
        ''' Reads one fixed-width record in the layout named by DataFormatString into a new
        ''' PER_PAY, the reverse of AsString field by field; this instance is left unchanged.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As PER_PAY
            ' One Try covers building the result, parsing str and every field conversion.
            ' Whichever step throws, the Catch at the end shows the error and throws an
            ' ApplicationException.
            Try
                ' result starts from the PER_PAY constructor given Nothing. Fields that the chosen
                ' branch never assigns keep whatever that constructor sets: the QDBI branch leaves
                ' Ssn0, DiNo, DiEmp and ApplSsn0 alone, and the other branch leaves PrefLastName
                ' alone.
                Dim result As New PER_PAY(Nothing)
                ' The layout is chosen by the same trimmed, upper-cased compare as in AsString, so
                ' a record has to be read with the format name it was written with. Any name other
                ' than QDBI parses str as the sHPInt layout.
                If Trim(UCase(DataFormatString)) = "QDBI" Then
                    ' The layout structure's own FromString splits str into its fields. The parsed
                    ' layout is stored back into this structure's sQDBIInt member, so that member
                    ' holds the last record read until AsString or FromString next writes it.
                    sQDBIInt = sQDBIInt.FromString(str)
                    ' DiSsn is the one field read back in two steps. HPStrToVBStr turns the layout
                    ' field into a string, then DeflateString is applied with 2 and fill "0";
                    ' AsString wrote the same field through InflateString with 3 and "0".
                    result.DiSsn = QSSHPNET.DeflateString(QSSHPNET.HPStrToVBStr(sQDBIInt.DiSsn), 2, "0")
                    ' Unsigned numbers are read with HPUnsignedNumToVar and only a decimal count,
                    ' here 0, the same count AsString passed as its third argument. The width used
                    ' when writing is not passed back.
                    result.Ssn = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.Ssn, 0)
                    ' Text fields come back through HPStrToVBStr alone, with no Trim in this
                    ' method. Whether the padding spaces added by AsString survive depends only on
                    ' that converter.
                    result.Appel = QSSHPNET.HPStrToVBStr(sQDBIInt.Appel)
                    result.LastName = QSSHPNET.HPStrToVBStr(sQDBIInt.LastName)
                    result.FirstName = QSSHPNET.HPStrToVBStr(sQDBIInt.FirstName)
                    result.MidInit = QSSHPNET.HPStrToVBStr(sQDBIInt.MidInit)
                    result.Street = QSSHPNET.HPStrToVBStr(sQDBIInt.Street)
                    result.City = QSSHPNET.HPStrToVBStr(sQDBIInt.City)
                    result.State = QSSHPNET.HPStrToVBStr(sQDBIInt.State)
                    result.ZipCode = QSSHPNET.HPStrToVBStr(sQDBIInt.ZipCode)
                    result.ZipRfu = QSSHPNET.HPStrToVBStr(sQDBIInt.ZipRfu)
                    ' AreaCode and PhoneNo are read as two separate numbers, as they were written,
                    ' and are not joined into one phone number here.
                    result.AreaCode = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.AreaCode, 0)
                    result.PhoneNo = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.PhoneNo, 0)
                    result.RestrictAddr = QSSHPNET.HPStrToVBStr(sQDBIInt.RestrictAddr)
                    result.RestrictPhone = QSSHPNET.HPStrToVBStr(sQDBIInt.RestrictPhone)
                    result.WorkAreaCode = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.WorkAreaCode, 0)
                    result.WorkPhoneNo = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.WorkPhoneNo, 0)
                    result.WorkPhoneExt = QSSHPNET.HPStrToVBStr(sQDBIInt.WorkPhoneExt)
                    result.InetEmailWork = QSSHPNET.HPStrToVBStr(sQDBIInt.InetEmailWork)
                    result.InetEmailHome = QSSHPNET.HPStrToVBStr(sQDBIInt.InetEmailHome)
                    result.InetPin = QSSHPNET.HPStrToVBStr(sQDBIInt.InetPin)
                    result.InetFlags = QSSHPNET.HPStrToVBStr(sQDBIInt.InetFlags)
                    result.Sex = QSSHPNET.HPStrToVBStr(sQDBIInt.Sex)
                    result.Bilingual = QSSHPNET.HPStrToVBStr(sQDBIInt.Bilingual)
                    result.Fringe = QSSHPNET.HPStrToVBStr(sQDBIInt.Fringe)
                    result.Handicapped = QSSHPNET.HPStrToVBStr(sQDBIInt.Handicapped)
                    result.Veteran = QSSHPNET.HPStrToVBStr(sQDBIInt.Veteran)
                    result.LoyaltyOath = QSSHPNET.HPStrToVBStr(sQDBIInt.LoyaltyOath)
                    result.CsisStatus = QSSHPNET.HPStrToVBStr(sQDBIInt.CsisStatus)
                    result.Group = QSSHPNET.HPStrToVBStr(sQDBIInt.Group)
                    result.PhoneType = QSSHPNET.HPStrToVBStr(sQDBIInt.PhoneType)
                    result.WorkPhoneType = QSSHPNET.HPStrToVBStr(sQDBIInt.WorkPhoneType)
                    result.I9BStat = QSSHPNET.HPStrToVBStr(sQDBIInt.I9BStat)
                    result.I9CStat = QSSHPNET.HPStrToVBStr(sQDBIInt.I9CStat)
                    result.NoDependents = QSSHPNET.HPStrToVBStr(sQDBIInt.NoDependents)
                    result.Ethnic = QSSHPNET.HPStrToVBStr(sQDBIInt.Ethnic)
                    result.EmpType = QSSHPNET.HPStrToVBStr(sQDBIInt.EmpType)
                    ' Work locations are read with HPUnsignedNumToVar in this layout, the reverse
                    ' of the VarToHPUnsignedNum calls in AsString's QDBI branch.
                    result.WorkLoc1 = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.WorkLoc1, 0)
                    result.WorkLoc2 = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.WorkLoc2, 0)
                    result.RcNo = QSSHPNET.HPStrToVBStr(sQDBIInt.RcNo)
                    ' Dates come back through HPUnsignedNumToVBDate, the reader paired with
                    ' VBDateToHPUnsignedNum. Like the writer, it takes no width or scale.
                    result.BirthDate = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.BirthDate)
                    result.HireDate = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.HireDate)
                    result.RehireDate = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.RehireDate)
                    result.AnnBaseDate = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.AnnBaseDate)
                    result.LongBaseDate = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.LongBaseDate)
                    result.EvalDueDate = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.EvalDueDate)
                    result.OrigHireDate = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.OrigHireDate)
                    result.FingerprintDate = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.FingerprintDate)
                    result.SenDate = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.SenDate)
                    result.PrevSenDate = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.PrevSenDate)
                    result.JbNo = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.JbNo, 0)
                    result.JcNo = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.JcNo, 0)
                    result.BuNo = QSSHPNET.HPStrToVBStr(sQDBIInt.BuNo)
                    ' Signed fields are read with QDBISignedNumToVar and only the scale. Here that
                    ' is 2, matching the third argument that AsString passed together with 9 for
                    ' ContractAmount.
                    result.ContractAmount = QSSHPNET.QDBISignedNumToVar(sQDBIInt.ContractAmount, 2)
                    result.SalarySched = QSSHPNET.HPStrToVBStr(sQDBIInt.SalarySched)
                    result.RangeOrClass = QSSHPNET.HPStrToVBStr(sQDBIInt.RangeOrClass)
                    ' Step is bracketed on result because it is a keyword; the layout's member
                    ' after the dot needs no brackets.
                    result.[Step] = QSSHPNET.HPStrToVBStr(sQDBIInt.Step)
                    ' Fte is read with a scale of 4, the same four decimals AsString used, unlike
                    ' the scale of 2 on the other signed fields.
                    result.Fte = QSSHPNET.QDBISignedNumToVar(sQDBIInt.Fte, 4)
                    result.WorkWeek = QSSHPNET.HPStrToVBStr(sQDBIInt.WorkWeek)
                    result.HoursPerDay = QSSHPNET.QDBISignedNumToVar(sQDBIInt.HoursPerDay, 2)
                    result.DaysPerWeek = QSSHPNET.QDBISignedNumToVar(sQDBIInt.DaysPerWeek, 2)
                    result.MonthsPerYear = QSSHPNET.QDBISignedNumToVar(sQDBIInt.MonthsPerYear, 2)
                    result.DaysPerYear = QSSHPNET.QDBISignedNumToVar(sQDBIInt.DaysPerYear, 2)
                    result.CollegeUnits = QSSHPNET.QDBISignedNumToVar(sQDBIInt.CollegeUnits, 2)
                    result.InserviceUnits = QSSHPNET.QDBISignedNumToVar(sQDBIInt.InserviceUnits, 2)
                    ' Seniority years are unsigned and read with zero decimals, as in the other
                    ' branch of this method.
                    result.SeniorityInState = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.SeniorityInState, 0)
                    result.SeniorityOutState = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.SeniorityOutState, 0)
                    result.ExpDistrict = QSSHPNET.HPStrToVBStr(sQDBIInt.ExpDistrict)
                    result.SeniorityClass = QSSHPNET.HPStrToVBStr(sQDBIInt.SeniorityClass)
                    result.SeniorityNo = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.SeniorityNo, 0)
                    result.LeaveGroup = QSSHPNET.HPStrToVBStr(sQDBIInt.LeaveGroup)
                    ' LeaveStart and LeaveEnd are read as plain numbers, not with the date reader,
                    ' matching how AsString wrote them.
                    result.LeaveStart = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.LeaveStart, 0)
                    result.LeaveEnd = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.LeaveEnd, 0)
                    result.LeaveFlag = QSSHPNET.HPStrToVBStr(sQDBIInt.LeaveFlag)
                    result.Rfu1 = QSSHPNET.HPStrToVBStr(sQDBIInt.Rfu1)
                    result.HispanicLatino = QSSHPNET.HPStrToVBStr(sQDBIInt.HispanicLatino)
                    result.RaceEthnic = QSSHPNET.HPStrToVBStr(sQDBIInt.RaceEthnic)
                    ' These writes index result.Race from 0 to 4, so the array that the
                    ' constructor leaves in result must have at least five elements. Otherwise the
                    ' index raises an exception that the Catch reports.
                    result.Race(0) = QSSHPNET.HPStrToVBStr(sQDBIInt.Race_1)
                    result.Race(1) = QSSHPNET.HPStrToVBStr(sQDBIInt.Race_2)
                    result.Race(2) = QSSHPNET.HPStrToVBStr(sQDBIInt.Race_3)
                    result.Race(3) = QSSHPNET.HPStrToVBStr(sQDBIInt.Race_4)
                    result.Race(4) = QSSHPNET.HPStrToVBStr(sQDBIInt.Race_5)
                    ' MiscDate, TermDate and AuditDate are read after the Race entries, each with
                    ' the same date reader as BirthDate.
                    result.MiscDate = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.MiscDate)
                    result.PrefName = QSSHPNET.HPStrToVBStr(sQDBIInt.PrefName)
                    result.FingerprintFlag = QSSHPNET.HPStrToVBStr(sQDBIInt.FingerprintFlag)
                    result.SeidFlag = QSSHPNET.HPStrToVBStr(sQDBIInt.SeidFlag)
                    result.Seid = QSSHPNET.HPStrToVBStr(sQDBIInt.Seid)
                    result.Rfu4 = QSSHPNET.HPStrToVBStr(sQDBIInt.Rfu4)
                    result.TermDate = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.TermDate)
                    result.TrNo = QSSHPNET.HPStrToVBStr(sQDBIInt.TrNo)
                    result.EligibleForRehire = QSSHPNET.HPStrToVBStr(sQDBIInt.EligibleForRehire)
                    result.OkToPay = QSSHPNET.HPStrToVBStr(sQDBIInt.OkToPay)
                    result.Soundex = QSSHPNET.HPStrToVBStr(sQDBIInt.Soundex)
                    ' EmpNo and ApplSsn are read with zero decimals. In this layout there is no
                    ' ApplSsn0 to read before ApplSsn.
                    result.EmpNo = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.EmpNo, 0)
                    result.ApplSsn = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.ApplSsn, 0)
                    ' AuditId comes back from the eight-character field that AsString writes in
                    ' this layout, while the sHPInt branch reads a four-character field.
                    result.AuditId = QSSHPNET.HPStrToVBStr(sQDBIInt.AuditId)
                    result.AuditDate = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.AuditDate)
                    result.AuditTime = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.AuditTime, 0)
                    ' PrefLastName is read only in this branch, the one layout that carries it.
                    result.PrefLastName = QSSHPNET.HPStrToVBStr(sQDBIInt.PrefLastName)
                Else
                    ' The sHPInt layout parses str the same way. The result is stored back into
                    ' this structure's sHPInt member, leaving sQDBIInt as it was.
                    sHPInt = sHPInt.FromString(str)
                    ' In this layout DiSsn is plain two-character text, read without
                    ' DeflateString, just as AsString wrote it without InflateString.
                    result.DiSsn = QSSHPNET.HPStrToVBStr(sHPInt.DiSsn)
                    ' Ssn0 is read as its own one-place number before Ssn. FromString's QDBI
                    ' branch never sets it.
                    result.Ssn0 = QSSHPNET.HPUnsignedNumToVar(sHPInt.Ssn0, 0)
                    result.Ssn = QSSHPNET.HPUnsignedNumToVar(sHPInt.Ssn, 0)
                    ' DiNo exists only in this layout and is read as text.
                    result.DiNo = QSSHPNET.HPStrToVBStr(sHPInt.DiNo)
                    result.Appel = QSSHPNET.HPStrToVBStr(sHPInt.Appel)
                    result.LastName = QSSHPNET.HPStrToVBStr(sHPInt.LastName)
                    result.FirstName = QSSHPNET.HPStrToVBStr(sHPInt.FirstName)
                    result.MidInit = QSSHPNET.HPStrToVBStr(sHPInt.MidInit)
                    result.Street = QSSHPNET.HPStrToVBStr(sHPInt.Street)
                    result.City = QSSHPNET.HPStrToVBStr(sHPInt.City)
                    result.State = QSSHPNET.HPStrToVBStr(sHPInt.State)
                    result.ZipCode = QSSHPNET.HPStrToVBStr(sHPInt.ZipCode)
                    result.ZipRfu = QSSHPNET.HPStrToVBStr(sHPInt.ZipRfu)
                    result.AreaCode = QSSHPNET.HPUnsignedNumToVar(sHPInt.AreaCode, 0)
                    result.PhoneNo = QSSHPNET.HPUnsignedNumToVar(sHPInt.PhoneNo, 0)
                    result.RestrictAddr = QSSHPNET.HPStrToVBStr(sHPInt.RestrictAddr)
                    result.RestrictPhone = QSSHPNET.HPStrToVBStr(sHPInt.RestrictPhone)
                    result.WorkAreaCode = QSSHPNET.HPUnsignedNumToVar(sHPInt.WorkAreaCode, 0)
                    result.WorkPhoneNo = QSSHPNET.HPUnsignedNumToVar(sHPInt.WorkPhoneNo, 0)
                    result.WorkPhoneExt = QSSHPNET.HPStrToVBStr(sHPInt.WorkPhoneExt)
                    result.InetEmailWork = QSSHPNET.HPStrToVBStr(sHPInt.InetEmailWork)
                    result.InetEmailHome = QSSHPNET.HPStrToVBStr(sHPInt.InetEmailHome)
                    result.InetPin = QSSHPNET.HPStrToVBStr(sHPInt.InetPin)
                    result.InetFlags = QSSHPNET.HPStrToVBStr(sHPInt.InetFlags)
                    result.Sex = QSSHPNET.HPStrToVBStr(sHPInt.Sex)
                    result.Bilingual = QSSHPNET.HPStrToVBStr(sHPInt.Bilingual)
                    result.Fringe = QSSHPNET.HPStrToVBStr(sHPInt.Fringe)
                    result.Handicapped = QSSHPNET.HPStrToVBStr(sHPInt.Handicapped)
                    result.Veteran = QSSHPNET.HPStrToVBStr(sHPInt.Veteran)
                    result.LoyaltyOath = QSSHPNET.HPStrToVBStr(sHPInt.LoyaltyOath)
                    result.CsisStatus = QSSHPNET.HPStrToVBStr(sHPInt.CsisStatus)
                    result.Group = QSSHPNET.HPStrToVBStr(sHPInt.Group)
                    result.PhoneType = QSSHPNET.HPStrToVBStr(sHPInt.PhoneType)
                    result.WorkPhoneType = QSSHPNET.HPStrToVBStr(sHPInt.WorkPhoneType)
                    result.I9BStat = QSSHPNET.HPStrToVBStr(sHPInt.I9BStat)
                    result.I9CStat = QSSHPNET.HPStrToVBStr(sHPInt.I9CStat)
                    result.NoDependents = QSSHPNET.HPStrToVBStr(sHPInt.NoDependents)
                    result.Ethnic = QSSHPNET.HPStrToVBStr(sHPInt.Ethnic)
                    result.EmpType = QSSHPNET.HPStrToVBStr(sHPInt.EmpType)
                    ' Work locations, job numbers, SeniorityNo, the leave range and AuditTime are
                    ' read with COMPToVar and a scale of 0 in this branch, matching the VarToCOMP
                    ' calls in AsString.
                    result.WorkLoc1 = QSSHPNET.COMPToVar(sHPInt.WorkLoc1, 0)
                    result.WorkLoc2 = QSSHPNET.COMPToVar(sHPInt.WorkLoc2, 0)
                    result.RcNo = QSSHPNET.HPStrToVBStr(sHPInt.RcNo)
                    ' Dates in this layout come back through COMPToVBDate, the reader for
                    ' VBDateToCOMP, again with no width argument.
                    result.BirthDate = QSSHPNET.COMPToVBDate(sHPInt.BirthDate)
                    result.HireDate = QSSHPNET.COMPToVBDate(sHPInt.HireDate)
                    result.RehireDate = QSSHPNET.COMPToVBDate(sHPInt.RehireDate)
                    result.AnnBaseDate = QSSHPNET.COMPToVBDate(sHPInt.AnnBaseDate)
                    result.LongBaseDate = QSSHPNET.COMPToVBDate(sHPInt.LongBaseDate)
                    result.EvalDueDate = QSSHPNET.COMPToVBDate(sHPInt.EvalDueDate)
                    result.OrigHireDate = QSSHPNET.COMPToVBDate(sHPInt.OrigHireDate)
                    result.FingerprintDate = QSSHPNET.COMPToVBDate(sHPInt.FingerprintDate)
                    result.SenDate = QSSHPNET.COMPToVBDate(sHPInt.SenDate)
                    result.PrevSenDate = QSSHPNET.COMPToVBDate(sHPInt.PrevSenDate)
                    result.JbNo = QSSHPNET.COMPToVar(sHPInt.JbNo, 0)
                    result.JcNo = QSSHPNET.COMPToVar(sHPInt.JcNo, 0)
                    result.BuNo = QSSHPNET.HPStrToVBStr(sHPInt.BuNo)
                    ' COMP3ToVar takes both numbers, 9 and 2, exactly the pair AsString gave
                    ' VarToCOMP3, whereas the QDBI reader above takes only the scale.
                    result.ContractAmount = QSSHPNET.COMP3ToVar(sHPInt.ContractAmount, 9, 2)
                    result.SalarySched = QSSHPNET.HPStrToVBStr(sHPInt.SalarySched)
                    result.RangeOrClass = QSSHPNET.HPStrToVBStr(sHPInt.RangeOrClass)
                    result.[Step] = QSSHPNET.HPStrToVBStr(sHPInt.Step)
                    ' Fte is read with 3 and 4, the same pair used when it was written.
                    result.Fte = QSSHPNET.COMP3ToVar(sHPInt.Fte, 3, 4)
                    result.WorkWeek = QSSHPNET.HPStrToVBStr(sHPInt.WorkWeek)
                    result.HoursPerDay = QSSHPNET.COMP3ToVar(sHPInt.HoursPerDay, 5, 2)
                    result.DaysPerWeek = QSSHPNET.COMP3ToVar(sHPInt.DaysPerWeek, 5, 2)
                    result.MonthsPerYear = QSSHPNET.COMP3ToVar(sHPInt.MonthsPerYear, 5, 2)
                    result.DaysPerYear = QSSHPNET.COMP3ToVar(sHPInt.DaysPerYear, 5, 2)
                    result.CollegeUnits = QSSHPNET.COMP3ToVar(sHPInt.CollegeUnits, 5, 2)
                    result.InserviceUnits = QSSHPNET.COMP3ToVar(sHPInt.InserviceUnits, 5, 2)
                    ' Seniority years stay on HPUnsignedNumToVar here, in step with AsString,
                    ' where they are not written as COMP.
                    result.SeniorityInState = QSSHPNET.HPUnsignedNumToVar(sHPInt.SeniorityInState, 0)
                    result.SeniorityOutState = QSSHPNET.HPUnsignedNumToVar(sHPInt.SeniorityOutState, 0)
                    result.ExpDistrict = QSSHPNET.HPStrToVBStr(sHPInt.ExpDistrict)
                    result.SeniorityClass = QSSHPNET.HPStrToVBStr(sHPInt.SeniorityClass)
                    result.SeniorityNo = QSSHPNET.COMPToVar(sHPInt.SeniorityNo, 0)
                    result.LeaveGroup = QSSHPNET.HPStrToVBStr(sHPInt.LeaveGroup)
                    result.LeaveStart = QSSHPNET.COMPToVar(sHPInt.LeaveStart, 0)
                    result.LeaveEnd = QSSHPNET.COMPToVar(sHPInt.LeaveEnd, 0)
                    result.LeaveFlag = QSSHPNET.HPStrToVBStr(sHPInt.LeaveFlag)
                    result.Rfu1 = QSSHPNET.HPStrToVBStr(sHPInt.Rfu1)
                    result.HispanicLatino = QSSHPNET.HPStrToVBStr(sHPInt.HispanicLatino)
                    result.RaceEthnic = QSSHPNET.HPStrToVBStr(sHPInt.RaceEthnic)
                    ' The five Race entries are read back in order into indexes 0 to 4, so the
                    ' same five-element requirement on result.Race applies here.
                    result.Race(0) = QSSHPNET.HPStrToVBStr(sHPInt.Race_1)
                    result.Race(1) = QSSHPNET.HPStrToVBStr(sHPInt.Race_2)
                    result.Race(2) = QSSHPNET.HPStrToVBStr(sHPInt.Race_3)
                    result.Race(3) = QSSHPNET.HPStrToVBStr(sHPInt.Race_4)
                    result.Race(4) = QSSHPNET.HPStrToVBStr(sHPInt.Race_5)
                    result.MiscDate = QSSHPNET.COMPToVBDate(sHPInt.MiscDate)
                    result.PrefName = QSSHPNET.HPStrToVBStr(sHPInt.PrefName)
                    result.FingerprintFlag = QSSHPNET.HPStrToVBStr(sHPInt.FingerprintFlag)
                    result.SeidFlag = QSSHPNET.HPStrToVBStr(sHPInt.SeidFlag)
                    result.Seid = QSSHPNET.HPStrToVBStr(sHPInt.Seid)
                    result.Rfu4 = QSSHPNET.HPStrToVBStr(sHPInt.Rfu4)
                    ' TermDate is read with COMPToVBDate, like the other dates in this layout.
                    result.TermDate = QSSHPNET.COMPToVBDate(sHPInt.TermDate)
                    result.TrNo = QSSHPNET.HPStrToVBStr(sHPInt.TrNo)
                    result.EligibleForRehire = QSSHPNET.HPStrToVBStr(sHPInt.EligibleForRehire)
                    result.OkToPay = QSSHPNET.HPStrToVBStr(sHPInt.OkToPay)
                    result.Soundex = QSSHPNET.HPStrToVBStr(sHPInt.Soundex)
                    ' DiEmp is read only in this branch, matching AsString's sHPInt branch, which
                    ' alone writes it.
                    result.DiEmp = QSSHPNET.HPStrToVBStr(sHPInt.DiEmp)
                    result.EmpNo = QSSHPNET.HPUnsignedNumToVar(sHPInt.EmpNo, 0)
                    ' ApplSsn0 and ApplSsn are read as two numbers, one place then nine, the same
                    ' split as Ssn0 and Ssn.
                    result.ApplSsn0 = QSSHPNET.HPUnsignedNumToVar(sHPInt.ApplSsn0, 0)
                    result.ApplSsn = QSSHPNET.HPUnsignedNumToVar(sHPInt.ApplSsn, 0)
                    ' AuditId is read from the four-character field that this layout stores.
                    result.AuditId = QSSHPNET.HPStrToVBStr(sHPInt.AuditId)
                    result.AuditDate = QSSHPNET.COMPToVBDate(sHPInt.AuditDate)
                    ' AuditTime is read with COMPToVar, while AuditDate above uses COMPToVBDate,
                    ' so the two audit fields take different readers.
                    result.AuditTime = QSSHPNET.COMPToVar(sHPInt.AuditTime, 0)
                End If
                ' PER_PAY is a structure, so result is returned by value and the caller gets its
                ' own copy of the structure with the filled fields.
                Return result
            Catch e As Exception
                ' This handler shows the same kind of modal dialog as AsString but names
                ' FromString in its text, so failures of the two methods can be told apart by
                ' their message.
                MsgBox("Error in public FromString.  Class>PERPAY and structure>PER_PAY.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                ' As in AsString, the original exception reaches the caller only as text inside
                ' the new ApplicationException's message.
                Throw New ApplicationException("Error in public FromString.  Class>PERPAY and structure>PER_PAY.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
            End Try
        End Function
    End Structure

End Class
