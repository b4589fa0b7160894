''' <summary>QSSCUSTM records (district, user security) in their layouts.</summary>
Public Class QsscustmTests

    <Fact>
    Public Sub DistrictIsWrittenAndReadBackInBothLayouts()
        Dim district As New QSSCUSTM.DISTRICT(Nothing)
        district.DistNo = "05"
        district.Description = "NORTH VALLEY UNIFIED"
        district.Flags = "YN"

        Dim hp As String = district.AsString("HP")
        Assert.Equal(QSSCUSTM.DISTRICT.GetSize("HP"), hp.Length)
        ' HP puts the two-character district and the description end to end, so the description
        ' starts at offset 2.
        Assert.Equal("05NORTH VALLEY UNIFIED", hp.Substring(0, 22))
        Dim qdbi As String = district.AsString("QDBI")
        Assert.Equal(QSSCUSTM.DISTRICT.GetSize("QDBI"), qdbi.Length)
        ' QDBI gives the district a third, blank position, so the description starts at 3 and the
        ' flags sit at 33, padded to three characters.
        Assert.Equal("05 NORTH", qdbi.Substring(0, 8))
        Assert.Equal("YN ", qdbi.Substring(33, 3))

        For Each layout In {"HP", "QDBI"}
            Dim back = CType(CType(district, IMasterfileRetriever).StringToObject(district.AsString(layout), layout), QSSCUSTM.DISTRICT)
            Assert.Equal("05", back.DistNo)
            Assert.Equal("NORTH VALLEY UNIFIED", back.Description)
            Assert.Equal("YN", back.Flags)
            ' Filler is never set, and it reads back as an empty string in either layout.
            Assert.Equal("", back.Filler)
        Next
    End Sub

    <Fact>
    Public Sub UserSecurityIsAnHpRecordOnly()
        Dim security As New QSSCUSTM.USERSEC1024(Nothing)
        security.Program = "PAYROLL"
        security.Parms = "MENU=7"
        ' The record passed is Nothing, yet the text is that of security, so ObjectToString here
        ' writes the instance it is called on.
        Dim hp As String = CType(security, IMasterfileRetriever).ObjectToString(Nothing, "HP")
        Assert.Equal(1024, hp.Length)
        ' Program is padded to eight characters, so Parms starts at offset 8.
        Assert.Equal("PAYROLL MENU=7", hp.Substring(0, 14))
        Dim back = security.FromString(hp, "HP")
        Assert.Equal("PAYROLL", back.Program)
        Assert.Equal("MENU=7", back.Parms)
        ' QDBI is refused on writing, and on reading when tried on USERSEC with a lowercase name.
        Assert.ThrowsAny(Of Exception)(Function() security.AsString("QDBI"))
        Assert.ThrowsAny(Of Exception)(Function() New QSSCUSTM.USERSEC(Nothing).FromString(hp, "qdbi"))
    End Sub
End Class
