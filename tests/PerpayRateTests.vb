''' <summary>
''' PERPAY.RATE and PERPAY.TXFIT00, and the rates of the tax table TXAZRET, written and read back
''' as a caller does. HP binary values are picked so that every byte stays within 1..&amp;H7F,
''' which is all that Mono marshals whole; an HP string is read only up to its first NUL here, so
''' the HP records are filled in every numeric field.
''' </summary>
Public Class PerpayRateTests

    Private Const Amount As Double = 12345.67             ' S9(5)V99 COMP-3: 12 34 56 7C
    Private Const BigAmount As Double = 1234567.12        ' S9(7)V99 COMP-3: 12 34 56 71 2C
    Private Const LimitBig As Double = 123456712.34       ' S9(9)V99 COMP-3: 12 34 56 71 23 4C
    Private Const Pct4 As Double = 0.0258                 ' V9(4) COMP: 01 02
    Private Const AuditTime As Integer = 16909060         ' S9(8) COMP: 01 02 03 04
    Private Shared ReadOnly AuditDate As Date = #1/1/2000# ' 20000101 = 01 31 2D 65

    ''' <summary>
    ''' Entry i of a run gets its own value, so that a field read back under another entry's name
    ''' shows, with every packed byte still within 1..&amp;H7F: 12345.00 to 12345.37 in (5, 2) and
    ''' 1234567.10 to 1234567.47 in (7, 2); a percent steps by its last digit.
    ''' </summary>
    Private Shared Function Small(ByVal i As Integer) As Double
        Return CDbl(12345D + (i \ 8) * 0.1D + (i Mod 8) * 0.01D)
    End Function

    Private Shared Function Big(ByVal i As Integer) As Double
        Return CDbl(1234567.1D + (i \ 8) * 0.1D + (i Mod 8) * 0.01D)
    End Function

    Private Shared Function Stepped(ByVal pct As Double, ByVal i As Integer, ByVal unit As Decimal) As Double
        Return CDbl(CDec(pct) + i * unit)
    End Function

    Private Shared Function FilledRate() As PERPAY.RATE
        Dim r As New PERPAY.RATE(Nothing)
        r.DiNo = "05" : r.FyNo = "24" : r.RecType = "BN" : r.SeqNo = 42
        r.Name1 = "DENTAL" : r.BenType1 = "D" : r.PrjType1 = "P" : r.BenNo1 = 7 : r.VdNo1 = 1234
        r.BaseAmt1 = Amount : r.LimitAmt1 = 23456.71 : r.ProjAmt1 = Amount : r.BigLimitOk1 = "Y" : r.LimitBig1 = LimitBig
        r.BaseAmt2 = Small(1) : r.LimitAmt2 = Small(2) : r.ProjAmt2 = Small(3) : r.LimitBig2 = LimitBig : r.Name2 = "VISION"
        r.BaseAmt3 = Small(4) : r.LimitAmt3 = Small(5) : r.ProjAmt3 = Small(6) : r.LimitBig3 = LimitBig
        r.BaseAmt4 = Small(7) : r.LimitAmt4 = Small(8) : r.ProjAmt4 = Small(9) : r.LimitBig4 = LimitBig : r.Rfu4 = "END"
        r.AuditId = "PAY1" : r.AuditDate = AuditDate : r.AuditTime = AuditTime
        Return r
    End Function

    Private Shared Sub AssertSameRate(ByVal expected As PERPAY.RATE, ByVal actual As PERPAY.RATE, ByVal hp As Boolean)
        Assert.Equal(expected.DiNo, actual.DiNo)
        Assert.Equal(expected.FyNo, actual.FyNo)
        Assert.Equal(expected.SeqNo, actual.SeqNo)
        Assert.Equal(expected.Name1, actual.Name1)
        Assert.Equal(expected.VdNo1, actual.VdNo1)
        Assert.Equal(expected.LimitAmt1, actual.LimitAmt1)
        Assert.Equal(expected.ProjAmt4, actual.ProjAmt4)
        Assert.Equal(expected.Name2, actual.Name2)
        Assert.Equal(expected.Rfu4, actual.Rfu4)
        Assert.Equal(expected.AuditDate, actual.AuditDate)
        Assert.Equal(expected.AuditTime, actual.AuditTime)
        Assert.Equal(If(hp, expected.BigLimitOk1, Nothing), actual.BigLimitOk1)
        Assert.Equal(If(hp, expected.LimitBig3, 0), actual.LimitBig3)
    End Sub

    ''' <summary>
    ''' The job for RATE: each layout is GetSize long, holds its fields at their places and reads
    ''' back the same, also through IMasterfileRetriever. Only HP carries BigLimitOk and LimitBig.
    ''' </summary>
    <Fact>
    Public Sub RateIsWrittenAndReadBackInBothLayouts()
        Dim r As PERPAY.RATE = FilledRate()

        Dim hp As String = r.AsString("HP")
        Assert.Equal(PERPAY.RATE.GetSize("HP"), hp.Length)
        Assert.Equal("0524BN000042DENTAL  DP", hp.Substring(0, 22))
        Assert.Equal(Bytes(&H12, &H34, &H56, &H7C), hp.Substring(22, 4))
        Assert.Equal("Y " & Bytes(&H12, &H34, &H56, &H71, &H23, &H4C), hp.Substring(40, 8))
        Assert.Equal("PAY1" & Bytes(1, &H31, &H2D, &H65, 1, 2, 3, 4), hp.Substring(212, 12))
        AssertSameRate(r, r.FromString(hp, "HP"), True)
        Assert.Equal(hp, r.FromString(hp, "HP").AsString("HP"))

        Dim qdbi As String = r.AsString("QDBI")
        Assert.Equal(PERPAY.RATE.GetSize("QDBI"), qdbi.Length)
        Assert.Equal("0052024BN000042DENTAL  DP+1234567+00002345671", qdbi.Substring(0, 45))
        Assert.Equal("PAY1    2000010116909060", qdbi.Substring(271, 24))
        AssertSameRate(r, r.FromString(qdbi, "QDBI"), False)
        Assert.Equal(qdbi, r.FromString(qdbi, "QDBI").AsString("QDBI"))

        Dim retriever As IMasterfileRetriever = r
        For Each fmt As String In {"HP", "QDBI"}
            Dim text As String = retriever.ObjectToString(retriever, fmt)
            Assert.Equal(r.AsString(fmt), text)
            AssertSameRate(r, CType(retriever.StringToObject(text, fmt), PERPAY.RATE), fmt = "HP")
        Next
    End Sub

    ''' <summary>
    ''' A TXFIT00 with every field set. HP needs no zero byte in any field, so its 4-byte COMP
    ''' percents take values above 16; QDBI's 6- and 7-digit percents hold less, so the caller
    ''' gives the percents for the layout.
    ''' </summary>
    Private Shared Function FilledTxfit(ByVal pct6 As Double, ByVal pct7 As Double) As PERPAY.TXFIT00
        Dim t As New PERPAY.TXFIT00(Nothing)
        t.Txfit00EffDate = AuditDate : t.Txfit00AuditDate = AuditDate : t.Txfit00AuditId = "PAY1"
        t.Txfit00Comment = "Federal withholding" : t.Txfit00SupRate = Pct4 : t.Txfit00WhAllow = Amount
        t.Txfit00EicAMin = BigAmount : t.Txfit00EicAMax = BigAmount : t.Txfit00EicAMaxAmt = Amount
        t.Txfit00EicAMinPct = Pct4 : t.Txfit00EicAMaxPct = Pct4
        t.Txfit00EicBMin = BigAmount : t.Txfit00EicBMax = BigAmount : t.Txfit00EicBMaxAmt = Amount
        t.Txfit00EicBMinPct = Pct4 : t.Txfit00EicBMaxPct = Pct4
        t.Txfit002020MAdjust = BigAmount : t.Txfit002020SAdjust = BigAmount : t.Txfit00NeicFlag = "Y"
        t.Txfit00NeicAMin = BigAmount : t.Txfit00NeicAMax = BigAmount : t.Txfit00NeicAMaxAmt = Amount
        t.Txfit00NeicBMin = BigAmount : t.Txfit00NeicBMax = BigAmount : t.Txfit00NeicBMaxAmt = Amount
        t.Txfit00NeicCMin = BigAmount : t.Txfit00NeicCMax = BigAmount : t.Txfit00NeicCMaxAmt = Amount
        t.Txfit00NeicAMinPct = pct6 : t.Txfit00NeicAMaxPct = pct6 : t.Txfit00NeicBMinPct = pct6
        t.Txfit00NeicBMaxPct = pct6 : t.Txfit00NeicCMinPct = pct6 : t.Txfit00NeicCMaxPct = pct6
        t.Txfit00NraFlag = "N" : t.Txfit00NraWageAdj = BigAmount : t.Txfit00NraSupRate = Pct4
        t.Txfit00Nra2020WageAdj = BigAmount : t.Txfit0020WHFlag = "W"
        For i As Integer = 0 To 29
            t.Txfit00MStat(i) = "M" : t.Txfit00Over(i) = Big(i) : t.Txfit00NotOver(i) = Big(29 - i)
            t.Txfit00TaxBase(i) = Small(i) : t.Txfit00TaxPct(i) = Stepped(Pct4, i, 0.0001D)
            t.Txfit0020WSMStat(i) = Chr(65 + i) : t.Txfit0020WSOver(i) = Big(i) : t.Txfit0020WSNotOver(i) = Big(29 - i)
            t.Txfit0020WSTaxBase(i) = Big(i) : t.Txfit0020WSTaxPct(i) = Stepped(pct6, i, 0.000001D)
            t.Txfit0020WSWageExcd(i) = Big(29 - i) : t.Txfit0020WCMStat(i) = "C" : t.Txfit0020WCOver(i) = Big(29 - i)
            t.Txfit0020WCNotOver(i) = Big(i) : t.Txfit0020WCTaxBase(i) = Big(29 - i)
            t.Txfit0020WCTaxPct(i) = Stepped(pct6, i + 30, 0.000001D) : t.Txfit0020WCWageExcd(i) = If(i < 28, Big(i), Small(i))
        Next
        For i As Integer = 0 To 9
            t.Txfit00NraOver(i) = Big(i) : t.Txfit00NraNotOver(i) = Big(9 - i)
            t.Txfit00NraTaxBase(i) = Big(i + 10) : t.Txfit00NraTaxPct(i) = Stepped(pct7, i, 0.000001D)
        Next
        Return t
    End Function

    Private Shared Sub AssertSameTxfit(ByVal expected As PERPAY.TXFIT00, ByVal actual As PERPAY.TXFIT00)
        Assert.Equal(expected.Txfit00EffDate, actual.Txfit00EffDate)
        Assert.Equal(expected.Txfit00Comment, actual.Txfit00Comment)
        Assert.Equal(expected.Txfit00SupRate, actual.Txfit00SupRate)
        Assert.Equal(expected.Txfit00EicBMaxAmt, actual.Txfit00EicBMaxAmt)
        Assert.Equal(CDbl(expected.Txfit00NeicCMaxPct), CDbl(actual.Txfit00NeicCMaxPct))
        Assert.Equal(expected.Txfit00MStat(29), actual.Txfit00MStat(29))
        Assert.Equal(expected.Txfit00Over(0), actual.Txfit00Over(0))
        Assert.Equal(expected.Txfit00TaxBase(17), actual.Txfit00TaxBase(17))
        Assert.Equal(CDbl(expected.Txfit00NraTaxPct(9)), CDbl(actual.Txfit00NraTaxPct(9)))
        Assert.Equal(expected.Txfit0020WSTaxPct(4), actual.Txfit0020WSTaxPct(4))
        Assert.Equal(expected.Txfit0020WCMStat(0), actual.Txfit0020WCMStat(0))
        Assert.Equal(expected.Txfit0020WCWageExcd(29), actual.Txfit0020WCWageExcd(29))
    End Sub

    ''' <summary>
    ''' The job for TXFIT00: each layout is GetSize long (2376 and 4560), holds its fields at
    ''' their places and reads back the same, also through IMasterfileRetriever.
    ''' </summary>
    <Fact>
    Public Sub TaxTableIsWrittenAndReadBackInBothLayouts()
        Dim t As PERPAY.TXFIT00 = FilledTxfit(16.90906, 16.90906)
        Dim hp As String = t.AsString("HP")
        Assert.Equal(PERPAY.TXFIT00.GetSize("HP"), hp.Length)
        Assert.Equal(Bytes(1, &H31, &H2D, &H65, 1, &H31, &H2D, &H65) & "PAY1Federal withholding", hp.Substring(0, 31))
        Assert.Equal(Bytes(1, 2), hp.Substring(42, 2))
        Assert.Equal(Bytes(&H12, &H34, &H56, &H71, &HC), hp.Substring(124, 5))
        Assert.Equal(Bytes(1, 2, 3, 4), hp.Substring(1358, 4))
        AssertSameTxfit(t, t.FromString(hp, "HP"))
        Assert.Equal(hp, t.FromString(hp, "HP").AsString("HP"))

        t = FilledTxfit(0.123456, 1.234567)
        Dim qdbi As String = t.AsString("QDBI")
        Assert.Equal(PERPAY.TXFIT00.GetSize("QDBI"), qdbi.Length)
        Assert.Equal("2000010120000101PAY1    Federal withholding", qdbi.Substring(0, 43))
        Assert.Equal("0258+001234567", qdbi.Substring(54, 14))
        Assert.Equal("M+123456710", qdbi.Substring(193, 11))
        Assert.Equal("1234576", qdbi.Substring(1721, 7))
        Assert.Equal("+001234535", qdbi.Substring(4550, 10))
        AssertSameTxfit(t, t.FromString(qdbi, "QDBI"))
        Assert.Equal(qdbi, t.FromString(qdbi, "QDBI").AsString("QDBI"))

        For Each fmt As String In {"HP", "QDBI"}
            Dim retriever As IMasterfileRetriever = If(fmt = "HP", FilledTxfit(16.90906, 16.90906), t)
            Dim text As String = retriever.ObjectToString(retriever, fmt)
            AssertSameTxfit(CType(retriever, PERPAY.TXFIT00), CType(retriever.StringToObject(text, fmt), PERPAY.TXFIT00))
        Next
    End Sub

    ''' <summary>
    ''' RATE's limit is (5, 2) packed in HP, so a limit above 99999.99 keeps only its last digits
    ''' there and is whole only in LimitBig, while QDBI writes LimitAmt (9, 2) and no LimitBig. QDBI
    ''' also widens the district to three digits and the year to four and narrows them back, and a
    ''' negative HP amount carries the D sign nibble.
    ''' </summary>
    <Fact>
    Public Sub RateLimitWidthsAndCodesDifferByLayout()
        Dim r As PERPAY.RATE = FilledRate()
        r.DiNo = "7" : r.FyNo = "99"
        r.LimitAmt2 = LimitBig : r.BaseAmt3 = -Amount

        Dim hp As String = r.AsString("HP")
        Assert.Equal(Bytes(&H56, &H71, &H23, &H4C), hp.Substring(76, 4))
        Assert.Equal(Bytes(&H12, &H34, &H56, &H7D), hp.Substring(122, 4))
        Dim back As PERPAY.RATE = r.FromString(hp, "HP")
        Assert.Equal(56712.34, back.LimitAmt2)
        Assert.Equal(LimitBig, back.LimitBig2)
        Assert.Equal(-Amount, back.BaseAmt3)

        Dim qdbi As String = r.AsString("QDBI")
        Assert.Equal("0071999", qdbi.Substring(0, 7))
        Assert.Equal("+12345671234", qdbi.Substring(97, 12))
        back = r.FromString(qdbi, "QDBI")
        Assert.Equal("07", back.DiNo)
        Assert.Equal("99", back.FyNo)
        Assert.Equal(LimitBig, back.LimitAmt2)
        Assert.Equal(0, back.LimitBig2)
    End Sub

    ''' <summary>
    ''' TXFIT00's HP widths differ by field: the first table's TaxBase and WCWageExcd_29/_30 are
    ''' 4-byte (5, 2) packed beside 5-byte (7, 2) neighbours, and percents are 2- or 4-byte COMP.
    ''' A Nothing status is written blank and read back empty; a record without its arrays throws.
    ''' </summary>
    <Fact>
    Public Sub TaxTableHpWidthsFollowEachFieldAndNothingIsBlank()
        Dim t As PERPAY.TXFIT00 = FilledTxfit(16.90906, 16.90906)
        t.Txfit00MStat(3) = Nothing : t.Txfit00TaxBase(0) = -Amount
        Dim hp As String = t.AsString("HP")

        Assert.Equal("MMM MM", hp.Substring(94, 6))
        Assert.Equal(Bytes(&H12, &H34, &H56, &H7D, &H12, &H34, &H50, &H1C), hp.Substring(424, 8))
        Assert.Equal(Bytes(&H12, &H34, &H56, &H72, &H2C, &H12), hp.Substring(781, 6))
        Assert.Equal(Bytes(&HC, 1, 2, 3, &H22), hp.Substring(2107, 5))
        Assert.Equal(Bytes(&H12, &H34, &H53, &H4C, &H12, &H34, &H53, &H5C), hp.Substring(2368, 8))
        Dim back As PERPAY.TXFIT00 = t.FromString(hp, "HP")
        Assert.Equal("", back.Txfit00MStat(3))
        Assert.Equal(-Amount, back.Txfit00TaxBase(0))
        Assert.Equal(Small(28), back.Txfit0020WCWageExcd(28))

        Assert.ThrowsAny(Of Exception)(Function() New PERPAY.TXFIT00().AsString("QDBI"))
    End Sub

    ''' <summary>
    ''' TXAZRET writes its five rates with six implied decimals and reads them back with the same.
    ''' </summary>
    <Fact>
    Public Sub ArizonaRatesReadBackWithTheirDecimals()
        Dim t As New PERPAY.TXAZRET(Nothing)
        t.TxazretEffDate = AuditDate : t.TxazretAuditDate = AuditDate
        t.TxazretCeRate = 0.01 : t.TxazretCrRate = 0.1155 : t.TxazretLtdERate = 0.0017
        t.TxazretLtdRRate = 0.000123 : t.TxazretACRRate = 0.999999
        Dim qdbi As String = t.AsString("QDBI")
        Assert.Equal("010000115500001700000123999999", qdbi.Substring(54, 30))
        Dim back As PERPAY.TXAZRET = t.FromString(qdbi, "QDBI")
        Assert.Equal(0.01D, back.TxazretCeRate)
        Assert.Equal(0.1155D, back.TxazretCrRate)
        Assert.Equal(0.0017D, back.TxazretLtdERate)
        Assert.Equal(0.000123D, back.TxazretLtdRRate)
        Assert.Equal(0.999999D, back.TxazretACRRate)
    End Sub
End Class
