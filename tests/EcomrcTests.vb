''' <summary>ECOMRC records (e-commerce suppliers and users) in both layouts.</summary>
Public Class EcomrcTests

    <Fact>
    Public Sub SupplierCrossReferenceIsWrittenAndReadBackInBothLayouts()
        ' District "5" is one digit on purpose, so the QDBI widening and the HP as-given form can
        ' both be checked.
        Dim xref As New ECOMRC.D_ECOM_SUP_XREF(Nothing)
        xref.EcsxId = "SUP001"
        xref.EcsxSupplier = "OFFICE DEPOT"
        xref.EcsxDist = "5"
        xref.EcsxVeNo = 123456
        xref.EcsxSupActiveFlag = "Y"
        xref.EcsxAuditDate = #1/1/2000#
        xref.EcsxAuditTime = 16909060

        Dim qdbi As String = xref.AsString("QDBI")
        Assert.Equal(ECOMRC.D_ECOM_SUP_XREF.GetSize("QDBI"), qdbi.Length)
        ' At offset 48 the QDBI layout holds the district zero-filled to three ("005"), the vendor
        ' number as six digits and then the active flag.
        Assert.Equal("005123456Y", qdbi.Substring(48, 10))
        Dim fromQdbi = CType(CType(xref, IMasterfileRetriever).StringToObject(qdbi, "QDBI"), ECOMRC.D_ECOM_SUP_XREF)
        ' The QDBI district comes back two wide, "05", not as the "5" that was set.
        Assert.Equal("05", fromQdbi.EcsxDist)
        Assert.Equal(123456, fromQdbi.EcsxVeNo)
        Assert.Equal(#1/1/2000#, fromQdbi.EcsxAuditDate)
        Assert.Equal(16909060, fromQdbi.EcsxAuditTime)

        Dim hp As String = xref.AsString("HP")
        Assert.Equal(ECOMRC.D_ECOM_SUP_XREF.GetSize("HP"), hp.Length)
        ' HP writes the district as given, padded with a blank to its width of two.
        Assert.Equal("5 ", hp.Substring(56, 2))
        ' The audit date and time fill the last eight HP bytes. 20000101 as S9(8) COMP is 01 31 2D
        ' 65.
        Assert.Equal(Chr(1) & Chr(&H31) & Chr(&H2D) & Chr(&H65), hp.Substring(hp.Length - 8, 4))
        Dim fromHp = xref.FromString(hp, "HP")
        Assert.Equal("OFFICE DEPOT", fromHp.EcsxSupplier)
        Assert.Equal(123456, fromHp.EcsxVeNo)
        Assert.Equal(#1/1/2000#, fromHp.EcsxAuditDate)
        Assert.Equal(16909060, fromHp.EcsxAuditTime)
    End Sub
End Class
