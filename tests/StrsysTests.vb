''' <summary>
''' STRSYS records (stores and warehouse) written and read back the way a caller does. Binary test
''' values keep every byte between &amp;H01 and &amp;H7F: under Mono a char array marshals only up
''' to its first NUL and as UTF-8 (see README).
''' </summary>
Public Class StrsysTests

    ''' <summary>20000101, as S9(8) COMP the bytes 01 31 2D 65.</summary>
    Private Shared ReadOnly Jan1 As Date = #1/1/2000#
    Private Shared ReadOnly Jan1Comp As String = Chr(&H1) & Chr(&H31) & Chr(&H2D) & Chr(&H65)

    Private Shared Function NewStockExt() As STRSYS.STOCK_EXT
        Dim stock As New STRSYS.STOCK_EXT(Nothing)
        stock.DiNo = "05" : stock.WhNo = "03" : stock.YrNo = "24" : stock.SkNo = "A12345"
        stock.SeqNo = &H102 : stock.DateChged = Jan1 : stock.OprIdChg = "JDOE"
        stock.TimeStamp = &H1020304 : stock.Rfu = "SPARE"
        For i As Integer = 0 To 29
            stock.AddWlNo(i) = "LOC" & i
        Next
        Return stock
    End Function

    Private Shared Function NewWhouseSite() As STRSYS.WHOUSE_SITE
        Dim site As New STRSYS.WHOUSE_SITE(Nothing)
        site.DiNo = "05" : site.WhNo = "03" : site.YrNo = "24" : site.SiNo = "S001"
        site.DistNo = "05" : site.WhouseNo = "03" : site.YearNo = "24"
        site.RoutingCode = "RT01" : site.StopNumber = "0042" : site.Level1Flag = "Y"
        For i As Integer = 0 To 3
            site.FrObject(i) = "1000" & i : site.ToObject(i) = "2000" & i
        Next
        site.GlMode = "A" : site.DateAdded = Jan1 : site.DateChged = Jan1
        site.OprIdAdd = "JDOE" : site.OprIdChg = "MROE" : site.TimeStamp = &H1020304
        Return site
    End Function

    Private Shared Sub AssertSameStockExt(ByVal expected As STRSYS.STOCK_EXT, ByVal actual As STRSYS.STOCK_EXT)
        Assert.Equal(expected.DiNo, actual.DiNo)
        Assert.Equal(expected.WhNo, actual.WhNo)
        Assert.Equal(expected.YrNo, actual.YrNo)
        Assert.Equal(expected.SkNo, actual.SkNo)
        Assert.Equal(expected.SeqNo, actual.SeqNo)
        Assert.Equal(expected.AddWlNo, actual.AddWlNo)
        Assert.Equal(expected.DateChged, actual.DateChged)
        Assert.Equal(expected.OprIdChg, actual.OprIdChg)
        Assert.Equal(expected.TimeStamp, actual.TimeStamp)
    End Sub

    ''' <summary>
    ''' The job: STOCK_EXT and WHOUSE_SITE filled, written in both layouts (each field at its
    ''' place and width), read back with FromString, and WHOUSE_SITE once more through
    ''' IMasterfileRetriever.
    ''' </summary>
    <Fact>
    Public Sub StockExtAndWhouseSiteWriteAndReadBackInBothLayouts()
        Dim stock As STRSYS.STOCK_EXT = NewStockExt()

        Dim hp As String = stock.AsString("HP")
        Assert.Equal(STRSYS.STOCK_EXT.GetSize("HP"), hp.Length)
        Assert.Equal("050324A12345" & Chr(1) & Chr(2) & "LOC0    LOC1    ", hp.Substring(0, 30))
        Assert.Equal(Jan1Comp & "JDOE" & Chr(1) & Chr(2) & Chr(3) & Chr(4) & "SPARE", hp.Substring(254, 17))
        Dim fromHp As STRSYS.STOCK_EXT = stock.FromString(hp, "HP")
        AssertSameStockExt(stock, fromHp)
        Assert.Equal("SPARE", fromHp.Rfu)

        Dim qdbi As String = stock.AsString("QDBI")
        Assert.Equal(STRSYS.STOCK_EXT.GetSize("QDBI"), qdbi.Length)
        Assert.Equal("005032024A123450258LOC0    ", qdbi.Substring(0, 27))
        Assert.Equal("20000101JDOE    16909060", qdbi.Substring(259, 24))
        AssertSameStockExt(stock, stock.FromString(qdbi, "QDBI"))

        Dim site As IMasterfileRetriever = NewWhouseSite()
        For Each fmt As String In {"HP", "QDBI"}
            Dim text As String = site.ObjectToString(site, fmt)
            Assert.Equal(STRSYS.WHOUSE_SITE.GetSize(fmt), text.Length)
            If fmt = "HP" Then
                Assert.Equal("050324S001050324RT010042Y     10000   ", text.Substring(0, 38))
                Assert.Equal("A " & Jan1Comp & Jan1Comp & "JDOEMROE", text.Substring(94, 18))
            Else
                Assert.Equal("005032024S001RT010042Y     10000   ", text.Substring(0, 35))
                Assert.Equal("A 2000010120000101JDOE    MROE    16909060", text.Substring(91, 42))
            End If
            Dim back As STRSYS.WHOUSE_SITE = CType(site.StringToObject(text, fmt), STRSYS.WHOUSE_SITE)
            Dim sent As STRSYS.WHOUSE_SITE = CType(site, STRSYS.WHOUSE_SITE)
            Assert.Equal({sent.DiNo, sent.WhNo, sent.YrNo, sent.SiNo, sent.RoutingCode, sent.StopNumber, sent.Level1Flag, sent.GlMode, sent.OprIdAdd, sent.OprIdChg},
                         {back.DiNo, back.WhNo, back.YrNo, back.SiNo, back.RoutingCode, back.StopNumber, back.Level1Flag, back.GlMode, back.OprIdAdd, back.OprIdChg})
            Assert.Equal(sent.FrObject, back.FrObject)
            Assert.Equal(sent.ToObject, back.ToObject)
            Assert.Equal(sent.DateAdded, back.DateAdded)
            Assert.Equal(sent.TimeStamp, back.TimeStamp)
            Assert.Equal(text, back.AsString(fmt))
        Next
    End Sub

    ''' <summary>
    ''' STORES_SYSTEM.DefaultTax, S9(3)V9(4): four bytes of packed decimal in HP (sign nibble C or
    ''' D) at 6, a sign and seven digits in QDBI at 9; both read back with their sign.
    ''' </summary>
    <Fact>
    Public Sub PackedAndSignedAmountsKeepTheirDigitsAndSign()
        Dim settings As New STRSYS.STORES_SYSTEM(Nothing)
        settings.SurchgPer = 321.7654 : settings.RestockFee = 321.7654
        settings.DateAdded = Jan1 : settings.DateChged = Jan1 : settings.TimeStamp = &H1020304
        For Each tax As Double In {123.4567, -123.4567}
            settings.DefaultTax = tax
            Dim hp As String = settings.AsString("HP")
            Assert.Equal(Chr(&H12) & Chr(&H34) & Chr(&H56) & Chr(If(tax < 0, &H7D, &H7C)), hp.Substring(6, 4))
            Assert.Equal(tax, settings.FromString(hp, "HP").DefaultTax)
            Dim qdbi As String = settings.AsString("QDBI")
            Assert.Equal(If(tax < 0, "-", "+") & "1234567", qdbi.Substring(9, 8))
            Assert.Equal(tax, settings.FromString(qdbi, "QDBI").DefaultTax)
        Next
    End Sub

    ''' <summary>
    ''' In QDBI a district number is widened to 3 with zeros on the left and comes back 2 wide
    ''' (STOCK_DESC reads it through HPStrToVBStr(..., True)), and a year is stored with its
    ''' century (00-49 are 20xx, 50-99 are 19xx) and comes back 2 wide.
    ''' </summary>
    <Fact>
    Public Sub DistrictNumbersAndYearsWidenInQdbiAndComeBackAsGiven()
        Dim desc As New STRSYS.STOCK_DESC(Nothing)
        desc.DiNo = "05" : desc.WhNo = "03" : desc.SkNo = "A12345" : desc.Desc = "COPY PAPER"
        Dim qdbi As String = desc.AsString("QDBI")
        Assert.Equal("00503A12345COPY PAPER", qdbi.Substring(0, 21))
        Assert.Equal("05", desc.FromString(qdbi, "QDBI").DiNo)

        Dim fy As New STRSYS.FY_CONTROL(Nothing)
        fy.DiNo = "05"
        For Each year As String() In {New String() {"24", "2024"}, New String() {"99", "1999"}}
            fy.YrNo = year(0)
            qdbi = fy.AsString("QDBI")
            Assert.Equal("005", qdbi.Substring(0, 3))
            Assert.Equal(year(1), qdbi.Substring(5, 4))
            Dim back As STRSYS.FY_CONTROL = fy.FromString(qdbi, "QDBI")
            Assert.Equal("05", back.DiNo)
            Assert.Equal(year(0), back.YrNo)
        Next
    End Sub

    ''' <summary>
    ''' Nothing and "" text both write blanks of the field's width and read back as ""; a blank
    ''' district number stays blank, an unset date writes zeros and reads back as no date.
    ''' </summary>
    <Fact>
    Public Sub BlankAndNothingFieldsWriteBlanksAndReadBackEmpty()
        Dim house As New STRSYS.WAREHOUSE(Nothing)
        house.No = "07"
        Dim qdbi As String = house.AsString("QDBI")
        Assert.Equal("   07" & Space(38) & "0000000000000000", qdbi.Substring(0, 59))
        house.Name = ""
        house.NameAbbr = ""
        Assert.Equal(qdbi, house.AsString("QDBI"))
        Dim back As STRSYS.WAREHOUSE = house.FromString(qdbi, "QDBI")
        Assert.Equal("", back.DiNo)
        Assert.Equal("07", back.No)
        Assert.Equal("", back.Name)
        Assert.Equal(Date.MinValue, back.DateAdded)
    End Sub

    ''' <summary>
    ''' A text longer than its field is cut to the field's width, so every later field keeps its
    ''' place; here through IMasterfileRetriever, which WAREHOUSE implements.
    ''' </summary>
    <Fact>
    Public Sub TextLongerThanItsFieldIsCutAndLaterFieldsKeepTheirPlace()
        Dim house As New STRSYS.WAREHOUSE(Nothing)
        house.DiNo = "05" : house.No = "07" : house.Dist = "05"
        house.Name = New String("N"c, 35) : house.NameAbbr = "CENTRAL"
        house.DateAdded = Jan1 : house.DateChged = Jan1 : house.TimeStamp = &H1020304
        Dim record As IMasterfileRetriever = house
        Dim hp As String = record.AsString("HP")
        Assert.Equal(STRSYS.WAREHOUSE.GetSize("HP"), hp.Length)
        Assert.Equal("050705" & New String("N"c, 30) & "CENTRAL " & Jan1Comp, hp.Substring(0, 48))
        Dim back As STRSYS.WAREHOUSE = CType(record.StringToObject(hp, "HP"), STRSYS.WAREHOUSE)
        Assert.Equal(New String("N"c, 30), back.Name)
        Assert.Equal("CENTRAL", back.NameAbbr)
        Assert.Equal(Jan1, back.DateAdded)
    End Sub

    ''' <summary>
    ''' Error path: a record made without New(dummy) has no arrays to write, so AsString shows the
    ''' error and throws, in either layout. (FromString does not throw on a bad string: a Nothing
    ''' string reads as an empty record, and a short one is read past its end.)
    ''' </summary>
    <Fact>
    Public Sub ARecordMadeWithoutItsArraysThrows()
        Assert.ThrowsAny(Of Exception)(Function() New STRSYS.STOCK_EXT().AsString("QDBI"))
        Assert.ThrowsAny(Of Exception)(Function() New STRSYS.WHOUSE_SITE().AsString("HP"))
    End Sub
End Class
