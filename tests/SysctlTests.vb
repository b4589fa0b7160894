''' <summary>
''' SYSCTL records (system control) as a caller uses them, and the rules they rest on. HP dates,
''' times and counts are COMP binary, which Mono marshals whole only when every byte is 01-7F:
''' 2000-01-15 is &amp;H01312D73, 2001-03-14 is &amp;H0131554A and the time 17000500 is &amp;H01036834.
''' </summary>
Public Class SysctlTests

    Private Shared ReadOnly Day1 As New Date(2000, 1, 15)
    Private Shared ReadOnly Day2 As New Date(2001, 3, 14)
    Private Const Time1 As Integer = 17000500
    Private Shared ReadOnly Day1Comp As String = Chr(1) & Chr(&H31) & Chr(&H2D) & Chr(&H73)
    Private Shared ReadOnly Time1Comp As String = Chr(1) & Chr(3) & Chr(&H68) & Chr(&H34)

    ''' <summary>
    ''' Passing Nothing to the constructor gives a record whose arrays, such as MiscFlags20, can be
    ''' indexed; the last test shows that the parameterless constructor does not. Only flag slots 0
    ''' and 19 are set, so the round trip also shows that an unset slot in between reads back as "".
    ''' </summary>
    Private Shared Function NewApplication() As SYSCTL.D_APPLICATION
        Dim a As New SYSCTL.D_APPLICATION(Nothing)
        a.AppId = "PAYROLL" : a.AuditId = "OPS1" : a.AuditDate = Day1 : a.AuditTime = Time1
        a.Desc = "Payroll and personnel" : a.Abbr = "PAY"
        a.MiscFlags20(0) = "Y" : a.MiscFlags20(19) = "N"
        Return a
    End Function

    Private Shared Function NewUser() As SYSCTL.D_USER
        Dim u As New SYSCTL.D_USER(Nothing)
        u.UserId = "JSMITH" : u.UsUserUser = "JOHN" : u.UsUserAcct = "PAYROLL" : u.Password = "secret"
        u.ServerId = "APP01" : u.AuditId = "OPS1" : u.AuditDate = Day1 : u.AuditTime = Time1
        u.EnabledFlag = "Y" : u.LockedFlag = "N" : u.AccessFlag = "A" : u.EncryptFlag = "E"
        u.PrintDirectory = "/print/jsmith"
        u.LastPassChgDate = Day1 : u.NextPassChgDate = Day2 : u.LastLoginDate = Day2 : u.LastLoginTime = Time1
        u.StartLoginDate = Day1 : u.StartLoginTime = Time1 : u.EndLoginDate = Day2 : u.EndLoginTime = Time1
        u.AllowedDi(0) = "05" : u.AllowedYr(0) = "2024" : u.AllowedSite(9) = "101"
        ' Each byte of these counts (01 02 03 04, and 01 01 01 01) lies in the 01-7F range that
        ' the summary requires, so the HP COMP bytes survive marshalling whole.
        u.LoginCount = &H1020304 : u.LoginError = &H1010101
        u.EmpNo = 123456 : u.Email = "jsmith@district.example" : u.Phone = "555-0100"
        Return u
    End Function

    ''' <summary>
    ''' Fields are compared in three arrays (strings, dates and integers) so that one failure shows
    ''' every mismatch of that kind. UsUserAcct is left out here and is checked on its own in the
    ''' main test.
    ''' </summary>
    Private Shared Sub AssertSameUser(ByVal expected As SYSCTL.D_USER, ByVal actual As SYSCTL.D_USER)
        Assert.Equal({expected.UserId, expected.UsUserUser, expected.Password, expected.ServerId, expected.AuditId,
                      expected.EnabledFlag, expected.LockedFlag, expected.AccessFlag, expected.EncryptFlag,
                      expected.PrintDirectory, expected.AllowedDi(0), expected.AllowedYr(0), expected.AllowedSite(9),
                      expected.Email, expected.Phone},
                     {actual.UserId, actual.UsUserUser, actual.Password, actual.ServerId, actual.AuditId,
                      actual.EnabledFlag, actual.LockedFlag, actual.AccessFlag, actual.EncryptFlag,
                      actual.PrintDirectory, actual.AllowedDi(0), actual.AllowedYr(0), actual.AllowedSite(9),
                      actual.Email, actual.Phone})
        Assert.Equal({expected.AuditDate, expected.LastPassChgDate, expected.NextPassChgDate, expected.LastLoginDate,
                      expected.StartLoginDate, expected.EndLoginDate},
                     {actual.AuditDate, actual.LastPassChgDate, actual.NextPassChgDate, actual.LastLoginDate,
                      actual.StartLoginDate, actual.EndLoginDate})
        Assert.Equal({expected.AuditTime, expected.LastLoginTime, expected.StartLoginTime, expected.EndLoginTime,
                      expected.LoginCount, expected.LoginError, expected.EmpNo},
                     {actual.AuditTime, actual.LastLoginTime, actual.StartLoginTime, actual.EndLoginTime,
                      actual.LoginCount, actual.LoginError, actual.EmpNo})
    End Sub

    <Fact>
    Public Sub ApplicationsAndUsersWriteAndReadBackInBothLayouts()
        Dim app As SYSCTL.D_APPLICATION = NewApplication()
        ' The HP text opens with AppId padded to 16 characters and a 4-character AuditId (20
        ' characters in all). Then come the COMP date and time at 4 bytes each, and then Desc,
        ' which gives 16+4+4+4+7 = 35.
        Dim hp As String = app.AsString("HP")
        Assert.Equal(SYSCTL.D_APPLICATION.GetSize("HP"), hp.Length)
        Assert.Equal("PAYROLL         OPS1" & Day1Comp & Time1Comp & "Payroll", hp.Substring(0, 35))
        ' In QDBI the AuditId is 8 characters wide, and the date and time are written as 8 digits
        ' each (yyyyMMdd and the time as shown). So from offset 16 there are 8+8+8 characters and
        ' then the 7 characters of "Payroll", 31 in all.
        Dim qdbi As String = app.AsString("QDBI")
        Assert.Equal(SYSCTL.D_APPLICATION.GetSize("QDBI"), qdbi.Length)
        Assert.Equal("OPS1    2000011517000500Payroll", qdbi.Substring(16, 31))
        Assert.Equal("Y" & Space(18) & "N", qdbi.Substring(108, 20))
        ' Each layout must round-trip on its own, with FromString reading a text that the same
        ' layout produced.
        For Each fmt As String In {"HP", "QDBI"}
            Dim back As SYSCTL.D_APPLICATION = app.FromString(app.AsString(fmt), fmt)
            Assert.Equal({"PAYROLL", "OPS1", "Payroll and personnel", "PAY", "Y", "", "N"},
                         {back.AppId, back.AuditId, back.Desc, back.Abbr, back.MiscFlags20(0), back.MiscFlags20(1), back.MiscFlags20(19)})
            Assert.Equal(Day1, back.AuditDate)
            Assert.Equal(Time1, back.AuditTime)
        Next

        Dim user As SYSCTL.D_USER = NewUser()
        hp = user.AsString("HP")
        Assert.Equal(SYSCTL.D_USER.GetSize("HP"), hp.Length)
        ' In HP, UsUserUser starts at offset 30 and is 8 wide, followed by an 8-wide UsUserAcct
        ' and then Password. EmpNo is written as plain digits in both layouts.
        Assert.Equal("JOHN    PAYROLL secret", hp.Substring(30, 22))
        Assert.Equal("123456", hp.Substring(542, 6))
        Assert.Equal("PAYROLL", user.FromString(hp, "HP").UsUserAcct)
        qdbi = user.AsString("QDBI")
        Assert.Equal(SYSCTL.D_USER.GetSize("QDBI"), qdbi.Length)
        Assert.Equal("OPS1    2000011517000500", qdbi.Substring(152, 24))
        Assert.Equal("123456", qdbi.Substring(664, 6))
        ' The record is used through IMasterfileRetriever. ObjectToString(Nothing, fmt) must give
        ' the same text as AsString, and StringToObject returns Object, which is why CType is
        ' needed.
        For Each fmt As String In {"HP", "QDBI"}
            Dim r As IMasterfileRetriever = NewUser()
            Dim text As String = r.ObjectToString(Nothing, fmt)
            Assert.Equal(user.AsString(fmt), text)
            AssertSameUser(user, CType(r.StringToObject(text, fmt), SYSCTL.D_USER))
        Next
    End Sub

    <Fact>
    Public Sub BlankAndNothingFieldsKeepTheirWidths()
        Dim app As New SYSCTL.D_APPLICATION(Nothing)
        Dim qdbi As String = app.AsString("QDBI")
        ' An empty record writes 24 blanks (AppId 16 + AuditId 8), then zeros for the 8-digit date
        ' and the 8-digit time, and then 88 blanks, for 128 characters. The all-zero date reads
        ' back as Date.MinValue.
        Assert.Equal(Space(24) & "0000000000000000" & Space(88), qdbi)
        Dim back As SYSCTL.D_APPLICATION = app.FromString(qdbi, "QDBI")
        Assert.Equal({"", "", "", ""}, {back.AppId, back.Desc, back.MiscFlags20(0), back.MiscFlags20(19)})
        Assert.Equal(Date.MinValue, back.AuditDate)
        ' Date and time are set before the HP write so that the COMP bytes are the known Day1Comp
        ' and Time1Comp. Blank text fields still take their full widths, 20 before and 88 after.
        app.AuditDate = Day1 : app.AuditTime = Time1
        Dim hp As String = app.AsString("HP")
        Assert.Equal(Space(20) & Day1Comp & Time1Comp & Space(88), hp)
        Assert.Equal("", app.FromString(hp, "HP").Abbr)
    End Sub

    <Fact>
    Public Sub CompFieldsAreBinaryOfTheirWidthAndDigitsInQdbi()
        Dim cls As New SYSCTL.M_CLASS(Nothing)
        ' &H102 is 258. HP stores it as two COMP bytes, high byte first (Chr(1) & Chr(2) at offset
        ' 110), and QDBI stores it as the four digits "0258" at offset 122.
        cls.ClassId = "CLERK" : cls.AuditDate = Day1 : cls.AuditTime = Time1 : cls.Priority = &H102
        Dim hp As String = cls.AsString("HP")
        Assert.Equal(Day1Comp & Time1Comp, hp.Substring(34, 8))
        Assert.Equal(Chr(1) & Chr(2), hp.Substring(110, 2))
        Assert.Equal("0258", cls.AsString("QDBI").Substring(122, 4))
        For Each fmt As String In {"HP", "QDBI"}
            Dim back As SYSCTL.M_CLASS = cls.FromString(cls.AsString(fmt), fmt)
            Assert.Equal({258, Time1}, {back.Priority, back.AuditTime})
            Assert.Equal(Day1, back.AuditDate)
        Next
    End Sub

    <Fact>
    Public Sub FiscalYearIsFourDigitsInQdbiAndTwoInHp()
        Dim uc As New SYSCTL.D_USER_CLASS(Nothing)
        uc.UserId = "JSMITH" : uc.ClassId = "CLERK" : uc.AuditDate = Day1 : uc.AuditTime = Time1 : uc.Priority = &H102
        ' Each pair is the field value and its 4-character QDBI form. "24" widens to 2024, "87" to
        ' 1987, and empty to four blanks. Reading back narrows each to the original two
        ' characters, and HP keeps the two characters as given, padded.
        For Each pair As String() In {({"24", "2024"}), ({"87", "1987"}), ({"", "    "})}
            uc.FiscalYear = pair(0)
            Dim qdbi As String = uc.AsString("QDBI")
            Assert.Equal(SYSCTL.D_USER_CLASS.GetSize("QDBI"), qdbi.Length)
            Assert.Equal(pair(1), qdbi.Substring(60, 4))
            Assert.Equal(pair(0), uc.FromString(qdbi, "QDBI").FiscalYear)
            Dim hp As String = uc.AsString("HP")
            Assert.Equal(pair(0).PadRight(2), hp.Substring(120, 2))
            Assert.Equal(pair(0), uc.FromString(hp, "HP").FiscalYear)
        Next
    End Sub

    <Fact>
    Public Sub DistrictNumbersAreWidenedInQdbiAndNarrowedBack()
        Dim rs As New SYSCTL.D_RULE_SET(Nothing)
        ' McrsBeginDi "5" becomes "005" in a 3-wide QDBI slot and reads back as "05", not "5". An
        ' empty McrsEndDi stays blank. HP uses 2-wide slots and returns "5" unchanged.
        rs.McrsProg = "PAY100" : rs.McrsBeginDi = "5" : rs.McrsEndDi = "" : rs.McrsAuditDate = Day1 : rs.McrsAuditTime = Time1
        Dim qdbi As String = rs.AsString("QDBI")
        Assert.Equal("005   ", qdbi.Substring(16, 6))
        Dim back As SYSCTL.D_RULE_SET = rs.FromString(qdbi, "QDBI")
        Assert.Equal({"05", ""}, {back.McrsBeginDi, back.McrsEndDi})
        Dim hp As String = rs.AsString("HP")
        Assert.Equal("5   ", hp.Substring(36, 4))
        Assert.Equal("5", rs.FromString(hp, "HP").McrsBeginDi)
    End Sub

    <Fact>
    Public Sub MessageFlagsKeepTheirPlaceInBothLayouts()
        Dim msg As New SYSCTL.D_MESSAGE_HDR(Nothing)
        msg.RecType = 1 : msg.MsgTo = "JSMITH" : msg.Subject = "Payroll closes Friday"
        msg.AuditDate = Day1 : msg.StartDate = Day1 : msg.EndDate = Day2
        msg.AuditTime = Time1 : msg.StartTime = Time1 : msg.EndTime = Time1
        ' The four one-character flags come just before Flags16 and Subject. In HP, Flags16 sits
        ' in an 18-wide slot padded with two blanks, while in QDBI it is exactly 16 wide. The
        ' compared span is 4 flags + 21 subject characters + the flags slot.
        msg.EnabledFlag = "Y" : msg.ForceReadFlag = "F" : msg.UrgentFlag = "U" : msg.ReadByUserFlag = "R" : msg.Flags16 = "ABCDEFGHIJKLMNOP"
        For Each fmt As String In {"HP", "QDBI"}
            Dim text As String = msg.AsString(fmt)
            Assert.Equal(SYSCTL.D_MESSAGE_HDR.GetSize(fmt), text.Length)
            ' The flag block starts at offset 116 in HP and at 144 in QDBI.
            Dim at As Integer = If(fmt = "HP", 116, 144)
            Dim flags As String = If(fmt = "HP", "ABCDEFGHIJKLMNOP  ", "ABCDEFGHIJKLMNOP")
            Assert.Equal("YFUR" & flags & "Payroll closes Friday", text.Substring(at, 25 + flags.Length))
            Dim back As SYSCTL.D_MESSAGE_HDR = msg.FromString(text, fmt)
            Assert.Equal({"U", "R", "ABCDEFGHIJKLMNOP", "Payroll closes Friday"}, {back.UrgentFlag, back.ReadByUserFlag, back.Flags16, back.Subject})
        Next
    End Sub

    <Fact>
    Public Sub RecordsMadeWithoutTheirArraysEndInAnError()
        ' Built without the Nothing argument, the record has no arrays, so AsString fails in
        ' either layout instead of writing the array fields as blanks.
        Dim noArrays As New SYSCTL.D_USER
        noArrays.UserId = "JSMITH"
        Assert.ThrowsAny(Of Exception)(Function() noArrays.AsString("QDBI"))
        Assert.ThrowsAny(Of Exception)(Function() New SYSCTL.D_APPLICATION().AsString("HP"))
    End Sub
End Class
