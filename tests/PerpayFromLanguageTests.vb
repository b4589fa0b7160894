''' <summary>
''' PERPAY records of the types from M_LANGUAGE on, and of the odd-named files beside them, written
''' and read back as a caller does. HP binary values are picked so that every byte stays within
''' 1..&amp;H7F, which is all that Mono marshals whole.
''' </summary>
Public Class PerpayFromLanguageTests

    Private Const Amount As Double = 12345.67            ' S9(5)V99 COMP-3: 12 34 56 7C
    Private Const AuditTime As Integer = 16909060        ' S9(8) COMP: 01 02 03 04
    Private Shared ReadOnly AuditDate As Date = #1/1/2000# ' 20000101 = 01 31 2D 65

    ''' <summary>A bonus code with every field set, its arrays filled with the same values.</summary>
    Private Shared Function FilledBonusCode() As PERPAY.M_PC_BONUS_CODE
        Dim code As New PERPAY.M_PC_BONUS_CODE(Nothing)
        code.MpbDiNo = "05"
        code.MpbYrNo = "24"
        code.MpbCode = "LONGEV"
        code.MpbAuditDate = AuditDate
        code.MpbAuditTime = AuditTime
        code.MpbAuditId = "PAY1"
        code.MpbName = "Longevity step bonus"
        code.MpbAbbr = "LONGSTEP"
        code.MpbType = "A"
        code.MpbRule = "R1"
        For i As Integer = 0 To 19
            code.MpbAmount(i) = Amount
            code.MpbLevel(i) = "L" & (i + 1)
            code.MpbLevelBonusCode(i) = "B" & (i + 1)
        Next
        code.MpbProrateFlag = "Y"
        code.MpbLoadPayType = "RG"
        Return code
    End Function

    Private Shared Sub AssertSameBonusCode(ByVal expected As PERPAY.M_PC_BONUS_CODE, ByVal actual As PERPAY.M_PC_BONUS_CODE)
        Assert.Equal(expected.MpbDiNo, actual.MpbDiNo)
        Assert.Equal(expected.MpbYrNo, actual.MpbYrNo)
        Assert.Equal(expected.MpbCode, actual.MpbCode)
        Assert.Equal(expected.MpbAuditDate, actual.MpbAuditDate)
        Assert.Equal(expected.MpbAuditTime, actual.MpbAuditTime)
        Assert.Equal(expected.MpbAuditId, actual.MpbAuditId)
        Assert.Equal(expected.MpbName, actual.MpbName)
        Assert.Equal(expected.MpbAmount(0), actual.MpbAmount(0))
        Assert.Equal(expected.MpbAmount(19), actual.MpbAmount(19))
        Assert.Equal(expected.MpbLevel(19), actual.MpbLevel(19))
        Assert.Equal(expected.MpbLevelBonusCode(9), actual.MpbLevelBonusCode(9))
        Assert.Equal(expected.MpbLoadPayType, actual.MpbLoadPayType)
    End Sub

    ''' <summary>
    ''' The job: a bonus code written in each layout is GetSize long, holds its fields at their
    ''' places, reads back the same, and does so through IMasterfileRetriever too.
    ''' </summary>
    <Fact>
    Public Sub BonusCodeIsWrittenAndReadBackInBothLayouts()
        Dim code As PERPAY.M_PC_BONUS_CODE = FilledBonusCode()

        Dim hp As String = code.AsString("HP")
        Assert.Equal(PERPAY.M_PC_BONUS_CODE.GetSize("HP"), hp.Length)
        Assert.Equal("0524LONGEV", hp.Substring(0, 10))
        Assert.Equal("Longevity step bonus".PadRight(30), hp.Substring(22, 30))
        AssertSameBonusCode(code, code.FromString(hp, "HP"))

        Dim qdbi As String = code.AsString("QDBI")
        Assert.Equal(PERPAY.M_PC_BONUS_CODE.GetSize("QDBI"), qdbi.Length)
        Assert.Equal("0052024LONGEV", qdbi.Substring(0, 13))
        Assert.Equal("Longevity step bonus".PadRight(30), qdbi.Substring(37, 30))
        AssertSameBonusCode(code, code.FromString(qdbi, "QDBI"))

        Dim retriever As IMasterfileRetriever = code
        For Each fmt As String In {"HP", "QDBI"}
            Dim text As String = retriever.ObjectToString(retriever, fmt)
            Assert.Equal(code.AsString(fmt), text)
            AssertSameBonusCode(code, CType(retriever.StringToObject(text, fmt), PERPAY.M_PC_BONUS_CODE))
        Next
    End Sub

    ''' <summary>
    ''' HP keeps amounts as COMP-3 (digits in nibbles, sign in the last) and the audit stamps as
    ''' big-endian COMP; a negative amount keeps its sign through the D nibble.
    ''' </summary>
    <Fact>
    Public Sub HpPacksAmountsAndBinaryAuditStamps()
        Dim code As PERPAY.M_PC_BONUS_CODE = FilledBonusCode()
        code.MpbAmount(1) = -Amount
        Dim hp As String = code.AsString("HP")

        Assert.Equal(New String({Chr(&H1), Chr(&H31), Chr(&H2D), Chr(&H65)}), hp.Substring(10, 4))
        Assert.Equal(New String({Chr(&H1), Chr(&H2), Chr(&H3), Chr(&H4)}), hp.Substring(14, 4))
        Assert.Equal(New String({Chr(&H12), Chr(&H34), Chr(&H56), Chr(&H7C)}), hp.Substring(68, 4))
        Assert.Equal(New String({Chr(&H12), Chr(&H34), Chr(&H56), Chr(&H7D)}), hp.Substring(72, 4))

        Dim back As PERPAY.M_PC_BONUS_CODE = code.FromString(hp, "HP")
        Assert.Equal(-Amount, back.MpbAmount(1))
        Assert.Equal(AuditDate, back.MpbAuditDate)
        Assert.Equal(AuditTime, back.MpbAuditTime)
    End Sub

    ''' <summary>
    ''' QDBI widens the district number to three digits and the year to four, and narrows both
    ''' back to the two that callers keep; its numbers are signed display digits.
    ''' </summary>
    <Fact>
    Public Sub QdbiWidensDistrictAndYearAndNarrowsThemBack()
        Dim code As PERPAY.M_PC_BONUS_CODE = FilledBonusCode()
        code.MpbDiNo = "7"
        code.MpbYrNo = "99"
        Dim qdbi As String = code.AsString("QDBI")

        Assert.Equal("0071999", qdbi.Substring(0, 7))
        Assert.Equal("20000101", qdbi.Substring(13, 8))
        Assert.Equal("+1234567", qdbi.Substring(83, 8))

        Dim back As PERPAY.M_PC_BONUS_CODE = code.FromString(qdbi, "QDBI")
        Assert.Equal("07", back.MpbDiNo)
        Assert.Equal("99", back.MpbYrNo)
        Assert.Equal(Amount, back.MpbAmount(0))
    End Sub

    ''' <summary>
    ''' Text fields left Nothing are written as blanks of their width and read back empty; the
    ''' record keeps its size.
    ''' </summary>
    <Fact>
    Public Sub NothingTextFieldsAreWrittenBlankAndReadBackEmpty()
        Dim code As PERPAY.M_PC_BONUS_CODE = FilledBonusCode()
        code.MpbName = Nothing
        code.MpbLevel(3) = Nothing
        Dim qdbi As String = code.AsString("QDBI")

        Assert.Equal(PERPAY.M_PC_BONUS_CODE.GetSize("QDBI"), qdbi.Length)
        Assert.Equal(Space(30), qdbi.Substring(37, 30))
        Dim back As PERPAY.M_PC_BONUS_CODE = code.FromString(qdbi, "QDBI")
        Assert.Equal("", back.MpbName)
        Assert.Equal("", back.MpbLevel(3))
        Assert.Equal("L5", back.MpbLevel(4))
    End Sub

    ''' <summary>
    ''' A record made without New(dummy) has no arrays: AsString reports and throws instead of
    ''' writing a record (the MsgBox itself throws here, with no display).
    ''' </summary>
    <Fact>
    Public Sub RecordWithoutItsArraysThrows()
        Dim code As New PERPAY.M_PC_BONUS_CODE()
        Assert.ThrowsAny(Of Exception)(Function() code.AsString("QDBI"))
        Assert.ThrowsAny(Of Exception)(Function() New PERPAY.W2REC18().AsString("HP"))
    End Sub

    ''' <summary>
    ''' PER_PAY's FromString is the reverse of its AsString: district number, name, number,
    ''' date and array fields come back as written.
    ''' </summary>
    <Fact>
    Public Sub PersonnelPayrollReadsBackWhatItWrote()
        Dim person As New PERPAY.PER_PAY(Nothing)
        person.DiSsn = "05"
        person.Ssn = 123456789
        person.LastName = "Garcia"
        person.BirthDate = #7/4/1980#
        person.Race(2) = "W"
        person.Fte = 0.75
        Dim qdbi As String = person.AsString("QDBI")
        Assert.Equal(PERPAY.PER_PAY.GetSize("QDBI"), qdbi.Length)
        Assert.Equal("005123456789", qdbi.Substring(0, 12))

        Dim back As PERPAY.PER_PAY = person.FromString(qdbi, "QDBI")
        Assert.Equal("05", back.DiSsn)
        Assert.Equal(123456789, back.Ssn)
        Assert.Equal("Garcia", back.LastName)
        Assert.Equal(#7/4/1980#, back.BirthDate)
        Assert.Equal("W", back.Race(2))
        Assert.Equal(0.75, back.Fte)
    End Sub

    ''' <summary>
    ''' QDBI holds no second key of the audit log, so the record read from it copies the first key
    ''' into the second, the district number narrowed to two digits in both.
    ''' </summary>
    <Fact>
    Public Sub AuditLogReadFromQdbiCopiesItsFirstKeyIntoTheSecond()
        Dim log As New PERPAY.D_AUDIT_LOG(Nothing)
        log.DlogDiNo = "5"
        log.DlogSsn = 123456789
        Dim back As PERPAY.D_AUDIT_LOG = log.FromString(log.AsString("QDBI"), "QDBI")
        Assert.Equal("05", back.DlogDiNo)
        Assert.Equal("05", back.DlogDiNo2)
        Assert.Equal(123456789, back.DlogSsn2)
    End Sub

    ''' <summary>
    ''' QDBI holds no Teltanor district of an absence type either, so it is copied from the
    ''' district that QDBI does hold, narrowed to two digits, and an HP record written next keeps it.
    ''' </summary>
    <Fact>
    Public Sub AbsenceTypeReadFromQdbiKeepsItsDistrictInTheHpLayout()
        Dim absence As New PERPAY.STT_D_ABSENCE_TYPE(Nothing)
        absence.StatSttDiNo = "05"
        Dim back As PERPAY.STT_D_ABSENCE_TYPE = absence.FromString(absence.AsString("QDBI"), "QDBI")
        Assert.Equal("05", back.StatTeltanorDiNo)
        Assert.Equal("05", back.FromString(back.AsString("HP"), "HP").StatTeltanorDiNo)
    End Sub
End Class
