Imports LorroZo.TELTANORExceptions

''' <summary>DataSets shaped like, or filled from, records (TELTANORDataConverter and TELTANORDataSet).</summary>
Public Class DataSetTests

    ''' <summary>
    ''' Builds a record through New(Nothing) so its arrays exist, then sets only slots 0 and 4 of
    ''' Udf2. That lets the tests check both the first and the last numbered column of that array.
    ''' </summary>
    Private Shared Function Udf(ByVal id As String) As FASSET.ASSET_UDF
        Dim record As New FASSET.ASSET_UDF(Nothing)
        record.IdNo = id
        record.Udf2(0) = "first"
        record.Udf2(4) = "last"
        record.AuditDate = #1/1/2000#
        Return record
    End Function

    <Fact>
    Public Sub EmptyDataSetHasAColumnPerFieldAndNumberedColumnsForArrays()
        ' The record instance only gives the table its shape. Its values are not copied in, so the
        ' table has columns but no rows.
        Dim table As DataTable = TELTANORDataConverter(Of FASSET.ASSET_UDF).GetEmptyDataSet(Udf("A1"), "UDF").Tables("UDF")
        Assert.Equal(0, table.Rows.Count)
        Assert.Equal(GetType(String), table.Columns("IdNo").DataType)
        Assert.Equal(GetType(Date), table.Columns("AuditDate").DataType)
        Assert.Equal(GetType(String), table.Columns("Udf2_0").DataType)
        ' An array field becomes one column per slot, named by the field, an underscore and the
        ' index. The five Udf2 slots give Udf2_0 through Udf2_4, in that order.
        Assert.Equal({"Udf2_0", "Udf2_1", "Udf2_2", "Udf2_3", "Udf2_4"}, From c As DataColumn In table.Columns Where c.ColumnName.StartsWith("Udf2") Select c.ColumnName)
    End Sub

    <Fact>
    Public Sub EmptyTableGoesIntoAnExistingDataSetAndReplacesOneOnlyWithOverwrite()
        ' The existing DataSet holds an unrelated table next to one that already has the target
        ' name.
        Dim existing As New DataSet()
        existing.Tables.Add(New DataTable("Other"))
        existing.Tables.Add(New DataTable("UDF"))
        ' With overwrite True, the same DataSet object comes back. The unrelated table stays, and
        ' "UDF" now has the record's columns (Udf10_4 is one of them).
        Dim result As DataSet = TELTANORDataConverter(Of FASSET.ASSET_UDF).GetEmptyDataSet(Udf("A1"), "UDF", existing, True)
        Assert.Same(existing, result)
        Assert.True(result.Tables.Contains("Other"))
        Assert.True(result.Tables("UDF").Columns.Contains("Udf10_4"))
        ' Without overwrite, a table of that name makes the call throw a plain Exception carrying
        ' this exact message.
        Dim ex = Assert.Throws(Of Exception)(Function() TELTANORDataConverter(Of FASSET.ASSET_UDF).GetEmptyDataSet(Udf("A1"), "UDF", existing, False))
        Assert.Equal("Table UDF already exist", ex.Message)
    End Sub

    <Fact>
    Public Sub FilledDataSetHasARowPerRecord()
        Dim records() As FASSET.ASSET_UDF = {Udf("A1"), Udf("B2")}
        ' The second audit date carries a time of day and 250 ms. The date column must keep the
        ' full value, not just the day.
        records(1).AuditDate = #1/1/2000 8:30:00 AM#.AddMilliseconds(250)
        Dim table As DataTable = TELTANORDataConverter(Of FASSET.ASSET_UDF).GetAndFillDataSet(records, "UDF").Tables("UDF")
        Assert.Equal(2, table.Rows.Count)
        Assert.Equal("B2", table.Rows(1)("IdNo"))
        Assert.Equal("first", table.Rows(0)("Udf2_0"))
        Assert.Equal("last", table.Rows(0)("Udf2_4"))
        Assert.Equal(#1/1/2000#, table.Rows(0)("AuditDate"))
        Assert.Equal(records(1).AuditDate, table.Rows(1)("AuditDate"))

        Dim existing As New DataSet()
        existing.Tables.Add(New DataTable("UDF"))
        ' Filling works into an existing DataSet the same way: overwrite replaces the "UDF" table,
        ' and the rows come in record order.
        Dim filled As DataSet = TELTANORDataConverter(Of FASSET.ASSET_UDF).GetAndFillDataSet(records, "UDF", existing, True)
        Assert.Equal("A1", filled.Tables("UDF").Rows(0)("IdNo"))
        ' The table is still there after the overwrite, so a second call without overwrite throws.
        Assert.Throws(Of Exception)(Function() TELTANORDataConverter(Of FASSET.ASSET_UDF).GetAndFillDataSet(records, "UDF", existing, False))
    End Sub

    <Fact>
    Public Sub OneElementArrayIsFilledIntoItsNumberedColumn()
        ' Even a one-slot array gets its numbered column, here PpmAuditId_0.
        Dim master As New PERPAY.M_PAYROLL_MASTER(Nothing)
        master.PpmAuditId(0) = "CLERK1"
        Dim table As DataTable = TELTANORDataConverter(Of PERPAY.M_PAYROLL_MASTER).GetAndFillDataSet({master}, "PPM").Tables("PPM")
        Assert.Equal("CLERK1", table.Rows(0)("PpmAuditId_0"))
    End Sub

    <Fact>
    Public Sub DataObjectNameBuildsTheTableOfThatRecordType()
        Dim data As New TELTANORDataSet()
        ' A lower-case "menu.users" builds a table named "USERS" with the record's columns. Both a
        ' record name that does not exist and a name with no part before the dot throw
        ' TELTANORInvalidDataObjectException.
        data.TELTANORDataObjectName = "menu.users"
        Assert.True(data.Tables.Contains("USERS"))
        Assert.True(data.Tables("USERS").Columns.Contains("UserName"))
        Assert.Throws(Of TELTANORInvalidDataObjectException)(Sub() data.TELTANORDataObjectName = "MENU.NOSUCHRECORD")
        Assert.Throws(Of TELTANORInvalidDataObjectException)(Sub() data.TELTANORDataObjectName = "USERS")
    End Sub
End Class
