''' <summary>
''' PERPAY records of the types up to M_JOB_CODE: written and read back as a caller
''' would, and the layout rules they rest on. Binary test values keep every byte below &amp;H80 and
''' above 0, since Mono marshals these Ansi char arrays as UTF-8 and stops a field at a NUL.
''' </summary>
Public Class PerpayUpToJobCodeTests

    Private Shared Function Bonus() As PERPAY.M_BONUS_CODE
        Dim b As New PERPAY.M_BONUS_CODE(Nothing)
        b.MbcDiNo = "05" : b.MbcYrNo = "24" : b.MbcCode = "SUMMER" : b.MbcName = "Summer school bonus"
        b.MbcAbbr = "SUMR" : b.MbcRateType = "F" : b.MbcAmount = 12345.67
        b.MbcAuditId = "PAY" : b.MbcAuditDate = #1/1/2000# : b.MbcAuditTime = 16909060
        Return b
    End Function

    Private Shared Function Paycheck() As PERPAY.D_PAY_HISTORY
        Dim p As New PERPAY.D_PAY_HISTORY(Nothing)
        p.PphDiSsn = "05" : p.PphSsn = 123456789 : p.PphYrNo = "24" : p.PphQtNo = "3"
        p.PphWrNo = 4711 : p.PphDatePaid = #1/1/2000# : p.PphRegGross = 12345.67 : p.PphNetPay = 2345.67
        p.PphTaiTaxCc(4) = "CY"
        Return p
    End Function

    <Fact>
    Public Sub BonusCodeAndPaycheckGoOutAndComeBackInBothLayouts()
        For Each fmt As String In {"HP", "QDBI"}
            Dim text As String = Bonus().AsString(fmt)
            Assert.Equal(PERPAY.M_BONUS_CODE.GetSize(fmt), text.Length)
            Dim b As PERPAY.M_BONUS_CODE = New PERPAY.M_BONUS_CODE(Nothing).FromString(text, fmt)
            Assert.Equal({"05", "24", "SUMMER", "Summer school bonus", "SUMR", "F", "PAY"},
                         {b.MbcDiNo, b.MbcYrNo, b.MbcCode, b.MbcName, b.MbcAbbr, b.MbcRateType, b.MbcAuditId})
            Assert.Equal(12345.67, b.MbcAmount, 2)
            Assert.Equal(#1/1/2000#, b.MbcAuditDate)
            Assert.Equal(16909060, b.MbcAuditTime)

            text = Paycheck().AsString(fmt)
            Assert.Equal(PERPAY.D_PAY_HISTORY.GetSize(fmt), text.Length)
            Dim p As PERPAY.D_PAY_HISTORY = New PERPAY.D_PAY_HISTORY(Nothing).FromString(text, fmt)
            Assert.Equal({"05", "24", "3"}, {p.PphDiSsn, p.PphYrNo, p.PphQtNo})
            Assert.Equal({123456789, 4711}, {p.PphSsn, p.PphWrNo})
            Assert.Equal(#1/1/2000#, p.PphDatePaid)
            If fmt = "QDBI" Then
                ' In HP the fields after the zero COMP dates hold NUL bytes, which Mono does not
                ' carry through (see the class summary); in QDBI every field comes back.
                Assert.Equal("CY", p.PphTaiTaxCc(4))
                Assert.Equal(12345.67, p.PphRegGross, 2)
                Assert.Equal(2345.67, p.PphNetPay, 2)
            End If
        Next
        Assert.Equal("0524SUMMERSummer school bonus", Bonus().AsString("HP").Substring(0, 29))
        Assert.Equal("0052024SUMMER", Bonus().AsString("QDBI").Substring(0, 13))
        Assert.Equal("00512345678920243 00004711", Paycheck().AsString("QDBI").Substring(0, 26))
        Assert.Equal("+001234567", Paycheck().AsString("QDBI").Substring(130, 10))

        ' Once through the interface, as the generic masterfile screens call it.
        For Each fmt As String In {"HP", "QDBI"}
            Dim record As IMasterfileRetriever = Bonus()
            Dim text As String = record.ObjectToString(record, fmt)
            Dim back As IMasterfileRetriever = CType(New PERPAY.M_BONUS_CODE(Nothing), IMasterfileRetriever).StringToObject(text, fmt)
            Assert.Equal("Summer school bonus", CType(back, PERPAY.M_BONUS_CODE).MbcName)
            Assert.Equal(text, back.ObjectToString(back, fmt))
        Next
    End Sub

    <Fact>
    Public Sub HpHoldsPackedAndBinaryNumbersAndDates()
        Dim b As PERPAY.M_BONUS_CODE = Bonus()
        Dim hp As String = b.AsString("HP")
        ' S9(5)V99 COMP-3 at 88: four bytes of packed digits, the last nibble the sign.
        Assert.Equal(New String({Chr(&H12), Chr(&H34), Chr(&H56), Chr(&H7C)}), hp.Substring(88, 4))
        ' The audit date is YYYYMMDD and the time a number, both S9(8) COMP: 4 bytes big-endian.
        Assert.Equal(New String({Chr(&H1), Chr(&H31), Chr(&H2D), Chr(&H65)}), hp.Substring(96, 4))
        Assert.Equal(New String({Chr(1), Chr(2), Chr(3), Chr(4)}), hp.Substring(100, 4))
        b.MbcAmount = -12345.67
        hp = b.AsString("HP")
        Assert.Equal(Chr(&H7D), hp(91))
        Assert.Equal(-12345.67, New PERPAY.M_BONUS_CODE(Nothing).FromString(hp, "HP").MbcAmount, 2)
    End Sub

    <Fact>
    Public Sub QdbiHoldsNumbersDatesAndYearsAsCharacters()
        Dim b As PERPAY.M_BONUS_CODE = Bonus()
        b.MbcAmount = -12345.67
        b.MbcYrNo = "99"
        b.MbcAuditDate = Nothing
        Dim q As String = b.AsString("QDBI")
        Assert.Equal("1999", q.Substring(3, 4))
        Assert.Equal("-1234567", q.Substring(91, 8))
        Assert.Equal("00000000", q.Substring(107, 8))
        Assert.Equal("00000001", New PERPAY.M_BONUS_CODE(Nothing) With {.MbcAuditTime = 1}.AsString("QDBI").Substring(115, 8))
        Dim back As PERPAY.M_BONUS_CODE = New PERPAY.M_BONUS_CODE(Nothing).FromString(q, "QDBI")
        Assert.Equal("99", back.MbcYrNo)
        Assert.Equal(-12345.67, back.MbcAmount, 2)
        Assert.Equal(Date.MinValue, back.MbcAuditDate)
        Assert.Equal("20000101", Bonus().AsString("QDBI").Substring(107, 8))
    End Sub

    <Fact>
    Public Sub DistrictNumbersWidenInQdbiAndNarrowBack()
        Dim b As PERPAY.M_BONUS_CODE = Bonus()
        b.MbcDiNo = "5"
        Assert.Equal("005", b.AsString("QDBI").Substring(0, 3))
        Assert.Equal("5 ", b.AsString("HP").Substring(0, 2))
        Assert.Equal("05", New PERPAY.M_BONUS_CODE(Nothing).FromString(b.AsString("QDBI"), "QDBI").MbcDiNo)
        b.MbcDiNo = Nothing
        Assert.Equal("   ", b.AsString("QDBI").Substring(0, 3))
        Assert.Equal("", New PERPAY.M_BONUS_CODE(Nothing).FromString(b.AsString("QDBI"), "QDBI").MbcDiNo)
    End Sub

    <Fact>
    Public Sub TextIsPaddedOrCutToItsFieldAndNothingIsBlank()
        Dim b As PERPAY.M_BONUS_CODE = Bonus()
        b.MbcName = Nothing
        b.MbcStubName = New String("x"c, 35)
        Dim hp As String = b.AsString("HP")
        Assert.Equal(Space(30) & "SUMR    " & New String("x"c, 30) & " ", hp.Substring(10, 69))
        Dim back As PERPAY.M_BONUS_CODE = New PERPAY.M_BONUS_CODE(Nothing).FromString(hp, "HP")
        Assert.Equal("", back.MbcName)
        Assert.Equal(New String("x"c, 30), back.MbcStubName)
    End Sub

    <Fact>
    Public Sub ArrayEntriesKeepTheirSlots()
        ' M_ABT_AC_SCHED: 20 leave groups of 2 after 45 characters, then 12 month flags.
        Dim s As New PERPAY.M_ABT_AC_SCHED(Nothing)
        s.AcsLvgrp(0) = "A1" : s.AcsLvgrp(19) = "Z9" : s.AcsMonthInd(11) = "Y"
        Dim q As String = s.AsString("QDBI")
        Assert.Equal(PERPAY.M_ABT_AC_SCHED.GetSize("QDBI"), q.Length)
        Assert.Equal("A1", q.Substring(45, 2))
        Assert.Equal("Z9", q.Substring(83, 2))
        Assert.Equal("Y", q.Substring(96, 1))
        Dim back As PERPAY.M_ABT_AC_SCHED = New PERPAY.M_ABT_AC_SCHED(Nothing).FromString(q, "QDBI")
        Assert.Equal({"A1", "Z9", "Y"}, {back.AcsLvgrp(0), back.AcsLvgrp(19), back.AcsMonthInd(11)})
        ' M_ABT_AC_RULES: every slot filled, the binary ones with values whose bytes marshal here.
        Dim r As New PERPAY.M_ABT_AC_RULES(Nothing)
        For i As Integer = 0 To 9
            r.AcrRate(i) = 12345.67 : r.AcrCarryover(i) = 1234.56 : r.AcrMax(i) = 23456.71
            r.AcrProbVal(i) = 3456.7 : r.AcrResVal(i) = 45671.23 : r.AcrCalcFte(i) = "F" & i
        Next
        r.AcrMoInd(119) = "X" : r.AcrWorkDay(19) = 31 : r.AcrAuditDate = #1/1/2000# : r.AcrAuditTime = 16909060
        For Each fmt As String In {"HP", "QDBI"}
            Dim text As String = r.AsString(fmt)
            Assert.Equal(PERPAY.M_ABT_AC_RULES.GetSize(fmt), text.Length)
            Dim rb As PERPAY.M_ABT_AC_RULES = New PERPAY.M_ABT_AC_RULES(Nothing).FromString(text, fmt)
            Assert.Equal({12345.67, 45671.23}, {rb.AcrRate(9), rb.AcrResVal(9)})
            Assert.Equal({"F9", "X"}, {rb.AcrCalcFte(9), rb.AcrMoInd(119)})
            Assert.Equal(31, rb.AcrWorkDay(19))
            Assert.Equal(text, rb.AsString(fmt))
        Next
    End Sub

    <Fact>
    Public Sub ArecordWithoutItsArraysOrWithABadNumberThrows()
        ' Made without New(dummy), EalcBalance is Nothing: AsString shows its message and throws.
        Assert.ThrowsAny(Of Exception)(Function() New PERPAY.D_EMP_ABT_LV_CAT().AsString("HP"))
        ' A district that is not a number where D_PAY_DED_EFT reads one.
        Dim text As String = "X" & New PERPAY.D_PAY_DED_EFT(Nothing).AsString("QDBI").Substring(1)
        Assert.ThrowsAny(Of Exception)(Function() New PERPAY.D_PAY_DED_EFT(Nothing).FromString(text, "QDBI"))
    End Sub
    <Fact>
    Public Sub SixWideHpDatesHoldTwoDigitYears()
        Dim evaluation As New PERPAY.D_EMP_EVALUATION(Nothing)
        evaluation.DateStamp = #1/1/2000#
        evaluation.Rating = 258
        evaluation.AuditDate = #1/1/2000#
        evaluation.AuditTime = 16909060
        evaluation.Date1 = #3/14/2001#
        evaluation.Date2 = #12/31/1998#
        Dim hp As String = evaluation.AsString("HP")
        Assert.Contains("010314981231", hp)
        Dim back As PERPAY.D_EMP_EVALUATION = evaluation.FromString(hp, "HP")
        Assert.Equal(#3/14/2001#, back.Date1)
        Assert.Equal(#12/31/1998#, back.Date2)
        Assert.Equal(Date.MinValue, back.Date3)
    End Sub

    ''' <summary>
    ''' In QDBI, a contract distribution written without a district reads back with its key at zero,
    ''' and a contract event's one-digit payroll numbers are zero-filled on the left.
    ''' </summary>
    <Fact>
    Public Sub ContractRecordsKeepTheirNumbersInQdbi()
        Dim distribution As New PERPAY.D_PAY_CONT_DIST(Nothing)
        distribution.DSsn = 123456789
        Dim distributionBack As PERPAY.D_PAY_CONT_DIST = distribution.FromString(distribution.AsString("QDBI"), "QDBI")
        Assert.Equal({0, 123456789}, {distributionBack.DPoskeyDist, distributionBack.DPoskeySsn})
        Dim contractEvent As New PERPAY.D_PAY_CONT_EVENT(Nothing)
        contractEvent.EPayrollBegN = "5" : contractEvent.EPayrollEndN = "7"
        Dim eventBack As PERPAY.D_PAY_CONT_EVENT = contractEvent.FromString(contractEvent.AsString("QDBI"), "QDBI")
        Assert.Equal({"05", "07"}, {eventBack.EPayrollBegN, eventBack.EPayrollEndN})
    End Sub
End Class
