Imports System.Reflection

''' <summary>
''' Retirement records (class RETSYS) written and read back in both layouts, as callers do.
''' HP binary values are picked so that every byte lies between &amp;H01 and &amp;H7F: under Mono
''' these CharSet.Ansi char arrays travel as UTF-8 C strings, so a byte of &amp;H80 or more and a
''' NUL byte (a zero COMP or COMP-3 field, an empty HP date) do not survive the marshaling.
''' </summary>
Public Class RetsysTests

    ''' <summary>Every public field of the two records is equal; numbers by value.</summary>
    Private Shared Sub AssertSameFields(ByVal expected As Object, ByVal actual As Object, ParamArray skip() As String)
        ' The fields are taken from the expected object's type and read from actual through the
        ' same FieldInfo, so actual must be of that type. Tag and ExtraData are always left out,
        ' along with any names in skip.
        For Each f As FieldInfo In expected.GetType().GetFields(BindingFlags.Public Or BindingFlags.Instance)
            If f.Name = "Tag" OrElse f.Name = "ExtraData" OrElse Array.IndexOf(skip, f.Name) >= 0 Then Continue For
            Dim a As Object = f.GetValue(expected), b As Object = f.GetValue(actual)
            ' Arrays are compared by length and then slot by slot, so a failure names the field
            ' and its index, for example DprMaxAmount(2).
            If TypeOf a Is Array Then
                Dim aa As Array = CType(a, Array), bb As Array = CType(b, Array)
                Assert.Equal(aa.Length, bb.Length)
                For i As Integer = 0 To aa.Length - 1
                    AssertSameValue(f.Name & "(" & i & ")", aa.GetValue(i), bb.GetValue(i))
                Next
            Else
                AssertSameValue(f.Name, a, b)
            End If
        Next
    End Sub

    Private Shared Sub AssertSameValue(ByVal name As String, ByVal a As Object, ByVal b As Object)
        ' A text field left Nothing is written as blanks and read back as "".
        Dim same As Boolean
        ' If either side is a string, both sides are compared as text with Nothing taken as "". A
        ' Nothing on one side then equals an empty string on the other.
        If TypeOf a Is String OrElse TypeOf b Is String Then
            same = (If(CStr(a), "") = If(CStr(b), ""))
        ElseIf TypeOf a Is Date OrElse TypeOf a Is Boolean Then
            ' An unset Date is Date.MinValue, which the readers return for an all-zero date, so
            ' Equals is enough here.
            same = Object.Equals(a, b)
        Else
            ' Every other value is converted to Decimal, so a Decimal rate and a Double amount are
            ' both compared by numeric value. CDec(Nothing) is 0, so an unset number equals a zero
            ' read back.
            same = (CDec(a) = CDec(b))
        End If
        Assert.True(same, name & ": put in " & CStr(a) & ", read back " & CStr(b))
    End Sub

    Private Shared Function PersRates() As RETSYS.D_PERS_RATES
        Dim r As New RETSYS.D_PERS_RATES(Nothing)
        r.DprDiNo = "05" : r.DprDistNo = "05"      ' QDBI keeps one district field for both
        r.DprRateId = "PERS" : r.DprRateIdType = "CR"
        r.DprBeginDate = New Date(2000, 1, 1) : r.DprEndDate = New Date(2020, 10, 10)
        ' These values keep every HP byte between &H01 and &H7F. 0.1234567 packs as 12 34 56 7C
        ' and -12345.67 as 12 34 56 7D, the bytes checked at offsets 18 and 22.
        r.DprEeRate = 0.1234567D : r.DprEeDeduct = -12345.67 : r.DprEeMin = 23456.71
        r.DprEeMinFactor = 0.3456712D : r.DprSurvBenRate = 45671.23 : r.DprErRate = 0.5671234D
        ' The array fields are replaced whole with three, three, four and six entries, and
        ' AssertSameFields later compares these lengths too.
        r.DprMaxRateType = {"A1", "B2", "C3"} : r.DprMaxAmount = {12345.67, 23456.71, 34567.12}
        r.DprRfuX36 = "RESERVED TEXT"
        r.DprRevLimitRate = 0.1122334D : r.DprRevLimitRedRate = 0.2233445D
        r.DprRfuRates = {0.1234567D, 0.2345671D, 0.3456712D, 0.4567123D}
        r.DprRfuAmounts = {11111.11, 22222.22, 33333.33, 44444.44, 55555.55, 66666.66}
        ' &H1020304 is written as the S9(8) COMP bytes 01 02 03 04, checked at offset 152.
        r.DprAuditId = "ABCD" : r.DprAuditDate = New Date(1999, 1, 1) : r.DprAuditTime = &H1020304
        Return r
    End Function

    Private Shared Function StrsRates() As RETSYS.D_STRS_RATES
        Dim r As New RETSYS.D_STRS_RATES(Nothing)
        ' District 12 is written as 012 in QDBI.
        r.DsrDiNo = "12" : r.DsrDistNo = "12"
        r.DsrRateId = "STRS" : r.DsrRateIdType = "MR"
        r.DsrBeginDate = New Date(2015, 1, 5) : r.DsrEndDate = New Date(2020, 10, 10)
        r.DsrEeRate = 0.1234567D : r.DsrErNormalRate = 0.2345671D : r.DsrErRedwldRate = 0.3456712D
        ' The negative first max amount checks that an array slot keeps its sign.
        r.DsrMaxRateType = {"X1", "Y2", "Z3"} : r.DsrMaxAmount = {-12345.67, 23456.71, 34567.12}
        r.DsrRfuX36 = "STRS RESERVED"
        r.DsrRfuRates = {0.1111111D, 0.2222222D, 0.3333333D, 0.4444444D, 0.5555555D, 0.6666666D}
        r.DsrRfuAmounts = {11111.11, 22222.22, 33333.33, 44444.44, 55555.55, 66666.66}
        r.DsrAuditId = "WXYZ" : r.DsrAuditDate = New Date(2000, 1, 1) : r.DsrAuditTime = &H1020304
        Return r
    End Function

    <Fact>
    Public Sub RatesRecordsWriteAndReadBackInBothLayouts()
        ' Each layout goes through the same checks: the length equals GetSize, the key prefix is
        ' right, one field sits at a fixed offset, and a field-by-field read back matches.
        For Each fmt As String In {"HP", "QDBI"}
            Dim pers As RETSYS.D_PERS_RATES = PersRates()
            Dim text As String = pers.AsString(fmt)
            Assert.Equal(RETSYS.D_PERS_RATES.GetSize(fmt), text.Length)
            If fmt = "HP" Then
                ' HP writes both districts, two characters each, before the rate id and its type.
                Assert.Equal("0505PERSCR", text.Substring(0, 10))
                Assert.Equal("ABCD", text.Substring(144, 4))
            Else
                ' QDBI starts with the zero-filled district 005, then the rate id, its type, and
                ' the begin date as YYYYMMDD text.
                Assert.Equal("005PERSCR20000101", text.Substring(0, 17))
                ' The four-character audit id sits at 235, padded with blanks to eight.
                Assert.Equal("ABCD    ", text.Substring(235, 8))
                ' The format name is matched regardless of case and surrounding blanks: " qdbi "
                ' gives the same text.
                Assert.Equal(text, pers.AsString(" qdbi "))
            End If
            AssertSameFields(pers, pers.FromString(text, fmt))

            ' STRS goes through IMasterfileRetriever instead, and its read-back record must also
            ' write exactly the same text again.
            Dim rec As IMasterfileRetriever = StrsRates()
            Dim strsText As String = rec.ObjectToString(rec, fmt)
            Assert.Equal(RETSYS.D_STRS_RATES.GetSize(fmt), strsText.Length)
            Assert.Equal(If(fmt = "HP", "1212STRSMR", "012STRSMR20150105"), strsText.Substring(0, If(fmt = "HP", 10, 17)))
            Dim back As IMasterfileRetriever = rec.StringToObject(strsText, fmt)
            AssertSameFields(rec, back)
            Assert.Equal(strsText, back.AsString(fmt))
        Next
    End Sub

    <Fact>
    Public Sub HpPacksRatesAndAmountsAndWritesDatesAndTimesInBinary()
        Dim text As String = PersRates().AsString("HP")
        Assert.Equal(Bytes(&H1, &H31, &H2D, &H65), text.Substring(10, 4))    ' 2000-01-01 = 20000101, S9(8) COMP
        Assert.Equal(Bytes(&H12, &H34, &H56, &H7C), text.Substring(18, 4))   ' EE rate 0.1234567, COMP-3 plus
        Assert.Equal(Bytes(&H12, &H34, &H56, &H7D), text.Substring(22, 4))   ' EE deduct -12345.67, COMP-3 minus
        Assert.Equal(Bytes(&H1, &H2, &H3, &H4), text.Substring(152, 4))      ' audit time, S9(8) COMP
        Dim back As RETSYS.D_PERS_RATES = PersRates().FromString(text, "HP")
        ' The values read back exactly. The field's implied decimal places restore 0.1234567 from
        ' the packed digits 1234567.
        Assert.Equal(-12345.67, back.DprEeDeduct)
        Assert.Equal(0.1234567D, back.DprEeRate)

        Dim qdbi As String = PersRates().AsString("QDBI")
        Assert.Equal("+1234567-1234567", qdbi.Substring(25, 16))             ' the same two, signed digits
    End Sub

    <Fact>
    Public Sub DistrictNumbersAreThreeWideInQdbiAndTheSecondKeyComesFromTheFirst()
        Dim grp As New RETSYS.D_PERS_RATES_GRP(Nothing)
        ' DistNo is set to 99, different from DiNo, to show which of the two QDBI keeps.
        grp.DprgDiNo = "07" : grp.DprgDistNo = "99" : grp.DprgGroup = "G1" : grp.DprgGroupNo = "G9"
        Dim qdbi As String = grp.AsString("QDBI")
        Assert.Equal("007", qdbi.Substring(0, 3))
        Dim back As RETSYS.D_PERS_RATES_GRP = grp.FromString(qdbi, "QDBI")
        Assert.Equal("07", back.DprgDiNo)
        Assert.Equal("07", back.DprgDistNo)     ' QDBI has no field of its own for these two
        ' GroupNo reads back as G1, the Group value, not the G9 that was set.
        Assert.Equal("G1", back.DprgGroupNo)
        Assert.Equal("07G199G9", grp.AsString("HP").Substring(0, 8))   ' HP: DiNo, Group, DistNo, GroupNo
    End Sub

    <Fact>
    Public Sub YearsWidenToFourDigitsInQdbiAndStayTwoInHp()
        Dim t As New RETSYS.D_PERS_TRANS(Nothing)
        ' The SSN is nine-character text here; the years and month are two-digit strings.
        t.DptSsn = "123456789" : t.DptRepYear = "24" : t.DptRepMonth = "06" : t.DptServYear = "93"
        Dim qdbi As String = t.AsString("QDBI")
        Assert.Equal(RETSYS.D_PERS_TRANS.GetSize("QDBI"), qdbi.Length)
        ' In QDBI the report year is widened to 2024, and the month 06 follows right after the
        ' SSN.
        Assert.Equal("123456789202406", qdbi.Substring(0, 15))
        ' The service year 93 is written as 1993 at offset 48.
        Assert.Equal("1993", qdbi.Substring(48, 4))
        Assert.Equal("00000000", qdbi.Substring(126, 8))                      ' the empty audit date
        Dim back As RETSYS.D_PERS_TRANS = t.FromString(qdbi, "QDBI")
        ' The report year comes back two wide, while the service year keeps all four digits.
        Assert.Equal("24", back.DptRepYear)
        Assert.Equal("1993", back.DptServYear)                                ' read back as the full year
        Assert.Equal(Date.MinValue, back.DptAuditDate)

        Dim hp As String = t.AsString("HP")
        ' HP keeps both years at two digits: the report year and month at offset 20, the service
        ' year at 54.
        Assert.Equal("2406", hp.Substring(20, 4))
        Assert.Equal("93", hp.Substring(54, 2))
    End Sub

    <Fact>
    Public Sub BlankAndNothingFieldsGiveBlanksAndZerosOfTheFieldWidth()
        ' Only QDBI here: the HP form of a zero COMP or COMP-3 field is NUL bytes (see above).
        Dim text As String = New RETSYS.D_STRS_RATES(Nothing).AsString("QDBI")
        Assert.Equal(RETSYS.D_STRS_RATES.GetSize("QDBI"), text.Length)
        ' The unset district, rate id and type give nine blanks (3 + 4 + 2), and the unset begin
        ' date gives eight zeros.
        Assert.Equal("         00000000", text.Substring(0, 17))
        ' An unset rate is written with a plus sign and seven zeros.
        Assert.Equal("+0000000", text.Substring(25, 8))
        Dim back As RETSYS.D_STRS_RATES = New RETSYS.D_STRS_RATES(Nothing).FromString(text, "QDBI")
        Assert.Equal("", back.DsrDiNo)
        ' Array text slots left Nothing also read back as empty strings.
        Assert.Equal("", back.DsrMaxRateType(2))
        Assert.Equal(0D, CDec(back.DsrEeRate))
        Assert.Equal(Date.MinValue, back.DsrBeginDate)
        ' Writing the read-back record reproduces the same text, so blanks and zeros survive a
        ' full cycle.
        Assert.Equal(text, back.AsString("QDBI"))
    End Sub

    <Fact>
    Public Sub TheArizonaDetailHasOneLayoutAndEachFieldFitsItsWidth()
        ' Hours worked: S9(3)V99 in a field of 6 (sign, 5 digits) at 108.
        Dim d As New RETSYS.D_RET_AZ_DETAIL(Nothing)
        ' The hours 123.45 become +12345. Pay type 7 and employee type 12 follow as 07 and 12,
        ' giving +123450712 at offset 108.
        d.AzrdHoursWorked = 123.45 : d.AzrdPayType = 7 : d.AzrdEmpType = 12
        Dim text As String = d.AsString("QDBI")
        Assert.Equal(RETSYS.D_RET_AZ_DETAIL.GetSize("QDBI"), text.Length)
        Assert.Equal(text, d.AsString("HP"))                                  ' the one layout for any format
        Assert.Equal(RETSYS.D_RET_AZ_DETAIL.GetSize("HP"), text.Length)
        Assert.Equal("+123450712", text.Substring(108, 10))
        Dim back As RETSYS.D_RET_AZ_DETAIL = d.FromString(text, "QDBI")
        Assert.Equal(123.45, back.AzrdHoursWorked)
        Assert.Equal(12, back.AzrdEmpType)
    End Sub

    <Fact>
    Public Sub RecordsPutTogetherFromSeveralFilesReadBackWhole()
        Dim p As New RETSYS.M_RCA_PSEUDOCODE(Nothing)
        p.MrpPseudoCode = "PSEUDO" : p.MrpSeqNo = "01" : p.MrpAc = "AC" : p.MrpPc = "PC" : p.MrpCc = "CC"
        p.MrpListType = "LT" : p.MrpAuditId = "ABCD" : p.MrpRfu = "RFU"
        p.MrpAuditDate = New Date(2000, 1, 1) : p.MrpAuditTime = &H1020304
        ' Every slot of both arrays is filled, so each entry must keep its own place.
        For i As Integer = 0 To 4 : p.MrpRs(i) = "R" & i : Next
        For i As Integer = 0 To 19 : p.MrpPayType(i) = "P" & i : Next
        For Each fmt As String In {"HP", "QDBI"}
            Dim text As String = p.AsString(fmt)
            Assert.Equal(RETSYS.M_RCA_PSEUDOCODE.GetSize(fmt), text.Length)
            ' The twentieth pay type, P19, is padded to four and sits at offset 102 in both
            ' layouts.
            Assert.Equal("P19 ", text.Substring(102, 4))
            ' Only the HP layout has the reserved field.
            AssertSameFields(p, p.FromString(text, fmt), If(fmt = "HP", "", "MrpRfu"))
        Next
        ' QDBI only: this record's zero rates and dates would be NUL bytes in HP.
        Dim grp As New RETSYS.D_PERS_RATES_GRP(Nothing)
        grp.DprgDiNo = "05" : grp.DprgDistNo = "05" : grp.DprgGroup = "G1" : grp.DprgGroupNo = "G1"
        ' The negative second rate checks that an array entry keeps its sign.
        grp.DprgRfuRates = {0.1234567D, -0.2345671D, 0.3456712D, 0.4567123D}
        ' Fractional max amounts and one date are set; the remaining rates and the audit time stay
        ' zero.
        grp.DprgMaxAmount = {1.5, 2.5, 3.5} : grp.DprgAuditDate = New Date(2000, 1, 1)
        AssertSameFields(grp, grp.FromString(grp.AsString("QDBI"), "QDBI"))
    End Sub

    <Fact>
    Public Sub ARecordMadeWithoutItsArraysFailsToWrite()
        ' Made with the parameterless constructor, the record has no arrays, and writing it fails
        ' in both layouts.
        Dim r As New RETSYS.D_STRS_RATES
        Assert.ThrowsAny(Of Exception)(Function() r.AsString("QDBI"))
        Assert.ThrowsAny(Of Exception)(Function() r.AsString("HP"))
    End Sub
End Class
