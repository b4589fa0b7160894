''' <summary>
''' BENMGT records (benefits management) in both layouts, as a caller uses them, and the rules
''' those rest on. Mono's marshaler ends a char array or an ANSI string at its first NUL and
''' carries bytes of &amp;H80 or more up as UTF-8, so every binary (COMP) and packed (COMP-3) value
''' written here in the HP layout has no zero byte and none of &amp;H80 or more: dates in January
''' 2000 (20000101 is &amp;H01312D65), times of &amp;H01020304, packed digits 0-7 in the high nibbles.
''' </summary>
Public Class BenmgtTests

    Private Shared ReadOnly Jan1 As New Date(2000, 1, 1)
    Private Const SafeTime As Integer = &H1020304

    Private Shared Function NewPlan() As BENMGT.M_PLAN_CODE
        Dim p As New BENMGT.M_PLAN_CODE(Nothing)
        p.BpcDist = "05" : p.BpcPlan = "MED1" : p.BpcName = "Blue Shield Medical" : p.BpcNameAbbr = "BLUESHLD"
        p.BpcPayeeName = "Blue Shield of California" : p.BpcAddr1 = "PO Box 272540" : p.BpcCity = "Chico"
        p.BpcState = "CA" : p.BpcZipCode = "95927-2540" : p.BpcSection125 = "Y" : p.BpcPlanType = "M"
        p.BpcDateStart = Jan1 : p.BpcDateEnd = New Date(2000, 1, 26) : p.BpcAuditDate = New Date(2000, 1, 15)
        p.BpcAuditTime = SafeTime : p.BpcAuditId = "HR01" : p.BpcDftLevel = "EMP1"
        ' The QDBI layout has no vendor district: it is read back from the plan's own district.
        p.BpcVeDist = "05" : p.BpcVeNo = "V12345" : p.BpcVdNo = "0042" : p.BpcBillingBasis = "M"
        p.BpcMinBenefit = 1234567 : p.BpcMaxBenefit = 2345675 : p.BpcIncrement = 1111115 : p.BpcMaxBenMulti = "3"
        Return p
    End Function

    Private Shared Function NewDetail() As BENMGT.D_EMP_BEN_DTL
        Dim d As New BENMGT.D_EMP_BEN_DTL(Nothing)
        d.BedDi = "05" : d.BedSsn = "123456789" : d.BedHdrSeq = "0001" : d.BedAuditDate = Jan1
        d.BedAuditTime = SafeTime : d.BedAuditId = "HR01" : d.BedLineNo = "0003" : d.BedPlan = "MED1"
        d.BedLevel = "EMP1" : d.BedOverLevel = "N" : d.BedEmpeAmount = -1234.56 : d.BedEmpeRule = "F"
        d.BedEmprAmount = 23456.71 : d.BedEmprRule = "P" : d.BedEmpeAmtFlag = "Y" : d.BedEmprAmtFlag = "N"
        d.BedFlag1 = "A" : d.BedDatePost = New Date(2000, 1, 20) : d.BedBenRate = 123.4567
        d.BedIncrement = 1234567 : d.BedBenUnits = 34567.12 : d.BedOverUnits = "N"
        Return d
    End Function

    <Fact>
    Public Sub PlanCodeAndBenefitDetailWriteAndReadBackInBothLayouts()
        For Each fmt As String In {"HP", "QDBI"}
            Dim hp As Boolean = (fmt = "HP")
            Dim plan As BENMGT.M_PLAN_CODE = NewPlan()
            Dim text As String = plan.AsString(fmt)
            Assert.Equal(If(hp, 304, 282), BENMGT.M_PLAN_CODE.GetSize(fmt))
            Assert.Equal(BENMGT.M_PLAN_CODE.GetSize(fmt), text.Length)
            Assert.Equal("MED1Blue Shield Medical           BLUESHLD", text.Substring(If(hp, 2, 3), 42))
            Assert.Equal("V12345", text.Substring(If(hp, 228, 247), 6))
            Dim back As BENMGT.M_PLAN_CODE = New BENMGT.M_PLAN_CODE(Nothing).FromString(text, fmt)
            Assert.Equal({plan.BpcDist, plan.BpcPlan, plan.BpcName, plan.BpcPayeeName, plan.BpcCity, plan.BpcZipCode, plan.BpcVeDist, plan.BpcVeNo, plan.BpcAuditId},
                         {back.BpcDist, back.BpcPlan, back.BpcName, back.BpcPayeeName, back.BpcCity, back.BpcZipCode, back.BpcVeDist, back.BpcVeNo, back.BpcAuditId})
            Assert.Equal({plan.BpcDateStart, plan.BpcDateEnd, plan.BpcAuditDate}, {back.BpcDateStart, back.BpcDateEnd, back.BpcAuditDate})
            Assert.Equal({plan.BpcAuditTime, plan.BpcMinBenefit, plan.BpcMaxBenefit, plan.BpcIncrement},
                         {back.BpcAuditTime, back.BpcMinBenefit, back.BpcMaxBenefit, back.BpcIncrement})
            Assert.Equal(text, back.AsString(fmt))

            Dim detail As BENMGT.D_EMP_BEN_DTL = NewDetail()
            text = detail.AsString(fmt)
            Assert.Equal(If(hp, 112, 111), BENMGT.D_EMP_BEN_DTL.GetSize(fmt))
            Assert.Equal(BENMGT.D_EMP_BEN_DTL.GetSize(fmt), text.Length)
            Assert.Equal("1234567890001", text.Substring(3, 13))
            Assert.Equal("0003MED1EMP1N ", text.Substring(If(hp, 28, 40), 14))
            Dim dback As BENMGT.D_EMP_BEN_DTL = New BENMGT.D_EMP_BEN_DTL(Nothing).FromString(text, fmt)
            Assert.Equal({detail.BedDi, detail.BedSsn, detail.BedPlan, detail.BedLevel, detail.BedEmpeRule, detail.BedFlag1},
                         {dback.BedDi, dback.BedSsn, dback.BedPlan, dback.BedLevel, dback.BedEmpeRule, dback.BedFlag1})
            Assert.Equal({detail.BedEmpeAmount, detail.BedEmprAmount, detail.BedBenRate, detail.BedBenUnits},
                         {dback.BedEmpeAmount, dback.BedEmprAmount, dback.BedBenRate, dback.BedBenUnits})
            Assert.Equal({detail.BedAuditDate, detail.BedDatePost}, {dback.BedAuditDate, dback.BedDatePost})
            Assert.Equal({detail.BedAuditTime, detail.BedIncrement}, {dback.BedAuditTime, dback.BedIncrement})
        Next

        ' Once as a caller that holds only the interface.
        Dim rec As IMasterfileRetriever = NewDetail()
        For Each fmt As String In {"HP", "QDBI"}
            Dim text As String = rec.ObjectToString(rec, fmt)
            Dim back As BENMGT.D_EMP_BEN_DTL = CType(rec.StringToObject(text, fmt), BENMGT.D_EMP_BEN_DTL)
            Assert.Equal("MED1", back.BedPlan)
            Assert.Equal(-1234.56, back.BedEmpeAmount)
            Assert.Equal(text, CType(back, IMasterfileRetriever).AsString(fmt))
        Next
    End Sub

    <Fact>
    Public Sub PackedAmountsAndRatesKeepTheirScaleAndSign()
        Dim d As BENMGT.D_EMP_BEN_DTL = NewDetail()
        Dim hp As String = d.AsString("HP")
        ' S9(5)V99 COMP-3 in 4 bytes, the sign in the last nibble (D minus, C plus).
        Assert.Equal(Bytes(&H1, &H23, &H45, &H6D), hp.Substring(42, 4))
        Assert.Equal(Bytes(&H23, &H45, &H67, &H1C), hp.Substring(48, 4))
        ' S9(3)V9(4) rate and S9(7) increment, each 4 bytes.
        Assert.Equal(Bytes(&H12, &H34, &H56, &H7C) & Bytes(&H12, &H34, &H56, &H7C), hp.Substring(62, 8))
        ' QDBI: a sign and the digits, decimals implied; the increment is unsigned.
        Dim q As String = d.AsString("QDBI")
        Assert.Equal("-0123456", q.Substring(54, 8))
        Assert.Equal("+2345671", q.Substring(64, 8))
        Assert.Equal("+12345671234567+3456712", q.Substring(86, 23))
        For Each fmt As String In {"HP", "QDBI"}
            Dim back As BENMGT.D_EMP_BEN_DTL = d.FromString(d.AsString(fmt), fmt)
            Assert.Equal({-1234.56, 23456.71, 123.4567, 34567.12}, {back.BedEmpeAmount, back.BedEmprAmount, back.BedBenRate, back.BedBenUnits})
        Next
    End Sub

    <Fact>
    Public Sub DatesAndTimesAreBinaryInHPAndDigitsInQDBI()
        Dim d As BENMGT.D_EMP_BEN_DTL = NewDetail()
        ' S9(8) COMP: YYYYMMDD as 4 bytes big-endian; the audit time as plain binary.
        Dim hp As String = d.AsString("HP")
        Assert.Equal(Bytes(&H1, &H31, &H2D, &H65, &H1, &H2, &H3, &H4), hp.Substring(16, 8))
        Assert.Equal(Bytes(&H1, &H31, &H2D, &H78), hp.Substring(58, 4))
        Dim q As String = d.AsString("QDBI")
        Assert.Equal("2000010116909060", q.Substring(16, 16))
        Assert.Equal("20000120", q.Substring(78, 8))
        ' An empty date is zeros in QDBI and reads back empty (in HP its zero bytes can't pass
        ' Mono's marshaler).
        d.BedDatePost = Nothing
        q = d.AsString("QDBI")
        Assert.Equal("00000000", q.Substring(78, 8))
        Dim back As BENMGT.D_EMP_BEN_DTL = d.FromString(q, "QDBI")
        Assert.Equal(Date.MinValue, back.BedDatePost)
        Assert.Equal(Jan1, back.BedAuditDate)
    End Sub

    <Fact>
    Public Sub DistrictIsWidenedWithZerosInQDBIOnly()
        Dim p As BENMGT.M_PLAN_CODE = NewPlan()
        p.BpcDist = "5"
        Dim q As String = p.AsString("QDBI")
        Assert.Equal("005MED1", q.Substring(0, 7))
        Assert.Equal("05", p.FromString(q, "QDBI").BpcDist)
        Dim hp As String = p.AsString("HP")
        Assert.Equal("5 MED1", hp.Substring(0, 6))
        Assert.Equal("5", p.FromString(hp, "HP").BpcDist)
        ' A blank district stays blank.
        p.BpcDist = Nothing
        q = p.AsString("QDBI")
        Assert.Equal("   MED1", q.Substring(0, 7))
        Assert.Equal("", p.FromString(q, "QDBI").BpcDist)
    End Sub

    <Fact>
    Public Sub TextIsPaddedOrCutToItsWidthAndNothingIsBlank()
        Dim p As BENMGT.M_PLAN_CODE = NewPlan()
        p.BpcName = "Blue Shield Medical and Dental PPO Plan"   ' 39 characters for 30
        p.BpcAddr1 = Nothing
        p.BpcState = "C"
        For Each fmt As String In {"HP", "QDBI"}
            Dim off As Integer = If(fmt = "HP", 0, 1)
            Dim text As String = p.AsString(fmt)
            Assert.Equal(BENMGT.M_PLAN_CODE.GetSize(fmt), text.Length)
            Assert.Equal("Blue Shield Medical and Dental" & "BLUESHLD", text.Substring(6 + off, 38))
            Assert.Equal(Space(30), text.Substring(74 + off, 30))
            Assert.Equal("C 95927-2540", text.Substring(182 + off, 12))
            Dim back As BENMGT.M_PLAN_CODE = p.FromString(text, fmt)
            Assert.Equal("Blue Shield Medical and Dental", back.BpcName)
            Assert.Equal("", back.BpcAddr1)
            Assert.Equal("C", back.BpcState)
            Assert.Equal("Chico", back.BpcCity)
        Next
    End Sub

    <Fact>
    Public Sub PackagePlanListKeepsItsTwentySlotsInBothLayouts()
        Dim k As New BENMGT.M_PACKAGE_CODE(Nothing)
        k.BpkDist = "05" : k.BpkPackage = "P1" : k.BpkName = "Classified full time"
        k.BpkAuditDate = Jan1 : k.BpkAuditTime = SafeTime
        For i As Integer = 0 To 19
            k.BpkPlan(i) = "PL" & Chr(65 + i)
        Next
        k.BpkPlan(10) = Nothing
        For Each fmt As String In {"HP", "QDBI"}
            Dim first As Integer = If(fmt = "HP", 92, 93)
            Dim text As String = k.AsString(fmt)
            Assert.Equal(BENMGT.M_PACKAGE_CODE.GetSize(fmt), text.Length)
            Assert.Equal("PLA PLB ", text.Substring(first, 8))
            Assert.Equal("PLJ     PLL ", text.Substring(first + 36, 12))
            Assert.Equal("PLT ", text.Substring(first + 76, 4))
            ' The layout named by the argument is the one read.
            Dim back As BENMGT.M_PACKAGE_CODE = CType(CType(k, IMasterfileRetriever).StringToObject(text, fmt), BENMGT.M_PACKAGE_CODE)
            Assert.Equal(20, back.BpkPlan.Length)
            Assert.Equal({"PLA", "PLJ", "", "PLL", "PLT"}, {back.BpkPlan(0), back.BpkPlan(9), back.BpkPlan(10), back.BpkPlan(11), back.BpkPlan(19)})
            Assert.Equal({"05", "P1", "Classified full time"}, {back.BpkDist, back.BpkPackage, back.BpkName})
            Assert.Equal(Jan1, back.BpkAuditDate)
            Assert.Equal(SafeTime, back.BpkAuditTime)
        Next
    End Sub

    <Fact>
    Public Sub MissingStringOrArraysThrow()
        For Each fmt As String In {"HP", "QDBI"}
            ' No record string at all.
            Assert.ThrowsAny(Of Exception)(Function() New BENMGT.M_PLAN_CODE(Nothing).FromString(Nothing, fmt))
            ' A record made without New(dummy) has no arrays to write.
            Dim bare As BENMGT.D_EMP_DED_SCHED
            Assert.ThrowsAny(Of Exception)(Function() bare.AsString(fmt))
        Next
    End Sub
End Class
