Imports System.Reflection

''' <summary>
''' Budget-development records (class BDEVOL) written and read back in both layouts, as callers
''' do. HP binary values are picked so that every byte lies between &amp;H01 and &amp;H7F: under
''' Mono a char array marshals only up to its first NUL and as UTF-8 (see README), so every
''' COMP, COMP-3 and date field of an HP record under test is set.
''' </summary>
Public Class BdevolTests

    ''' <summary>20000101, as S9(8) COMP the bytes 01 31 2D 65.</summary>
    Private Shared ReadOnly Jan1 As Date = #1/1/2000#
    Private Shared ReadOnly Jan1Comp As String = Bytes(1, &H31, &H2D, &H65)

    ''' <summary>Every public field of the two records is equal, arrays item by item; text Nothing counts as "".</summary>
    Private Shared Sub AssertSameFields(ByVal expected As Object, ByVal actual As Object)
        For Each f As FieldInfo In expected.GetType().GetFields(BindingFlags.Public Or BindingFlags.Instance)
            If f.Name = "Tag" OrElse f.Name = "ExtraData" Then Continue For
            Dim a As Object = f.GetValue(expected), b As Object = f.GetValue(actual)
            If TypeOf a Is Array Then
                Dim aa As Array = CType(a, Array), bb As Array = CType(b, Array)
                For i As Integer = 0 To aa.Length - 1
                    Assert.True(Object.Equals(aa.GetValue(i), bb.GetValue(i)), f.Name & "(" & i & ") read back " & CStr(bb.GetValue(i)))
                Next
            Else
                If f.FieldType Is GetType(String) Then a = If(a, "") : b = If(b, "")
                Assert.True(Object.Equals(a, b), f.Name & ": put in " & CStr(a) & ", read back " & CStr(b))
            End If
        Next
    End Sub

    ''' <summary>An account; its second and pseudo keys equal the first, as the QDBI layout holds only that one.</summary>
    Private Shared Function NewAccount() As BDEVOL.D_ACCOUNT
        Dim acct As New BDEVOL.D_ACCOUNT(Nothing)
        acct.DiNo = "05" : acct.YrNo = "24" : acct.Acctclass = "100-10-6400-000"
        acct.DiNo2 = "05" : acct.YrNo2 = "24" : acct.PseudoDi = "05" : acct.PseudoYr = "24"
        acct.PseudoCode = "PSEUDO01" : acct.Desc = "TEACHER SALARIES" : acct.Status1 = "A" : acct.Status2 = "B"
        acct.StateCode = "ST-1100" : acct.SourceId = "BUDLOAD" : acct.AuditId = "JDOE"
        acct.AuditDate = Jan1 : acct.AuditTime = &H1020304
        For i As Integer = 0 To 9
            acct.Flag(i) = Chr(65 + i)
        Next
        Return acct
    End Function

    Private Shared Function NewBudget() As BDEVOL.D_BUDGET
        Dim bud As New BDEVOL.D_BUDGET(Nothing)
        bud.DiNo = "05" : bud.YrNo = "24" : bud.Model = "01" : bud.Acctclass = "100-10-6400-000"
        bud.DiNo2 = "05" : bud.YrNo2 = "24" : bud.Acctclass2 = "100-10-6400-000"
        bud.DiNo3 = "05" : bud.YrNo3 = "24" : bud.Model3 = "01"
        bud.Line = 12 : bud.Desc = "TEACHERS" : bud.Status1 = "A" : bud.Status2 = "P"
        bud.Amount = 1234567123456.71 : bud.Fte = 123.4567
        bud.SourceId = "BUDLOAD" : bud.AuditId = "JDOE" : bud.AuditDate = Jan1 : bud.AuditTime = &H1020304
        bud.OdoNumber = &H1020305 : bud.Desc2 = "SECOND LINE"
        Return bud
    End Function

    ''' <summary>
    ''' The job: a D_ACCOUNT filled, written in both layouts (fields at their place and width)
    ''' and read back with FromString, and a D_BUDGET through IMasterfileRetriever.
    ''' </summary>
    <Fact>
    Public Sub AccountAndBudgetWriteAndReadBackInBothLayouts()
        Dim acct As BDEVOL.D_ACCOUNT = NewAccount()
        Dim hp As String = acct.AsString("HP")
        Assert.Equal(BDEVOL.D_ACCOUNT.GetSize("HP"), hp.Length)
        Assert.Equal("0524100-10-6400-000     ", hp.Substring(0, 24))
        Assert.Equal("05240524PSEUDO01    TEACHER", hp.Substring(44, 27))
        Assert.Equal("JDOE" & Jan1Comp & Bytes(1, 2, 3, 4) & "ABCDEFGHIJ", hp.Substring(144, 22))
        AssertSameFields(acct, acct.FromString(hp, "HP"))

        Dim qdbi As String = acct.AsString("QDBI")
        Assert.Equal(BDEVOL.D_ACCOUNT.GetSize("QDBI"), qdbi.Length)
        Assert.Equal("0052024100-10-6400-000   ", qdbi.Substring(0, 25))
        Assert.Equal("PSEUDO01" & Space(16) & "TEACHER", qdbi.Substring(57, 31))
        Assert.Equal("JDOE    2000010116909060ABCDEFGHIJ", qdbi.Substring(161, 34))
        AssertSameFields(acct, acct.FromString(qdbi, "QDBI"))

        Dim budget As IMasterfileRetriever = NewBudget()
        For Each fmt As String In {"HP", "QDBI"}
            Dim text As String = budget.ObjectToString(budget, fmt)
            Assert.Equal(BDEVOL.D_BUDGET.GetSize(fmt), text.Length)
            If fmt = "HP" Then
                Assert.Equal("0012TEACHERS", text.Substring(96, 12))
                Assert.Equal("AP" & Bytes(&H12, &H34, &H56, &H71, &H23, &H45, &H67, &H1C) & Bytes(&H12, &H34, &H56, &H7C) &
                             "BUDLOAD JDOE" & Jan1Comp & Bytes(1, 2, 3, 4, 1, 2, 3, 5), text.Substring(130, 38))
            Else
                Assert.Equal("0012TEACHERS", text.Substring(59, 12))
                Assert.Equal("AP+123456712345671+1234567BUDLOAD JDOE    200001011690906016909061", text.Substring(93, 66))
            End If
            Dim back As BDEVOL.D_BUDGET = CType(budget.StringToObject(text, fmt), BDEVOL.D_BUDGET)
            AssertSameFields(budget, back)
            Assert.Equal(text, back.AsString(fmt))
        Next
    End Sub

    ''' <summary>
    ''' Twenty old and new amounts, S9(5)V99 COMP-3 in HP (sign nibble C or D) and a sign and
    ''' seven digits in QDBI, each in its own slot (item i in field i+1), and read back so.
    ''' </summary>
    <Fact>
    Public Sub PackedAmountArraysKeepTheirSlotsAndSigns()
        Dim row As New BDEVOL.D_BEN_ROW_AMT(Nothing)
        row.DiNo = "05" : row.YrNo = "24" : row.DiNo2 = "05" : row.YrNo2 = "24" : row.Row = "01"
        row.AuditId = "JDOE" : row.AuditDate = Jan1 : row.AuditTime = &H1020304
        For i As Integer = 0 To 19
            row.OldFlag(i) = Chr(65 + i) : row.NewFlag(i) = Chr(97 + i)
            row.OldDollar(i) = CDbl(12345.67D + 1000 * i) : row.NewDollar(i) = -row.OldDollar(i)
        Next
        Dim hp As String = row.AsString("HP")
        Assert.Equal(BDEVOL.D_BEN_ROW_AMT.GetSize("HP"), hp.Length)
        Assert.Equal("A" & Bytes(&H12, &H34, &H56, &H7C, &H13, &H34, &H56, &H7C), hp.Substring(10, 1) & hp.Substring(30, 8))
        Assert.Equal("t" & Bytes(&H31, &H34, &H56, &H7D) & "JDOE", hp.Substring(129, 1) & hp.Substring(206, 8))
        AssertSameFields(row, row.FromString(hp, "HP"))
        Dim qdbi As String = row.AsString("QDBI")
        Assert.Equal(BDEVOL.D_BEN_ROW_AMT.GetSize("QDBI"), qdbi.Length)
        Assert.Equal("005202401ABC", qdbi.Substring(0, 12))
        Assert.Equal("+1234567+1334567", qdbi.Substring(29, 16))
        Assert.Equal("-3134567JDOE    ", qdbi.Substring(361, 16))
        AssertSameFields(row, row.FromString(qdbi, "QDBI"))
    End Sub

    ''' <summary>
    ''' COMP counters and times (2 and 4 bytes), COMP dates and COMP-3 totals of D_MDL_CONTROL, read
    ''' back in HP through the compressed-number readers, each item from its own field.
    ''' </summary>
    <Fact>
    Public Sub BinaryCountersDatesAndTotalsOfModelControlReadBack()
        Dim ctl As New BDEVOL.D_MDL_CONTROL(Nothing)
        ctl.DiNo = "05" : ctl.YrNo = "24" : ctl.Model = "01" : ctl.DiNo2 = "05" : ctl.YrNo2 = "24" : ctl.ModelType = "V"
        For i As Integer = 0 To 9
            ctl.Desc(i) = "MODEL " & i : ctl.Counter(i) = &H101 + i : ctl.SourceId(i) = "SRC" & i
            ctl.AuditId(i) = "OP" & i : ctl.AuditDate(i) = Jan1.AddDays(i) : ctl.AuditTime(i) = &H1020304 + i
        Next
        ctl.Expense = 1234567123456.71 : ctl.Revenue = -1234567123456.71 : ctl.Fte = 123.4567
        ctl.AcCount = &H1020304 : ctl.LinkedToModel = "02"
        Dim hp As String = ctl.AsString("HP")
        Assert.Equal(BDEVOL.D_MDL_CONTROL.GetSize("HP"), hp.Length)
        Assert.Equal(Bytes(1, 1, 1, 2), hp.Substring(332, 4))
        Assert.Equal(Bytes(1, &H31, &H2D, &H65, 1, &H31, &H2D, &H66), hp.Substring(472, 8))
        Assert.Equal(Bytes(&H12, &H34, &H56, &H71, &H23, &H45, &H67, &H1D), hp.Substring(560, 8))
        Dim back As BDEVOL.D_MDL_CONTROL = ctl.FromString(hp, "HP")
        AssertSameFields(ctl, back)
    End Sub

    ''' <summary>
    ''' In QDBI a district number is widened to 3 with zeros on the left and a year takes its
    ''' century (00-49 are 20xx, 50-99 are 19xx); both come back 2 wide, and the second key
    ''' that QDBI lacks comes back from the first.
    ''' </summary>
    <Fact>
    Public Sub DistrictNumbersAndYearsWidenInQdbiAndComeBackAsGiven()
        Dim action As New BDEVOL.D_BUDGET_ACTION(Nothing)
        action.DiNo = "05" : action.Model = "01" : action.No = 42
        Dim ctl As New BDEVOL.D_MDL_CONTROL(Nothing)
        ctl.DiNo = "05" : ctl.Model = "01"
        For Each year As String() In {New String() {"24", "2024"}, New String() {"99", "1999"}}
            action.YrNo = year(0) : ctl.YrNo = year(0)
            Dim qdbi As String = action.AsString("QDBI")
            Assert.Equal("005" & year(1) & "01000042", qdbi.Substring(0, 15))
            Dim back As BDEVOL.D_BUDGET_ACTION = action.FromString(qdbi, "QDBI")
            Assert.Equal({"05", year(0), "05", year(0), "01"}, {back.DiNo, back.YrNo, back.DiNo2, back.YrNo2, back.Model2})
            qdbi = ctl.AsString("QDBI")
            Assert.Equal("005" & year(1) & "01", qdbi.Substring(0, 9))
            Dim ctlBack As BDEVOL.D_MDL_CONTROL = ctl.FromString(qdbi, "QDBI")
            Assert.Equal({"05", year(0), "05", year(0)}, {ctlBack.DiNo, ctlBack.YrNo, ctlBack.DiNo2, ctlBack.YrNo2})
        Next
    End Sub

    ''' <summary>
    ''' Nothing and "" text both write blanks of the field's width and read back as ""; a blank
    ''' district and year stay blank, an unset date writes zeros and reads back as no date.
    ''' </summary>
    <Fact>
    Public Sub BlankAndNothingFieldsWriteBlanksAndReadBackEmpty()
        Dim map As New BDEVOL.D_FIELD_MAP(Nothing)
        map.FldVal = "VAL1"
        Dim qdbi As String = map.AsString("QDBI")
        Assert.Equal(Space(9) & "VAL1" & Space(36) & "0000000000000000", qdbi)
        map.DiNo = "" : map.YrNo = "" : map.ReportVal = ""
        Assert.Equal(qdbi, map.AsString("QDBI"))
        Dim back As BDEVOL.D_FIELD_MAP = map.FromString(qdbi, "QDBI")
        Assert.Equal({"", "", "", "VAL1", ""}, {back.DiNo, back.YrNo, back.FldNo, back.FldVal, back.ReportVal})
        Assert.Equal(Date.MinValue, back.AuditDate)
    End Sub

    ''' <summary>
    ''' Error paths: a record made without New(dummy) has no arrays to write, and D_MDL_CONTROL
    ''' can't read a missing string; the record shows the error and throws.
    ''' </summary>
    <Fact>
    Public Sub AnUnsetRecordOrAMissingStringThrows()
        Assert.ThrowsAny(Of Exception)(Function() New BDEVOL.D_ACCOUNT().AsString("HP"))
        Assert.ThrowsAny(Of Exception)(Function() New BDEVOL.D_MDL_CONTROL().AsString("QDBI"))
        Dim ctl As New BDEVOL.D_MDL_CONTROL(Nothing)
        Assert.ThrowsAny(Of Exception)(Function() ctl.FromString(Nothing, "HP"))
    End Sub
End Class
