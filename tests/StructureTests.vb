''' <summary>
''' Checks that StructureTable and StructureRow default their table names to "TABLAS" and
''' "COLUMNAS", take another name through the constructor, and read cells by row index with either
''' an enum member or a column name. The StructureRow tests also fix the column order to the enum,
''' and check that the filter lookups search one table, or every row when the table id is empty,
''' returning the first match or Nothing.
''' </summary>
Public Class StructureTests
    <Fact>
    Public Sub StructureTableReadsValuesByEnumAndByName()
        Dim tables As New StructureTable
        tables.AddColumn("TableID", GetType(String))
        ' The fourth value, venta, is what the TableID lookup below reads back, so it lands in the
        ' added column.
        tables.Rows.Add("TVenta", "Ventas", "dbo", "venta")
        Assert.Equal("TABLAS", tables.TableName)
        Assert.Equal("Ventas", CStr(tables.fncValor(0, StructureTable.StructureTableColumn.nombre)))
        Assert.Equal("venta", CStr(tables.fncValor(0, "TableID")))
        Assert.Equal("OTRAS", New StructureTable("OTRAS").TableName)
    End Sub

    <Fact>
    Public Sub StructureRowHasItsColumnsInEnumOrder()
        Dim rows As New StructureRow
        rows.AddColumn("TableID", GetType(String))
        Assert.Equal("COLUMNAS", rows.TableName)
        ' Added columns must follow the enum-defined ones, and names only have to match ignoring
        ' case.
        Assert.Equal([Enum].GetNames(GetType(StructureRow.StructureRowColumn)).Append("TableID"),
                     rows.Columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName), StringComparer.OrdinalIgnoreCase)
        Assert.Equal("OTRAS", New StructureRow("OTRAS").TableName)
    End Sub

    <Fact>
    Public Sub StructureRowLooksUpByIndexAndByFilter()
        Dim rows As New StructureRow
        For Each table In {"TVenta", "TCliente"}
            ' The first value is what the table argument of the filter lookups matches, Esclave
            ' gets "False", and Nombre becomes nombreTVenta or nombreTCliente.
            rows.Rows.Add(table, Nothing, Nothing, Nothing, "False", "nombre" & table)
        Next
        Assert.Equal("nombreTCliente", CStr(rows.fncGetValue(1, StructureRow.StructureRowColumn.Nombre)))
        ' The lowercase name still resolves, since DataTable column lookup ignores case.
        Assert.Equal("nombreTCliente", CStr(rows.fncGetValue(1, "nombre")))
        ' Within one table, then across all, where the first row matches.
        Assert.Equal("nombreTCliente", CStr(rows.fncGetValue(StructureRow.StructureRowColumn.Esclave, "False", StructureRow.StructureRowColumn.Nombre, "TCliente")))
        ' With an empty table id, row 0 of TVenta matches first.
        Assert.Equal("nombreTVenta", CStr(rows.fncGetValue(StructureRow.StructureRowColumn.Esclave, "False", StructureRow.StructureRowColumn.Nombre, "")))
        Assert.Null(rows.fncGetValue(StructureRow.StructureRowColumn.Esclave, "True", StructureRow.StructureRowColumn.Nombre, "TCliente"))
        Assert.Null(rows.fncGetValue(StructureRow.StructureRowColumn.Esclave, "True", StructureRow.StructureRowColumn.Nombre, ""))
        Assert.Same(rows.Rows(1), rows.fncGetRow(StructureRow.StructureRowColumn.Esclave, "False", "TCliente"))
        Assert.Same(rows.Rows(0), rows.fncGetRow(StructureRow.StructureRowColumn.Esclave, "False", ""))
        Assert.Null(rows.fncGetRow(StructureRow.StructureRowColumn.Esclave, "True", "TCliente"))
        ' Rows that leave the filter column unset are skipped, within one table and across all.
        rows.Rows.Add("TCliente", "c2")
        Assert.Equal("c2", CStr(rows.fncGetValue(StructureRow.StructureRowColumn.CodigoColumna, "c2", StructureRow.StructureRowColumn.CodigoColumna, "TCliente")))
        ' Rows 0 and 1 were given Nothing for CodigoColumna, so row 2 is the first match.
        Assert.Equal("c2", CStr(rows.fncGetValue(StructureRow.StructureRowColumn.CodigoColumna, "c2", StructureRow.StructureRowColumn.CodigoColumna, "")))
        Assert.Same(rows.Rows(2), rows.fncGetRow(StructureRow.StructureRowColumn.CodigoColumna, "c2", "TCliente"))
        Assert.Same(rows.Rows(2), rows.fncGetRow(StructureRow.StructureRowColumn.CodigoColumna, "c2", ""))
    End Sub
End Class
