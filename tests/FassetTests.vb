Imports System.Reflection

''' <summary>
''' Fixed-asset records (class FASSET) written and read back in both layouts, as callers do. HP
''' binary values are picked so that every byte lies between &amp;H01 and &amp;H7F: under Mono a
''' char array marshals only up to its first NUL and as UTF-8 (see README), so every COMP,
''' COMP-3 and date field of an HP job record is set.
''' </summary>
Public Class FassetTests

    ''' <summary>2000-01-n, as S9(8) COMP the bytes 01 31 2D (&amp;H64 + n).</summary>
    Private Shared Function Day(ByVal n As Integer) As Date
        Return New Date(2000, 1, n)
    End Function

    ''' <summary>The fields FIXED_ASSET and D_FA_HISTORY share, each with its own value.</summary>
    Private Shared ReadOnly AssetValues As Object(,) = {
        {"RefDi", "05"}, {"IdNo", "A000012345"}, {"DiNo", "05"}, {"CaNo", "01"}, {"TyNo", "T001"},
        {"Desc", "OFFICE DESK"}, {"Serial", "SN-778899"}, {"DataTag", "0000004242"}, {"SiNo", "0042"},
        {"Department", "ADMIN"}, {"Bldg", "BLDG1"}, {"Floor", "FL2"}, {"Room", "R210"},
        {"LocDescriptor", "NORTH WING"}, {"GlFund", "100"}, {"GlSubfund", "10"}, {"GlObject", "6400"},
        {"ProjectLoc", "PL1"}, {"ProjectSta", "PS1"}, {"ProjectFed", "PF1"},
        {"UnitCost", 123456712.34}, {"Quantity", 12345671234.0}, {"Salvage", 123456712.35},
        {"Replace", 123456712.36}, {"Market", 123456712.37},
        {"Model", "MDL100"}, {"Color", "BLUE"}, {"License", "LIC123"}, {"RegExpireDate", Day(2)},
        {"InsExpireDate", Day(3)}, {"VehicleNo", "VIN123"}, {"Manufacturer", "ACME"}, {"ManuDate", Day(4)},
        {"ManuPartNo", "MP-1"}, {"InsuranceCode", "IC1"}, {"AcqReason", "PU"}, {"DateAcq", Day(5)},
        {"VendorNo", "V12345"}, {"VendorName", "ACME SUPPLY"}, {"WarrantNo", "W1234567"}, {"WarrantDate", Day(6)},
        {"PoNo", "P12345"}, {"InvoiceNo", "INV-0001"}, {"Acctclass", "100-10-6400"}, {"WarrantyDate", Day(7)},
        {"WarrantyYears", &H102}, {"WarrantyMonths", &H103}, {"WarrantyDays", &H104},
        {"Condition", "GD"}, {"DispReason", "SO"}, {"DispDate", Day(8)}, {"DateChgd", Day(9)}, {"Status", "AC"},
        {"OprId", "JDOE"}, {"BcLocn", "LOC1"}, {"InvDi", "05"}, {"InvSet", "SET001"},
        {"InvAddDate", Day(10)}, {"InvAddTime", &H1020304}, {"InvAddAudit", "AUD1"}, {"InvAddMode", "SC"},
        {"InvUpdDate", Day(11)}, {"InvUpdTime", &H1020305}, {"InvUpdAudit", "AUD2"}, {"InvUpdMode", "BC"},
        {"LastInvDi", "05"}, {"LastInvSet", "SET000"}, {"LastInvDate", Day(12)}, {"LastInvTime", &H1020306},
        {"LastInvAudit", "AUD3"}, {"RollbackDate", Day(13)}, {"RollbackTime", &H1020307},
        {"RollbackAudit", "AUD4"}, {"ManuModel", "MM-2000"}, {"Rfu50", "SPARE"}}

    ''' <summary>
    ''' Sets each named field of a record held through its interface (so the box is not copied);
    ''' a name the record lacks fails the test.
    ''' </summary>
    Private Shared Sub SetFields(ByVal record As IMasterfileRetriever, ByVal values As Object(,))
        For i As Integer = 0 To values.GetUpperBound(0)
            Dim f As FieldInfo = record.GetType().GetField(CStr(values(i, 0)))
            Assert.NotNull(f)
            f.SetValue(record, Convert.ChangeType(values(i, 1), f.FieldType))
        Next
    End Sub

    ''' <summary>Every public field of the two records is equal; text Nothing counts as "".</summary>
    Private Shared Sub AssertSameFields(ByVal expected As Object, ByVal actual As Object, ParamArray skip() As String)
        For Each f As FieldInfo In expected.GetType().GetFields(BindingFlags.Public Or BindingFlags.Instance)
            If f.Name = "Tag" OrElse f.Name = "ExtraData" OrElse Array.IndexOf(skip, f.Name) >= 0 Then Continue For
            Dim a As Object = f.GetValue(expected), b As Object = f.GetValue(actual)
            If TypeOf a Is String OrElse f.FieldType Is GetType(String) Then a = If(a, "") : b = If(b, "")
            Assert.True(Object.Equals(a, b), f.Name & ": put in " & CStr(a) & ", read back " & CStr(b))
        Next
    End Sub

    Private Shared Function NewFixedAsset() As FASSET.FIXED_ASSET
        Dim boxed As IMasterfileRetriever = New FASSET.FIXED_ASSET(Nothing)
        SetFields(boxed, AssetValues)
        Return CType(boxed, FASSET.FIXED_ASSET)
    End Function

    Private Shared Function NewHistory() As FASSET.D_FA_HISTORY
        Dim boxed As IMasterfileRetriever = New FASSET.D_FA_HISTORY(Nothing)
        SetFields(boxed, AssetValues)
        SetFields(boxed, {{"CreateDate", Day(14)}, {"CreateTime", &H1020308}, {"CreateAudit", "AUD5"}})
        Return CType(boxed, FASSET.D_FA_HISTORY)
    End Function

    ''' <summary>
    ''' The job: a FIXED_ASSET filled, written in both layouts (fields at their place and width),
    ''' read back with FromString, and a D_FA_HISTORY through IMasterfileRetriever. QDBI has no
    ''' DiNo, InvDi or LastInvDi of its own (they come back from RefDi) and no Rfu50.
    ''' </summary>
    <Fact>
    Public Sub FixedAssetAndHistoryWriteAndReadBackInBothLayouts()
        Dim asset As FASSET.FIXED_ASSET = NewFixedAsset()
        Dim hp As String = asset.AsString("HP")
        Assert.Equal(FASSET.FIXED_ASSET.GetSize("HP"), hp.Length)
        Assert.Equal("05A00001234505" & "01" & "T001OFFICE DESK", hp.Substring(0, 31))
        Assert.Equal(Bytes(&H12, &H34, &H56, &H71, &H23, &H4C) & Bytes(&H12, &H34, &H56, &H71, &H23, &H4C), hp.Substring(194, 12))
        Assert.Equal(Bytes(1, &H31, &H2D, &H66) & Bytes(1, &H31, &H2D, &H67) & "VIN123    ", hp.Substring(252, 18))
        Assert.Equal(Bytes(1, 2, 1, 3, 1, 4) & "GDSO", hp.Substring(434, 10))
        Assert.Equal("MM-2000" & Space(13) & "SPARE", hp.Substring(534, 25))
        AssertSameFields(asset, asset.FromString(hp, "HP"))

        Dim qdbi As String = asset.AsString("QDBI")
        Assert.Equal(FASSET.FIXED_ASSET.GetSize("QDBI"), qdbi.Length)
        Assert.Equal("005A000012345" & "01" & "T001OFFICE DESK", qdbi.Substring(0, 30))
        Assert.Equal("+12345671234" & "12345671234" & "+12345671235", qdbi.Substring(193, 35))
        Assert.Equal("20000102" & "20000103" & "VIN123    ", qdbi.Substring(280, 26))
        Assert.Equal("0258" & "0259" & "0260" & "GDSO", qdbi.Substring(496, 16))
        Assert.Equal("SET001" & "20000110" & "16909060" & "AUD1    SC", qdbi.Substring(546, 32))
        AssertSameFields(asset, asset.FromString(qdbi, "QDBI"), "Rfu50")

        Dim history As IMasterfileRetriever = NewHistory()
        For Each fmt As String In {"HP", "QDBI"}
            Dim text As String = history.ObjectToString(history, fmt)
            Assert.Equal(FASSET.D_FA_HISTORY.GetSize(fmt), text.Length)
            If fmt = "HP" Then
                Assert.Equal("AUD4" & Bytes(1, &H31, &H2D, &H72) & Bytes(1, 2, 3, 8) & "AUD5MM-2000", text.Substring(530, 23))
            Else
                Assert.Equal("AUD4    20000114" & "16909064" & "AUD5    MM-2000", text.Substring(650, 39))
            End If
            Dim back As FASSET.D_FA_HISTORY = CType(history.StringToObject(text, fmt), FASSET.D_FA_HISTORY)
            AssertSameFields(history, back, If(fmt = "QDBI", "Rfu50", ""))
            Assert.Equal(text, back.AsString(fmt))
        Next
    End Sub

    ''' <summary>
    ''' COMP-3 keeps digits and sign: S9(3)V9(4) in four bytes (sign nibble C or D) and a sign and
    ''' seven digits in QDBI, and an S9(9)V99 amount of FIXED_ASSET in six bytes.
    ''' </summary>
    <Fact>
    Public Sub PackedAmountsKeepTheirDigitsAndSign()
        Dim acct As New FASSET.D_ASSET_ACCT(Nothing)
        acct.FaaaRefDi = "05" : acct.FaaaIdNo = "A000012345" : acct.FaaaAuditDate = Day(1) : acct.FaaaAuditTime = &H1020304
        For Each pct As Double In {123.4567, -123.4567}
            acct.FaaaPercent = pct
            Dim hp As String = acct.AsString("HP")
            Assert.Equal(Bytes(&H12, &H34, &H56, If(pct < 0, &H7D, &H7C)), hp.Substring(96, 4))
            Assert.Equal(pct, acct.FromString(hp, "HP").FaaaPercent)
            Dim qdbi As String = acct.AsString("QDBI")
            Assert.Equal(If(pct < 0, "-", "+") & "1234567", qdbi.Substring(119, 8))
            Assert.Equal(pct, acct.FromString(qdbi, "QDBI").FaaaPercent)
        Next
        Dim asset As FASSET.FIXED_ASSET = NewFixedAsset()
        asset.Market = -123456712.37
        Assert.Equal(Bytes(&H12, &H34, &H56, &H71, &H23, &H7D), asset.AsString("HP").Substring(218, 6))
        Assert.Equal(-123456712.37, asset.FromString(asset.AsString("HP"), "HP").Market)
        Assert.Equal(-123456712.37, asset.FromString(asset.AsString("QDBI"), "QDBI").Market)
    End Sub

    ''' <summary>
    ''' In QDBI a district number is widened to 3 with zeros on the left and comes back 2 wide,
    ''' while a site number is plain text of 4 ("0042" stays "0042"); in HP both are as given.
    ''' </summary>
    <Fact>
    Public Sub DistrictNumbersWidenInQdbiAndSiteNumbersStayText()
        Dim loc As New FASSET.D_BC_LOCATION(Nothing)
        loc.BcLocn = "LOC1" : loc.DiNo = "05" : loc.SiNo = "0042" : loc.Department = "ADMIN"
        Dim qdbi As String = loc.AsString("QDBI")
        Assert.Equal(FASSET.D_BC_LOCATION.GetSize("QDBI"), qdbi.Length)
        Assert.Equal("LOC1    0050042ADMIN   ", qdbi.Substring(0, 23))
        Dim back As FASSET.D_BC_LOCATION = loc.FromString(qdbi, "QDBI")
        Assert.Equal({"05", "0042", "ADMIN"}, {back.DiNo, back.SiNo, back.Department})
        Dim hp As String = loc.AsString("HP")
        Assert.Equal("LOC1    050042ADMIN   ", hp.Substring(0, 22))
        Assert.Equal("0042", loc.FromString(hp, "HP").SiNo)
    End Sub

    ''' <summary>
    ''' A year is stored in QDBI with its century (00-49 are 20xx, 50-99 are 19xx) and comes back
    ''' 2 wide; the PO district and year that QDBI lacks come back from the request's.
    ''' </summary>
    <Fact>
    Public Sub YearsTakeTheirCenturyInQdbiAndComeBackAsGiven()
        Dim grp As New FASSET.D_RCPT_GRP_DESC(Nothing)
        grp.FardRefDi = "07" : grp.FardIdNo = "A000012345" : grp.FardReqNo = "R00001"
        For Each year As String() In {New String() {"24", "2024"}, New String() {"99", "1999"}}
            grp.FardReqYear = year(0)
            Dim qdbi As String = grp.AsString("QDBI")
            Assert.Equal("007A000012345" & year(1) & "R00001", qdbi.Substring(0, 23))
            Dim back As FASSET.D_RCPT_GRP_DESC = grp.FromString(qdbi, "QDBI")
            Assert.Equal({"07", year(0), "07", year(0)}, {back.FardRefDi, back.FardReqYear, back.FardPoDist, back.FardPoYear})
        Next
    End Sub

    ''' <summary>
    ''' Nothing and "" text both write blanks of the field's width and read back as ""; a blank
    ''' district stays blank, an unset date writes zeros and reads back as no date. The HP layout
    ''' of M_BUILDING has no audit fields.
    ''' </summary>
    <Fact>
    Public Sub BlankAndNothingFieldsWriteBlanksAndReadBackEmpty()
        Dim bldg As New FASSET.M_BUILDING(Nothing)
        bldg.BuBldg = "MAIN"
        Dim qdbi As String = bldg.AsString("QDBI")
        Assert.Equal(Space(3) & "MAIN    " & Space(38) & "00000000" & "00000000" & Space(8), qdbi)
        bldg.BuDiNo = "" : bldg.BuName = "" : bldg.BuAuditId = ""
        Assert.Equal(qdbi, bldg.AsString("QDBI"))
        Dim back As FASSET.M_BUILDING = bldg.FromString(qdbi, "QDBI")
        Assert.Equal({"", "MAIN", "", ""}, {back.BuDiNo, back.BuBldg, back.BuName, back.BuAuditId})
        Assert.Equal(Date.MinValue, back.BuAuditDate)
        bldg.BuAuditId = "JDOE"
        Assert.Equal(48, bldg.AsString("HP").Length)
        Assert.Null(bldg.FromString(bldg.AsString("HP"), "HP").BuAuditId)
    End Sub

    ''' <summary>
    ''' Error paths: a record made without New(dummy) has no arrays to write, and BC_XREF can't
    ''' read a missing string; the record shows the error and throws.
    ''' </summary>
    <Fact>
    Public Sub AnUnsetRecordOrAMissingStringThrows()
        Assert.ThrowsAny(Of Exception)(Function() New FASSET.ASSET_UDF().AsString("HP"))
        Assert.ThrowsAny(Of Exception)(Function() New FASSET.DISTRICT().AsString("QDBI"))
        Dim xref As New FASSET.BC_XREF(Nothing)
        Assert.ThrowsAny(Of Exception)(Function() xref.FromString(Nothing, "QDBI"))
    End Sub
End Class
