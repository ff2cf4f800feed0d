' The getter held as IGetter, as the host holds it, against the demo schema of db/mariadb.sh.
Public Class GetterTests
    ' BACKEND_DB points the tests at another server; the default is the demo schema on this machine.
    Private Shared ReadOnly ConnectionString As String = If(Environment.GetEnvironmentVariable("BACKEND_DB"), "server=localhost;database=backend_demo;user=backend;password=backend_pw")
    ''' <summary>
    ''' The builder keeps every other part of the connection string and only changes the password.
    ''' </summary>
    Private Shared ReadOnly WrongPassword As String = New MySql.Data.MySqlClient.MySqlConnectionStringBuilder(ConnectionString) With {.Password = "wrong"}.ConnectionString

    ''' <summary>
    ''' Giving both structure objects makes Obtain fill table rows and column rows. Returning
    ''' IGetter means the tests call through the interface.
    ''' </summary>
    Private Shared Function NewGetter(Optional argConnectionString As String = Nothing) As IGetter
        Return New Getter(If(argConnectionString, ConnectionString), New StructureTable, New StructureRow)
    End Function

    ''' <summary>
    ''' Obtain reads only TableName, so CheckForImport is left at its default.
    ''' </summary>
    Private Shared Function ListOf(ParamArray argNames As String()) As TableList
        Dim ret As New TableList
        For Each name In argNames
            ret.Add(name)
        Next
        Return ret
    End Function

    <Fact>
    Public Sub GetTableListGivesTheBaseTablesWithTheImportFlag()
        ' Passing False sets every item's CheckForImport to False. The query has no ORDER BY, so
        ' the names are sorted before comparing.
        Dim list = NewGetter().GetTableList(ConnectionString, False)
        ' The view VClienteSaldo is left out.
        Assert.Equal({"TCliente", "TDetalle", "TVenta"}, list.Select(Function(t) t.TableName).OrderBy(Function(n) n))
        Assert.All(list, Sub(t) Assert.False(t.CheckForImport))
    End Sub

    <Fact>
    Public Sub AFailedConnectionGivesNothing()
        Dim getter = NewGetter(WrongPassword)
        ' Connect swallows the failed Open, so both methods return Nothing instead of throwing.
        Assert.Null(getter.Obtain(ListOf("TCliente")))
        Assert.Null(getter.GetTableList(WrongPassword))
    End Sub

    <Fact>
    Public Sub ObtainFillsTablasAndColumnas()
        Dim getter = NewGetter()
        Dim ds = getter.Obtain(ListOf("TVenta", "TCliente"))
        ' The COLUMNAS and Keys working tables are cleared before Tables and Rows are added, so
        ' only these two remain, in that order.
        Assert.Equal({getter.Tables, getter.Rows}, ds.Tables.Cast(Of DataTable))
        ' Row 1 is TCliente because rows follow the list's order. TableID, added by AddColumn,
        ' comes out as "cliente": the first character is dropped and the second lowercased.
        Assert.Equal(New Object() {"TCliente", "TCliente", "dbo", "cliente"}, getter.Tables.Rows(1).ItemArray)
        Assert.Equal({"TVenta.fecha", "TVenta.id", "TVenta.total", "TCliente.codigoTCliente", "TCliente.NOMBRE_CLIENTE", "TCliente.saldo"},
                     getter.Rows.Rows.Cast(Of DataRow).Select(Function(r) r("codigotabla") & "." & r("nombre")))
        ' Built without a StructureRow, it gives TABLAS alone.
        Dim tablesOnly As IGetter = New Getter(ConnectionString, New StructureTable)
        ' With Rows Nothing, the column queries are skipped and only Tables goes into the DataSet.
        Assert.Equal({tablesOnly.Tables}, tablesOnly.Obtain(ListOf("TCliente")).Tables.Cast(Of DataTable))
    End Sub

    <Fact>
    Public Sub ColumnsTakeTypeSizesNullabilityOrderAndJavaNames()
        Dim getter = NewGetter()
        getter.Obtain(ListOf("TCliente"))
        ' Looks up one TCliente column by name and reads the listed fields from its row.
        Dim values = Function(name As String) {"tiposql", "escala", "precision", "longitud", "aceptanulo", "orden", "colid", "ExtraTextColumn1", "ExtraTextColumn2", "ExtraTextColumn3", "ExtraTextColumn4"}.Select(Function(column) getter.Rows.fncGetRow(StructureRow.StructureRowColumn.Nombre, name, "TCliente")(column))
        ' varchar has NULL scale and precision, stored as 0. orden is zero-based (1) while colid
        ' keeps MySQL's 2. ExtraTextColumn4 is fncTableID of the table name.
        Assert.Equal(New Object() {"varchar", 0L, 0L, 60L, 0S, 1L, 2L, "nombre_Cliente", "nombreCliente", "nombre_cliente", "cliente"}, values("NOMBRE_CLIENTE"))
        ' decimal(10,2) supplies scale and precision, while the NULL character length becomes 0.
        Assert.Equal(New Object() {"decimal", 2L, 10L, 0L, 1S, 2L, 3L, "saldo", "saldo", "saldo", "cliente"}, values("saldo"))
    End Sub

    <Fact>
    Public Sub OnlyEachTablesNotNullKeyColumnsAreMarked()
        Dim getter = NewGetter()
        getter.Obtain(ListOf("TVenta", "TCliente", "TDetalle"))
        ' DataTable.Select filters the rows, and each match is reported as table.column.
        Dim names = Function(filter As String) getter.Rows.Select(filter).Select(Function(r) r("codigotabla") & "." & r("nombre"))
        ' TDetalle.linea, read after the key codigoTDetalle, stays unmarked.
        Dim keys = {"TVenta.id", "TCliente.codigoTCliente", "TDetalle.codigoTDetalle"}
        ' Keys are looked up per table and read in ordinal order, and the loop exits at "codigo"
        ' plus the table name.
        Assert.Equal(keys, names("esclave = 'True'"))
        ' Each marked key has both procedure directions switched to InputOutput.
        Assert.Equal(keys, names("ProcedureInsertDirection = 'ParameterDirection.InputOutput' AND ProcedureUpdateDirection = 'ParameterDirection.InputOutput'"))
    End Sub

    <Fact>
    Public Sub ObtainRaisesTheProgressEventsInOrder()
        Dim getter = NewGetter()
        Dim events As New List(Of String)
        AddHandler getter.BefforeAddingTable, Sub(t) events.Add("BefforeAddingTable " & t)
        AddHandler getter.BefforeAddingRow, Sub(t, c) events.Add("BefforeAddingRow " & c)
        AddHandler getter.AfterAddingRow, Sub(t, c) events.Add("AfterAddingRow " & c)
        AddHandler getter.AfterAddingTable, Sub(t) events.Add("AfterAddingTable " & t)
        getter.Obtain(ListOf("TDetalle"))
        ' BefforeAddingTable fires before the table row is added. Each column then gets a
        ' Beffore/After pair, and AfterAddingTable fires after key marking.
        Assert.Equal({"BefforeAddingTable TDetalle", "BefforeAddingRow codigoTDetalle", "AfterAddingRow codigoTDetalle",
                      "BefforeAddingRow linea", "AfterAddingRow linea", "AfterAddingTable TDetalle"}, events)
    End Sub

    <Fact>
    Public Sub AFirstTableWithoutColumnsThrows()
        ' TNoExiste comes first and yields no columns, so Rows is still empty and Obtain throws
        ' before reaching TCliente. The check counts the rows of all tables, so a columnless table
        ' listed later would not throw.
        Dim ex = Assert.Throws(Of Exception)(Function() NewGetter().Obtain(ListOf("TNoExiste", "TCliente")))
        Assert.Equal("No tiene columnas que configurar", ex.Message)
    End Sub

    <Fact>
    Public Sub TestConnectionThrowsTheServersMessageOnlyWhenItFails()
        Dim getter As New Getter
        getter.TestConnection(ConnectionString)
        ' A MySqlException is rethrown as a plain Exception carrying only its message, which
        ' matches the exact type Assert.Throws expects.
        Dim ex = Assert.Throws(Of Exception)(Sub() getter.TestConnection(WrongPassword))
        Assert.Contains("Access denied for user 'backend'", ex.Message)
    End Sub

    <Fact>
    Public Sub PreProcessTemplateExpandsCustomVariablesThenTheTableName()
        Dim getter = NewGetter()
        getter.CustomVars = New Dictionary(Of String, String) From {{"<!clase!>", "Dao<!tabla.nombre.pascal!>"}}
        ' "<!clase!>" becomes "Dao<!tabla.nombre.pascal!>" before the table placeholders are
        ' replaced. The case-insensitive Replace then also matches the uppercase placeholder,
        ' giving "OrdenDetalle".
        Assert.Equal("DaoOrdenDetalle ordenDetalle OrdenDetalle", getter.PreProcessTemplate("<!clase!> <!tabla.nombre.camel!> <!TABLA.NOMBRE.PASCAL!>", "ORDEN_DETALLE", ""))
        ' A template that is only whitespace returns "" before any replacement.
        Assert.Equal("", getter.PreProcessTemplate(" ", "ORDEN_DETALLE", ""))
        ' PosProcessTemplate returns its input unchanged.
        Assert.Equal("<!clase!>", getter.PosProcessTemplate("<!clase!>", "ORDEN_DETALLE", ""))
        Assert.Contains("Tabla.Nombre.Pascal=<!tabla.nombre.pascal!>", getter.Definitions())
        ' Returning Nothing from a Char function gives Chr(0).
        Assert.Equal(Chr(0), getter.DefinitionsDelimiter())
    End Sub

    <Fact>
    Public Sub DescribesItsSourceAndNamesFilesByTable()
        ' Getter implements IDisposable, so Using can hold it. This one is built without a
        ' StructureRow.
        Using getter As New Getter(ConnectionString, New StructureTable)
            Dim host As IGetter = getter
            Assert.Equal("MySQLServer 5.0 Personalizado", host.DisplayConnectionSource)
            Assert.Equal("TCliente", host.getFileNameFromTable("", "TCliente"))
            ' Both branches return the table name, whatever the keyword.
            Assert.Equal("TCliente", host.getFileNameFromTable("dao", "TCliente"))
        End Using
    End Sub
End Class
