''' <summary>MENU records (users, screens, macros, system) in both layouts.</summary>
Public Class MenuTests

    Private Shared Function SampleUser() As MENU.USERS
        Dim user As New MENU.USERS(Nothing)
        user.UserName = "JSMITH"
        user.AcctName = "PAYROLL"
        user.Screen = "MAINMENU"
        user.Printx = 12
        user.DistNo = "05"
        user.SiteNo = 258
        user.Year = "24"
        user.UserId = "John Smith"
        user.Jcw1 = "0042"
        user.AuditDate = #1/1/2000#
        user.AuditTime = 1234
        Return user
    End Function

    <Fact>
    Public Sub UserIsWrittenAndReadBackInBothLayouts()
        Dim user As MENU.USERS = SampleUser()

        Dim hp As String = user.AsString("HP")
        Assert.Equal(MENU.USERS.GetSize("HP"), hp.Length)
        ' HP pads the user name and the account name to eight characters each, so "JSMITH" and
        ' "PAYROLL" fill the first 16 characters.
        Assert.Equal("JSMITH  PAYROLL ", hp.Substring(0, 16))
        Assert.Equal("12", hp.Substring(44, 2))
        ' HP writes SiteNo as big-endian binary: 258 = 1 * 256 + 2, giving the bytes 1 and 2.
        Assert.Equal(Chr(1) & Chr(2), hp.Substring(48, 2))
        Dim fromHp As MENU.USERS = user.FromString(hp, "HP")
        Assert.Equal("PAYROLL", fromHp.AcctName)
        Assert.Equal(258, fromHp.SiteNo)
        Assert.Equal("0042", fromHp.Jcw1)

        Dim qdbi As String = user.AsString("QDBI")
        Assert.Equal(MENU.USERS.GetSize("QDBI"), qdbi.Length)
        Assert.Equal("JSMITH".PadRight(32), qdbi.Substring(0, 32))
        ' QDBI widens district "05" to "005", writes site 258 as "0258" and widens year "24" to
        ' "2024", giving the 11 characters "00502582024".
        Assert.Equal("00502582024", qdbi.Substring(62, 11))
        ' The audit date is written as yyyyMMdd ("20000101") and the audit time as eight digits
        ' ("00001234").
        Assert.Equal("2000010100001234", qdbi.Substring(175, 16))
        Dim fromQdbi As MENU.USERS = CType(CType(user, IMasterfileRetriever).StringToObject(qdbi, "QDBI"), MENU.USERS)
        Assert.Equal("JSMITH", fromQdbi.UserName)
        Assert.Equal("05", fromQdbi.DistNo)
        Assert.Equal("24", fromQdbi.Year)
        Assert.Equal(#1/1/2000#, fromQdbi.AuditDate)
        Assert.Equal(1234, fromQdbi.AuditTime)
        ' QDBI holds no account name, so it reads back as Nothing, yet writing the record again
        ' still gives the same QDBI string.
        Assert.Null(fromQdbi.AcctName)
        Assert.Equal(qdbi, CType(fromQdbi, IMasterfileRetriever).ObjectToString(Nothing, "QDBI"))
    End Sub

    <Fact>
    Public Sub BlankAndNothingFieldsAreWrittenAsSpacesAndReadBackEmpty()
        Dim user As New MENU.USERS(Nothing)
        Dim qdbi As String = user.AsString("QDBI")
        Assert.Equal(Space(32), qdbi.Substring(0, 32))
        ' A blank district is written as three spaces and a zero site as "0000".
        Assert.Equal("   0000", qdbi.Substring(62, 7))
        Dim back As MENU.USERS = user.FromString(qdbi, "QDBI")
        Assert.Equal("", back.UserName)
        Assert.Equal("", back.DistNo)
        Assert.Equal("", back.Year)
        ' A blank audit date reads back as Date.MinValue.
        Assert.Equal(Date.MinValue, back.AuditDate)
    End Sub

    <Fact>
    Public Sub LayoutNameIgnoresCaseAndBlanks()
        Dim user As MENU.USERS = SampleUser()
        Assert.Equal(user.AsString("QDBI"), user.AsString(" qdbi "))
        ' Nothing as the layout name gives the same result as "HP".
        Assert.Equal(user.AsString("HP"), user.AsString(Nothing))
    End Sub

    <Fact>
    Public Sub ControlDeclinesTheQdbiLayout()
        Dim control As New MENU.CONTROL(Nothing)
        ' CONTROL throws an ApplicationException instead of writing the QDBI layout.
        Dim ex = Assert.Throws(Of ApplicationException)(Function() control.AsString("QDBI"))
        Assert.Contains("not yet supported", ex.Message)
    End Sub
End Class
