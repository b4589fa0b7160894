''' <summary>
''' GLDSYS records (general ledger, purchasing, vendors, warrants) as a caller uses them, and the
''' rules they rest on. HP dates, times and amounts are COMP and COMP-3 binary, which Mono marshals
''' whole only when every byte is 01-7F (see README): 2000-01-01 is &amp;H01312D65 and the time
''' 16909060 is &amp;H01020304; packed test values keep 8 and 9 out of the high nibbles.
''' </summary>
Public Class GldsysTests

    ''' <summary>
    ''' Jan1Comp and Time1Comp are the 4-byte big-endian COMP forms of Jan1 (20000101) and Time1
    ''' (16909060 = &amp;H01020304). The assertions compare against them.
    ''' </summary>
    Private Shared ReadOnly Jan1 As Date = #1/1/2000#
    Private Const Time1 As Integer = 16909060
    Private Shared ReadOnly Jan1Comp As String = Chr(&H1) & Chr(&H31) & Chr(&H2D) & Chr(&H65)
    Private Shared ReadOnly Time1Comp As String = Chr(&H1) & Chr(&H2) & Chr(&H3) & Chr(&H4)
    ''' <summary>
    ''' Every percent uses only the digits 1-7, so each packed byte stays at &amp;H7F or below. For
    ''' example, 12.3456 as S9(3)V9(4) is the digits 0123456 plus sign C: 01 23 45 6C.
    ''' </summary>
    Private Shared ReadOnly Percents As Double() = {12.3456, 23.4567, 34.5671, 45.6712, 56.7123, 67.1234}

    Private Shared Function NewVendorAddr() As GLDSYS.D_VENDOR_ADDR
        Dim v As New GLDSYS.D_VENDOR_ADDR(Nothing)
        ' VeaDist and VeaVendor repeat the key values VeaDiNo and VeaVeNo. The QDBI string holds
        ' the key once and then the name, yet the round trip still compares them, so the repeats
        ' must match the key.
        v.VeaDiNo = "05" : v.VeaVeNo = "004711" : v.VeaAddrNo = "01" : v.VeaDist = "05" : v.VeaVendor = "004711"
        ' VeaAddr2 is left as Nothing, so the shared check expects it back as "".
        v.VeaName = "Acme School Supply" : v.VeaAddr1 = "12 Main Street" : v.VeaAddr3 = "Suite 4"
        v.VeaCity = "Springfield" : v.VeaState = "OR" : v.VeaZip = "97477-1234"
        v.VeaComment = "Remit to lockbox" : v.VeaType = "RM" : v.VeaParmData = "NET30"
        v.VeaAuditDate = Jan1 : v.VeaAuditId = "OPS1" : v.VeaAuditTime = Time1
        Return v
    End Function

    Private Shared Function NewConversionDet() As GLDSYS.D_CONVERSION_DET
        Dim d As New GLDSYS.D_CONVERSION_DET(Nothing)
        ' DcdDistNo, DcdYearNo and DcdConvId repeat the key. HP writes both copies, while QDBI
        ' writes the key once and must rebuild the repeat from it.
        d.DcdDiNo = "05" : d.DcdYrNo = "24" : d.DcdCnvId = "CONV01"
        d.DcdDistNo = "05" : d.DcdYearNo = "24" : d.DcdConvId = "CONV01"
        d.DcdAcctclass = "01-1000-0000-1110" : d.DcdAction = "S" : d.DcdAmtRule = "P" : d.DcdRfuFlag2 = "XY"
        ' New(Nothing) makes six slots for each of the three parallel arrays (indexes 0-5), and
        ' every slot is filled here.
        For i As Integer = 0 To 5
            d.DcdToAcctclass(i) = "01-2000-0000-11" & i : d.DcdToPercent(i) = Percents(i) : d.DcdToRfuFlag(i) = "R" & i
        Next
        d.DcdAuditId = "OPS1" : d.DcdAuditDate = Jan1 : d.DcdAuditTime = Time1
        Return d
    End Function

    Private Shared Function NewWarrant() As GLDSYS.WARRANT
        ' An amount of 1234567654321.23 fills all 15 digits of S9(13)V99, and each of its digits
        ' lies between 1 and 7.
        Return New GLDSYS.WARRANT(Nothing) With {.No = "W0012345", .DiNo = "05", .YrNo = "24", .DatePaid = Jan1,
            .DateStamp = Jan1, .Amount = 1234567654321.23, .AuditDate = Jan1, .AuditTime = Time1, .ProcessDate = Jan1,
            .ProcessTime = Time1}
    End Function

    Private Shared Sub AssertSameVendorAddr(ByVal e As GLDSYS.D_VENDOR_ADDR, ByVal a As GLDSYS.D_VENDOR_ADDR)
        ' VeaAddr2 is compared against "" instead of the expected record's Nothing, because a
        ' Nothing field is written as blanks and reads back empty.
        Assert.Equal({e.VeaDiNo, e.VeaVeNo, e.VeaAddrNo, e.VeaDist, e.VeaVendor, e.VeaName, e.VeaAddr1, "", e.VeaAddr3,
                      e.VeaCity, e.VeaState, e.VeaZip, e.VeaComment, e.VeaType, e.VeaParmData, e.VeaAuditId},
                     {a.VeaDiNo, a.VeaVeNo, a.VeaAddrNo, a.VeaDist, a.VeaVendor, a.VeaName, a.VeaAddr1, a.VeaAddr2, a.VeaAddr3,
                      a.VeaCity, a.VeaState, a.VeaZip, a.VeaComment, a.VeaType, a.VeaParmData, a.VeaAuditId})
        Assert.Equal(e.VeaAuditDate, a.VeaAuditDate)
        Assert.Equal(e.VeaAuditTime, a.VeaAuditTime)
    End Sub

    Private Shared Sub AssertSameConversionDet(ByVal e As GLDSYS.D_CONVERSION_DET, ByVal a As GLDSYS.D_CONVERSION_DET)
        Assert.Equal({e.DcdDiNo, e.DcdYrNo, e.DcdCnvId, e.DcdAcctclass, e.DcdAction, e.DcdAmtRule, e.DcdRfuFlag2, e.DcdAuditId},
                     {a.DcdDiNo, a.DcdYrNo, a.DcdCnvId, a.DcdAcctclass, a.DcdAction, a.DcdAmtRule, a.DcdRfuFlag2, a.DcdAuditId})
        ' The arrays are compared whole, so both their length and every slot must survive the
        ' round trip.
        Assert.Equal(e.DcdToAcctclass, a.DcdToAcctclass)
        Assert.Equal(e.DcdToPercent, a.DcdToPercent)
        Assert.Equal(e.DcdToRfuFlag, a.DcdToRfuFlag)
        Assert.Equal(e.DcdAuditDate, a.DcdAuditDate)
        Assert.Equal(e.DcdAuditTime, a.DcdAuditTime)
    End Sub

    <Fact>
    Public Sub VendorAddressAndConversionDetailWriteAndReadBackInBothLayouts()
        Dim vendor As GLDSYS.D_VENDOR_ADDR = NewVendorAddr()
        Dim hp As String = vendor.AsString("HP")
        Assert.Equal(GLDSYS.D_VENDOR_ADDR.GetSize("HP"), hp.Length)
        Assert.Equal("05" & "004711" & "01" & "05" & "004711" & "Acme School Supply" & Space(12), hp.Substring(0, 48))
        ' The HP record ends with 12 bytes: the COMP date, the 4-byte audit id, then the COMP
        ' time. QDBI (below) writes the same three as 8 date digits, the id padded to 8 and the
        ' time as 8 decimal digits.
        Assert.Equal(Jan1Comp & "OPS1" & Time1Comp, hp.Substring(270))
        AssertSameVendorAddr(vendor, vendor.FromString(hp, "HP"))
        Dim qdbi As String = vendor.AsString("QDBI")
        Assert.Equal(GLDSYS.D_VENDOR_ADDR.GetSize("QDBI"), qdbi.Length)
        Assert.Equal("005" & "004711" & "01" & "Acme School Supply" & Space(12), qdbi.Substring(0, 41))
        Assert.Equal("20000101OPS1    16909060", qdbi.Substring(263))
        AssertSameVendorAddr(vendor, vendor.FromString(qdbi, "QDBI"))

        Dim detail As GLDSYS.D_CONVERSION_DET = NewConversionDet()
        hp = detail.AsString("HP")
        Assert.Equal(GLDSYS.D_CONVERSION_DET.GetSize("HP"), hp.Length)
        Assert.Equal("0524CONV010524CONV0101-1000-0000-1110", hp.Substring(0, 37))
        ' Bytes 304-307 are the first DcdToPercent. 12.3456 packs to 01 23 45 6C, with the sign
        ' nibble C for plus.
        Assert.Equal(Chr(&H1) & Chr(&H23) & Chr(&H45) & Chr(&H6C), hp.Substring(304, 4))
        Dim back As GLDSYS.D_CONVERSION_DET = detail.FromString(hp, "HP")
        AssertSameConversionDet(detail, back)
        Assert.Equal({"05", "24", "CONV01"}, {back.DcdDistNo, back.DcdYearNo, back.DcdConvId})
        qdbi = detail.AsString("QDBI")
        Assert.Equal(GLDSYS.D_CONVERSION_DET.GetSize("QDBI"), qdbi.Length)
        ' The QDBI key is the district widened to three ("005"), the year widened to four ("24"
        ' becomes "2024") and the id. That is 3 + 4 + 6 = 13 characters before the account class.
        Assert.Equal("0052024CONV0101-1000-0000-1110", qdbi.Substring(0, 30))
        ' QDBI percents are a sign and seven digits with the decimals implied. 12.3456 is written
        ' +0123456 and 23.4567 is written +0234567.
        Assert.Equal("+0123456+0234567", qdbi.Substring(367, 16))
        AssertSameConversionDet(detail, detail.FromString(qdbi, "QDBI"))

        ' Through the interface, as a generic caller holds a record.
        Dim record As IMasterfileRetriever = detail
        ' Through the interface, ObjectToString on the record itself must give exactly what
        ' AsString gives, and StringToObject must rebuild an equal record.
        For Each fmt As String In {"HP", "QDBI"}
            Dim text As String = record.ObjectToString(record, fmt)
            Assert.Equal(detail.AsString(fmt), text)
            AssertSameConversionDet(detail, CType(record.StringToObject(text, fmt), GLDSYS.D_CONVERSION_DET))
        Next
    End Sub

    <Fact>
    Public Sub DistrictsAndYearsWidenInQdbiAndNarrowBack()
        Dim w As GLDSYS.WARRANT = NewWarrant()
        ' Both years test the widening: "24" is written 2024 and "97" is written 1997. Each comes
        ' back two wide in both layouts.
        For Each year As String In {"24", "97"}
            w.DiNo = "05" : w.YrNo = year
            Dim qdbi As String = w.AsString("QDBI")
            ' The key starts after the 8-character warrant number, at offset 8 in both layouts.
            Assert.Equal("005" & If(year = "24", "2024", "1997"), qdbi.Substring(8, 7))
            Dim hp As String = w.AsString("HP")
            Assert.Equal("05" & year, hp.Substring(8, 4))
            For Each back As GLDSYS.WARRANT In {w.FromString(qdbi, "QDBI"), w.FromString(hp, "HP")}
                Assert.Equal({"05", year, "W0012345"}, {back.DiNo, back.YrNo, back.No})
            Next
        Next
    End Sub

    <Fact>
    Public Sub WarrantAmountsAreSignedAndDatesAndTimesBinaryInHp()
        Dim w As GLDSYS.WARRANT = NewWarrant()
        ' S9(13)V99 COMP-3: fifteen digits and the sign nibble, C for plus and D for minus.
        For Each sign As Integer In {1, -1}
            w.Amount = sign * 1234567654321.23
            Dim hp As String = w.AsString("HP")
            Assert.Equal(Jan1Comp, hp.Substring(12, 4))
            ' The 15 digits 123456765432123 pack two per byte. The last byte holds the digit 3 and
            ' then the sign nibble, giving &H3C for plus and &H3D for minus.
            Assert.Equal(Chr(&H12) & Chr(&H34) & Chr(&H56) & Chr(&H76) & Chr(&H54) & Chr(&H32) & Chr(&H12) &
                         Chr(If(sign > 0, &H3C, &H3D)), hp.Substring(68, 8))
            ' At HP offset 106 come the COMP audit date, four blanks, and then the COMP audit
            ' time.
            Assert.Equal(Jan1Comp & Space(4) & Time1Comp, hp.Substring(106, 12))
            Dim qdbi As String = w.AsString("QDBI")
            Assert.Equal("20000101", qdbi.Substring(15, 8))
            ' QDBI writes the amount as a sign and fifteen digits with the two decimals implied:
            ' 1234567654321.23 becomes +123456765432123.
            Assert.Equal(If(sign > 0, "+", "-") & "123456765432123", qdbi.Substring(78, 16))
            For Each back As GLDSYS.WARRANT In {w.FromString(hp, "HP"), w.FromString(qdbi, "QDBI")}
                Assert.Equal(w.Amount, back.Amount)
                Assert.Equal({Jan1, Jan1, Jan1}, {back.DatePaid, back.AuditDate, back.ProcessDate})
                Assert.Equal({Time1, Time1}, {back.AuditTime, back.ProcessTime})
            Next
        Next
    End Sub

    <Fact>
    Public Sub FieldsKeepTheirWidthsAndTooLongTextIsCut()
        ' Each character one byte: the interchange rule record is 104 bytes in HP, 119 in QDBI.
        Assert.Equal({104, 119}, {GLDSYS.M_IC_RULE.GetSize("HP"), GLDSYS.M_IC_RULE.GetSize("QDBI")})
        ' The 35-character description is longer than its 30-character field, so it must be cut.
        Dim rule As New GLDSYS.M_IC_RULE(Nothing) With {.IcrlDiNo = "05", .IcrlYrNo = "24", .IcrlRuleId = "IC01",
            .IcrlDesc = "Interfund transfer of payroll costs", .IcrlAuditDate = Jan1, .IcrlAuditTime = Time1, .IcrlAuditId = "OPS1"}
        Dim hp As String = rule.AsString("HP")
        Assert.Equal(104, hp.Length)
        ' The HP record adds up to 104: key 4, rule id padded to 8, description cut to 30, 50
        ' blanks, COMP date 4, COMP time 4 and audit id 4.
        Assert.Equal("0524IC01    Interfund transfer of payroll " & Space(50) & Jan1Comp & Time1Comp & "OPS1", hp)
        Dim qdbi As String = rule.AsString("QDBI")
        Assert.Equal(119, qdbi.Length)
        ' The QDBI description starts at 15 = a 3-wide district, a 4-wide year and the 8-wide rule
        ' id.
        Assert.Equal("Interfund transfer of payroll ", qdbi.Substring(15, 30))
        For Each back As GLDSYS.M_IC_RULE In {rule.FromString(hp, "HP"), rule.FromString(qdbi, "QDBI")}
            ' The cut text ends in a blank, and it reads back without it, so trailing blanks are
            ' trimmed on read.
            Assert.Equal({"05", "24", "IC01", "Interfund transfer of payroll", "OPS1"},
                         {back.IcrlDiNo, back.IcrlYrNo, back.IcrlRuleId, back.IcrlDesc, back.IcrlAuditId})
            Assert.Equal(Jan1, back.IcrlAuditDate)
            Assert.Equal(Time1, back.IcrlAuditTime)
        Next
    End Sub

    <Fact>
    Public Sub NothingFieldsAreWrittenBlankAndReadBackEmpty()
        Dim empty As New GLDSYS.D_VENDOR_ADDR(Nothing)
        Dim qdbi As String = empty.AsString("QDBI")
        ' An empty QDBI record is 263 blanks of text, zeros for the date, 8 blanks for the audit
        ' id and zeros for the time.
        Assert.Equal(Space(263) & "00000000" & Space(8) & "00000000", qdbi)
        Dim back As GLDSYS.D_VENDOR_ADDR = empty.FromString(qdbi, "QDBI")
        ' Blank text reads back as "", a zero date as Date.MinValue and a zero time as 0.
        Assert.Equal({"", "", "", ""}, {back.VeaDiNo, back.VeaName, back.VeaZip, back.VeaAuditId})
        Assert.Equal(Date.MinValue, back.VeaAuditDate)
        Assert.Equal(0, back.VeaAuditTime)
        ' The HP date and time of an empty record are zero bytes, which Mono does not marshal
        ' whole; the text around them is blank.
        Dim hp As String = empty.AsString("HP")
        ' Only the text around the HP date is checked: bytes 0-269 and the audit id at 274-277.
        Assert.Equal(Space(270), hp.Substring(0, 270))
        Assert.Equal(Space(4), hp.Substring(274, 4))
        Assert.Equal("", empty.FromString(hp, "HP").VeaName)
    End Sub

    <Fact>
    Public Sub FormatNameIgnoresCaseAndBlanksAndAnyOtherNameIsHp()
        Dim detail As GLDSYS.D_CONVERSION_DET = NewConversionDet()
        ' The format name is trimmed and compared without case. A name that is not QDBI, such as
        ' "MPE", writes the HP layout.
        Assert.Equal(detail.AsString("QDBI"), detail.AsString(" qdbi "))
        Assert.Equal(detail.AsString("HP"), detail.AsString("MPE"))
    End Sub

    <Fact>
    Public Sub RecordWithoutItsArraysFailsInBothLayouts()
        ' Only New(dummy) creates the six-slot arrays; a default record has none to write.
        Dim bare As New GLDSYS.D_CONVERSION_DET
        ' The default constructor leaves the arrays Nothing, so writing fails in either layout
        ' whatever scalar fields are set.
        bare.DcdDiNo = "05"
        For Each fmt As String In {"HP", "QDBI"}
            Assert.ThrowsAny(Of Exception)(Function() bare.AsString(fmt))
        Next
    End Sub

    <Fact>
    Public Sub MergedArrayFieldsKeepTheirSizeForTheDataSetBuilder()
        ' The test reads the ArraySize attribute of three array fields.
        For Each f As Reflection.FieldInfo In {GetType(GLDSYS.D_CONVERSION_DET).GetField("DcdToAcctclass"),
                                               GetType(GLDSYS.D_SHIP_ADDRESS).GetField("DsdShipText"),
                                               GetType(GLDSYS.TEN99_MISC_ADDTL).GetField("TnmaAmount")}
            Dim size As ArraySizeAttribute = CType(Attribute.GetCustomAttribute(f, GetType(ArraySizeAttribute)), ArraySizeAttribute)
            Assert.NotNull(size)
            ' TnmaAmount must report 19 and the other two must report 5.
            Assert.Equal(If(f.Name = "TnmaAmount", 19, 5), size.ArraySize)
        Next
    End Sub

    ''' <summary>
    ''' D_ACCOUNT_SUM reads MSSQL, like QDBI, as its zoned layout, so it writes and sizes that
    ''' layout under the same name.
    ''' </summary>
    <Fact>
    Public Sub AccountSumWritesAndSizesTheLayoutItReadsUnderEachName()
        ' Only AcsApp is set. The check is that "MSSQL" writes, sizes and reads the same layout as
        ' "QDBI", and that 12345.67 survives the round trip.
        Dim sum As New GLDSYS.D_ACCOUNT_SUM(Nothing)
        sum.AcsApp = 12345.67
        Dim text As String = sum.AsString("MSSQL")
        Assert.Equal(sum.AsString("QDBI"), text)
        Assert.Equal(GLDSYS.D_ACCOUNT_SUM.GetSize("MSSQL"), text.Length)
        Assert.Equal(12345.67, sum.FromString(text, "MSSQL").AcsApp)
    End Sub
End Class
