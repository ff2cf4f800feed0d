' Reads table and column metadata from a MySQL server's information_schema and loads it into
' caller-supplied structure tables that template processing works from. GetTableList lists the
' base tables of the connection's current database, and Obtain walks a chosen TableList. For each
' table it adds one row to Tables and, when Rows is set, one row per column, then makes a second
' pass that marks non-nullable primary-key columns. Both methods depend on ConnectionString, which
' GetTableList overwrites, and Obtain returns a DataSet holding Tables and Rows. Private helpers
' turn underscore-separated names into camel, Pascal and Java-style identifiers, and
' PreProcessTemplate substitutes custom variables and table-name placeholders into template text.
Imports QuaroVel.Matrix.DBGetter
Imports MySql.Data
Imports MySql.Data.MySqlClient
Imports Torrotra.DeveloperTools

Public Class Getter
    Implements IGetter ,IDisposable


    ''' <summary>
    ''' Obtain raises the Beffore events after it has filled the new row but before adding it, and
    ''' raises the After events once the row is added.
    ''' </summary>
    Public Event AfterAddingRow(ByVal argTableName As String, ByVal newRowName As String) Implements IGetter.AfterAddingRow
    Public Event AfterAddingTable(ByVal argTableName As String) Implements IGetter.AfterAddingTable
    Public Event BefforeAddingRow(ByVal argTableName As String, ByVal newRowName As String) Implements IGetter.BefforeAddingRow
    Public Event BefforeAddingTable(ByVal argTableName As String) Implements IGetter.BefforeAddingTable
#Region "Constructors"
    ''' <summary>
    ''' Without an argument the getter points at information_schema on the local server as root.
    ''' GetTableList replaces this string with its own argument.
    ''' </summary>
    Public Sub New()
        Me.ConnectionString = "server=.;database=information_schema;user=root;password=;"
    End Sub
    Public Sub New(ByVal argConnectionString As String)
        Me.ConnectionString = argConnectionString
    End Sub
    ''' <summary>
    ''' Tables and Rows keep references to the caller's objects. Obtain adds rows to these same
    ''' instances, so the caller sees the results without reading the returned DataSet.
    ''' </summary>
    Public Sub New(ByVal argConnectionString As String, ByRef argTables As DBStructureBuilder.StructureTable)
        Me.ConnectionString = argConnectionString
        Me.Tables = argTables
    End Sub
    Public Sub New(ByVal argConnectionString As String, ByRef argTables As DBStructureBuilder.StructureTable, ByRef argRows As DBStructureBuilder.StructureRow)
        Me.ConnectionString = argConnectionString
        Me.Tables = argTables
        Me.Rows = argRows
    End Sub
#End Region


    ''' <summary>
    ''' Applies ConnectionString to the connection and opens it. Every exception is swallowed and
    ''' turned into False, so callers only learn that the open failed, and they return Nothing.
    ''' </summary>
    Private Function Connect(ByRef objConnection As Object) As Boolean
        objConnection.ConnectionString = Me.ConnectionString
        Try
            objConnection.Open()
            Return True
        Catch ex As MySqlException
            Return False
        Catch ex As System.Exception
            Return False
        End Try
    End Function
#Region "nuevos"
    ''' <summary>
    ''' Shared state: GetTableList assigns it and Obtain reads it through Connect, so Obtain
    ''' connects to whatever GetTableList was last given.
    ''' </summary>
    Public Property ConnectionString As String Implements IGetter.ConnectionString
    Public ReadOnly Property DisplayConnectionSource() As String Implements IGetter.DisplayConnectionSource
        Get
            Return "MySQLServer 5.0 Personalizado"
        End Get
    End Property
    ''' <summary>
    ''' Returns Nothing when the connection cannot be opened. Otherwise it returns one item per base
    ''' table, so views are left out. Each item's CheckForImport is preset to argAutoCheckForImport.
    ''' </summary>
    Public Function GetTableList(argConnectionString As String, Optional ByVal argAutoCheckForImport As Boolean = True) As QuaroVel.Matrix.DBGetter.TableList Implements IGetter.GetTableList
        Dim ret As TableList

        ' Side effect: later calls to Obtain use this connection string.
        Me.ConnectionString = argConnectionString
        Dim objConnection As MySqlConnection = New MySqlConnection(ConnectionString)

        If (Me.Connect(objConnection) = False) Then
            Return Nothing
        End If

        ret = New TableList
        Dim cmd As New MySqlCommand
        ' The schema is taken from the opened connection's current database, so only tables of the
        ' database named in the connection string are listed.
        cmd.CommandText ="SELECT TABLE_NAME AS Name FROM `information_schema`.`TABLES` T WHERE TABLE_TYPE='BASE TABLE' AND TABLE_SCHEMA=@schema"
        cmd.Parameters.AddWithValue("@schema", objConnection.Database)
        cmd.Connection = objConnection

        Dim myDataAdapter As New MySqlDataAdapter
        myDataAdapter.SelectCommand = cmd

        Dim dsTables As New DataSet
        myDataAdapter.Fill(dsTables,"Tablas")

        Dim dr As DataRow
        For Each dr In dsTables.Tables("Tablas").Rows
            ret.Add(dr("Name")).CheckForImport = argAutoCheckForImport
        Next dr
        objConnection.Close()

        Return ret
    End Function
    ''' <summary>
    ''' Returns Nothing when the connection fails. If Tables is Nothing the whole loop is skipped,
    ''' and the result only carries Rows when Rows is set. Column rows are built only when Rows is
    ''' set.
    ''' </summary>
    Public Function Obtain(ByVal objTables As TableList) As System.Data.DataSet Implements IGetter.Obtain
        Dim objConnection As MySqlConnection = New MySqlConnection
        Dim objTable As TableListItem
        Dim cmd As New MySqlCommand
        Dim myDataAdapter As New MySqlDataAdapter
        Dim dsMeta As New DataSet

        If (Me.Connect(objConnection) = False) Then
            Return Nothing
        End If

        Dim drTables, dr As DataRow
        Dim i As Integer

        If (Not IsNothing(Tables)) Then


            ' Adds a TableID column to Tables on each call, ahead of the rows that fill it.
            Tables.AddColumn("TableID", GetType(String))

            For Each objTable In objTables

                drTables = Tables.NewRow

                drTables(DBStructureBuilder.StructureTable.StructureTableColumn.codigotabla) = objTable.TableName
                drTables(DBStructureBuilder.StructureTable.StructureTableColumn.nombre) = objTable.TableName
                ' codigotabla and nombre both hold the table name, and propietario is always "dbo".
                drTables(DBStructureBuilder.StructureTable.StructureTableColumn.propietario) = "dbo"
                ' TableID drops the first character of the table name, so "TCliente" gives
                ' "cliente" (see fncTableID). A name shorter than two characters throws here,
                ' outside any Try.
                drTables("TableID") = fncTableID(objTable.TableName)

                RaiseEvent BefforeAddingTable(objTable.TableName)

                Tables.Rows.Add(drTables)

                ' The same command, adapter and dsMeta are reused for every table. That is why the
                ' parameters and the staging tables are cleared before each fill.
                If (Not IsNothing(Rows)) Then
                    cmd.CommandText = "SELECT TABLE_SCHEMA as basededatos, TABLE_NAME as nombretabla, COLUMN_NAME as name, COLUMN_TYPE as DeclaracionDeColumna, DATA_TYPE as tipo, ORDINAL_POSITION as colid, COLUMN_DEFAULT, IS_NULLABLE as isnullable, DATA_TYPE as tipo, CHARACTER_MAXIMUM_LENGTH as length, NUMERIC_PRECISION as prec, NUMERIC_SCALE as scale, COLUMN_KEY as EsClave   FROM `information_schema`.`COLUMNS` where TABLE_NAME = @tableName and TABLE_SCHEMA = @schema order by ordinal_position"
                    cmd.Parameters.Clear()
                    cmd.Parameters.AddWithValue("@tableName", objTable.TableName)
                    cmd.Parameters.AddWithValue("@schema", objConnection.Database)
                    myDataAdapter.SelectCommand = cmd
                    cmd.Connection = objConnection
                    ' On the first table the COLUMNAS table does not exist yet, and the resulting
                    ' exception is ignored. Later tables clear the previous table's columns so
                    ' that Fill does not append to them.
                    Try
                        dsMeta.Tables("COLUMNAS").Rows.Clear()
                    Catch ex As Exception
                    End Try
                    myDataAdapter.Fill(dsMeta, "COLUMNAS")
                    i = 0
                    ' Column names are used as collection keys, so a repeated name makes Add
                    ' throw. The catch below then logs it and skips that column.
                    Dim _col As New Collection
                    For Each dr In dsMeta.Tables("COLUMNAS").Rows
                        Try
                            _col.Add(dr("name"), CType(dr("name"), String), Nothing, Nothing)
                            Dim drRow As DataRow

                            drRow = Rows.NewRow


                            RaiseEvent BefforeAddingRow(objTable.TableName, System.Convert.ToString(dr("name")))

                            With drRow
                                .Item(DBStructureBuilder.StructureRow.StructureRowColumn.Nombre) = dr("name")
                                ' Every column starts as non-key with Input directions. The
                                ' primary-key pass below switches the qualifying columns to key
                                ' and InputOutput.
                                .Item(DBStructureBuilder.StructureRow.StructureRowColumn.Esclave) = False
                                .Item(DBStructureBuilder.StructureRow.StructureRowColumn.CodigoColumna) = dr("name")
                                .Item(DBStructureBuilder.StructureRow.StructureRowColumn.CodigoTabla) = objTable.TableName
                                ' IS_NULLABLE holds "YES" or "NO", so only "YES" yields True.
                                .Item(DBStructureBuilder.StructureRow.StructureRowColumn.AceptaNulo) = (dr("isnullable") = "YES")

                                ' NULL scale, precision and length, for example the length of an
                                ' INT or the scale of a VARCHAR, are stored as 0.
                                If Not (dr("scale") Is DBNull.Value) Then
                                    .Item(DBStructureBuilder.StructureRow.StructureRowColumn.Escala) = dr("scale")
                                Else
                                    .Item(DBStructureBuilder.StructureRow.StructureRowColumn.Escala) = 0
                                End If

                                If Not (dr("prec") Is DBNull.Value) Then
                                    .Item(DBStructureBuilder.StructureRow.StructureRowColumn.Precision) = dr("prec")
                                Else
                                    .Item(DBStructureBuilder.StructureRow.StructureRowColumn.Precision) = 0
                                End If
                                .Item(DBStructureBuilder.StructureRow.StructureRowColumn.TipoSQL) = dr("tipo")
                                If Not (dr("length") Is DBNull.Value) Then
                                    .Item(DBStructureBuilder.StructureRow.StructureRowColumn.Longitud) = dr("length")
                                Else
                                    .Item(DBStructureBuilder.StructureRow.StructureRowColumn.Longitud) = 0
                                End If
                                ' Zero-based position among this table's columns. Colid keeps
                                ' MySQL's one-based ORDINAL_POSITION.
                                .Item(DBStructureBuilder.StructureRow.StructureRowColumn.Orden) = i
                                .Item(DBStructureBuilder.StructureRow.StructureRowColumn.Colid) = CType(dr("colid"), Integer)
                                .Item(DBStructureBuilder.StructureRow.StructureRowColumn.ProcedureInsertDirection) = "ParameterDirection.Input"
                                .Item(DBStructureBuilder.StructureRow.StructureRowColumn.ProcedureUpdateDirection) = "ParameterDirection.Input"

                                .Item(DBStructureBuilder.StructureRow.StructureRowColumn.Formula) = ""
                                .Item(DBStructureBuilder.StructureRow.StructureRowColumn.TipoDato) = 0
                                .Item(DBStructureBuilder.StructureRow.StructureRowColumn.TipoPersonalisado) = ""
                                ' Keeps the first segment lower case and capitalizes the rest,
                                ' still joined by underscores: "FECHA_ALTA" becomes "fecha_Alta".
                                ' The next line gives "fechaAlta" and the one after gives
                                ' "fecha_alta".
                                .Item(DBStructureBuilder.StructureRow.StructureRowColumn.ExtraTextColumn1) = fncNombreVariablesJava1("" & dr("name"))
                                .Item(DBStructureBuilder.StructureRow.StructureRowColumn.ExtraTextColumn2) = fncNombreVariablesJava2("" & dr("name"))
                                .Item(DBStructureBuilder.StructureRow.StructureRowColumn.ExtraTextColumn3) = ( "" & dr("name")).ToLower

                                ' Holds the owning table's short id, derived the same way as the
                                ' table's TableID.
                                .Item(DBStructureBuilder.StructureRow.StructureRowColumn.ExtraTextColumn4) = fncTableID("" & dr("NOMBRETABLA"))


                                ' Incremented before Rows.Add, so a column whose Add fails has
                                ' still advanced i.
                                i += 1

                            End With
                            Rows.Rows.Add(drRow)
                            RaiseEvent AfterAddingRow(objTable.TableName, System.Convert.ToString(dr("name")))


                        Catch ex As Exception
                            ' Any failure while building a column row, including a duplicate name,
                            ' only writes to the console. The loop then moves on to the next
                            ' column.
                            Console.WriteLine(String.Format("Columna:{0}{1}{2}", dr("name"), vbNewLine, ex.ToString))
                        End Try
                    Next
                    ' Reuses the @tableName and @schema parameters already on the command, which
                    ' were not cleared, and adds the filter to primary-key columns.
                    cmd.CommandText = "SELECT TABLE_SCHEMA as basededatos, TABLE_NAME as nombretabla, COLUMN_NAME as name, COLUMN_TYPE as DeclaracionDeColumna, DATA_TYPE as tipo, ORDINAL_POSITION as colid, COLUMN_DEFAULT, IS_NULLABLE as isnullable, DATA_TYPE as tipo, CHARACTER_MAXIMUM_LENGTH as length, NUMERIC_PRECISION as prec, NUMERIC_SCALE as scale, COLUMN_KEY as EsClave   FROM `information_schema`.`COLUMNS` where COLUMN_KEY='PRI' AND TABLE_NAME = @tableName and TABLE_SCHEMA = @schema order by ordinal_position"
                    myDataAdapter.SelectCommand = cmd
                    Try
                        dsMeta.Tables("Keys").Rows.Clear()
                    Catch ex As Exception
                    End Try
                    myDataAdapter.Fill(dsMeta, "Keys")

                    ' Rows.Rows.Count counts every row in Rows, including rows added for earlier
                    ' tables or supplied by the caller. This throws only when Rows holds no rows
                    ' at all.
                    If Rows.Rows.Count = 0 Then
                        objConnection.Close()
                        Throw New Exception("No tiene columnas que configurar")
                    End If
                    Dim aceptaNulo As String
                    For Each dr In dsMeta.Tables("Keys").Rows
                        Try
                            ' Looks up the AceptaNulo value of the column in this table whose
                            ' Colid equals the key's ordinal position. Colid, not Orden, matches
                            ' ORDINAL_POSITION.
                            aceptaNulo = "" & Rows.fncGetValue(DBStructureBuilder.StructureRow.StructureRowColumn.ColId, CInt(dr("colid")), DBStructureBuilder.StructureRow.StructureRowColumn.AceptaNulo, objTable.TableName)
                            If aceptaNulo.Trim.Length > 0 Then
                                ' Only non-nullable key columns are marked. An empty aceptaNulo
                                ' means no matching row for this table and colid, and is skipped.
                                If Not CBool(aceptaNulo) Then
                                    Dim drRow As DataRow = Rows.fncGetRow(DBStructureBuilder.StructureRow.StructureRowColumn.ColId, CInt(dr("colid")), objTable.TableName)
                                    drRow(DBStructureBuilder.StructureRow.StructureRowColumn.Esclave) = True
                                    drRow(DBStructureBuilder.StructureRow.StructureRowColumn.ProcedureInsertDirection) = "ParameterDirection.InputOutput"
                                    drRow(DBStructureBuilder.StructureRow.StructureRowColumn.ProcedureUpdateDirection) = "ParameterDirection.InputOutput"
                                    ' Stops marking keys for this table once the marked column is
                                    ' named "codigo" plus the table name, case-insensitively. For
                                    ' table "Cliente", marking "CODIGOCLIENTE" ends the pass, and
                                    ' any later key columns stay unmarked.
                                    If (drRow(DBStructureBuilder.StructureRow.StructureRowColumn.Nombre).ToLower = "codigo" & objTable.TableName.ToLower) Then
                                        Exit For
                                    End If
                                End If
                            End If

                        Catch extr2 As Exception
                            ' A failure in the key pass closes the connection, shows a message box
                            ' and rethrows with the table name prefixed, which aborts the whole
                            ' Obtain call.
                            objConnection.Close()
                            MsgBox("TABLA:" & objTable.TableName & " ERROR: " & extr2.Message)
                            Throw New Exception(objTable.TableName & ": " & extr2.Message)
                        End Try
                    Next
                End If
                RaiseEvent AfterAddingTable(objTable.TableName)
            Next

        End If
        ' Drops the COLUMNAS and Keys staging tables, so the returned DataSet holds only Tables
        ' and Rows.
        dsMeta.Tables.Clear()

        If (Not IsNothing(Tables)) Then dsMeta.Tables.Add(Tables)
        If (Not IsNothing(Rows)) Then dsMeta.Tables.Add(Rows)

        ' Cleanup errors are ignored so that the DataSet is still returned.
        Try
            objConnection.Close()
            objConnection.Dispose()
            cmd.Dispose()
        Catch ex As Exception
        End Try

        Return dsMeta
    End Function
#End Region

    Public Property Rows As DBStructureBuilder.StructureRow Implements IGetter.Rows
    Public Property Tables As DBStructureBuilder.StructureTable Implements IGetter.Tables
    ''' <summary>
    ''' Opens and disposes a connection only to check it. A MySqlException is rethrown as a plain
    ''' Exception carrying only its message, and other exceptions propagate unchanged.
    ''' </summary>
    Public Sub TestConnection(ByVal ConnectionString As String)

        Using objConnection As MySqlConnection = New MySqlConnection(ConnectionString)
            Try
                objConnection.Open()
            Catch ex As MySqlException
                Throw New Exception(ex.Message)
            End Try
        End Using
    End Sub
    Private disposedValue As Boolean
    ''' <summary>
    ''' disposedValue is set on every call, and the disposing branch releases nothing.
    ''' </summary>
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
            End If

        End If
        Me.disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    Public Event AddLog(ByVal argText As String) Implements IGetter.AddLog

    Public Sub SetConfig(ByVal argSettings As String) Implements IGetter.SetConfig


    End Sub

#Region "Java"
    ''' <summary>
    ''' Lowercases the word and uppercases its first letter: "FECHA" becomes "Fecha". Words shorter
    ''' than two characters, including "", come back only lowercased, so "A" gives "a".
    ''' </summary>
    Private Function fncPalabraTitulo(ByVal argPalabra As String) As String
        argPalabra = argPalabra.ToLower
        If argPalabra.Length < 2 Then
            Return argPalabra
        Else
            Return argPalabra.Substring(0, 1).ToUpper & argPalabra.Substring(1, argPalabra.Length - 1)
        End If
    End Function
    ''' <summary>
    ''' Splits the lowercased name on underscores. Empty segments are skipped until one is
    ''' non-empty, so "_ID" gives "id". After that, each empty segment adds a bare underscore:
    ''' "A__B" gives "a__B".
    ''' </summary>
    Private Function fncNombreVariablesJava1(ByVal argNombreColumna As String) As String

        Dim lcaseCol As String = argNombreColumna.ToLower
        Dim ret As String = ""

        If InStr(lcaseCol, "_", vbTextCompare) > 0 Then
            '' tiene guion del medio.
            Dim arr As String() = lcaseCol.Split("_")
            For Each item As String In arr
                If ret = "" Then
                    ret = item
                Else
                    ret = ret & "_" & fncPalabraTitulo(item)
                End If
            Next
        Else
            ret = argNombreColumna.ToLower
        End If
        Return ret
    End Function
    ''' <summary>
    ''' Same split as fncNombreVariablesJava1 but joins without underscores: "FECHA_ALTA" gives
    ''' "fechaAlta" and "_ID" gives "id".
    ''' </summary>
    Private Function fncNombreVariablesJava2(ByVal argNombreColumna As String) As String

        Dim lcaseCol As String = argNombreColumna.ToLower
        Dim ret As String = ""

        If InStr(lcaseCol, "_", vbTextCompare) > 0 Then
            '' tiene guion del medio.
            Dim arr As String() = lcaseCol.Split("_")
            For Each item As String In arr
                If ret = "" Then
                    ret = item

                Else
                    ret = ret & fncPalabraTitulo(item)
                End If
            Next
        Else
            ret = argNombreColumna.ToLower
        End If
        Return ret
    End Function

    ''' <summary>
    ''' Custom variables are replaced first with case-sensitive matching. A custom value that
    ''' contains a table placeholder is therefore expanded by the case-insensitive replacements that
    ''' follow.
    ''' </summary>
    Public Function PreProcessTemplate(argTemplateText as String, argTableName As String, argColumnName As String) As String Implements IGetter.PreProcessTemplate
        If argTemplateText Is Nothing OrElse argTemplateText.Trim = "" then return ""

        For Each item In CustomVars
            argTemplateText = argTemplateText.Replace(item.Key,item.Value)
        Next
        ' The table placeholders are only replaced when a table name is given. Otherwise they stay
        ' in the text.
        If argTableName.Trim.Length > 0 Then
            argTemplateText = Replace(argTemplateText, "<!tabla.nombre.pascal!>", fncPascalCase(argTableName), 1, -1, vbTextCompare)
            argTemplateText = Replace(argTemplateText, "<!tabla.nombre.camel!>", fncCamelCase(argTableName), 1, -1, vbTextCompare)
        End If


        Return argTemplateText
    End Function


#Region "propiedades"

    Public Property DataTypeSettingFile As String Implements IGetter.DataTypeSettingFile

    Public Property CustomVars As Generic.Dictionary(Of String, String) Implements IGetter.CustomVars
    ''' <summary>
    ''' Each entry pairs a display label with its placeholder, separated by "=".
    ''' </summary>
    Public Function Definitions() As String() Implements IGetter.Definitions

        Return {"Tabla.Nombre.Corto=<!tab.id!>","Tabla.Nombre.Pascal=<!tabla.nombre.pascal!>","Tabla.Nombre.Camel=<!tabla.nombre.camel!>"}

    End Function

    Public Function DefinitionsDelimiter() As Char Implements IGetter.DefinitionsDelimiter

        Return Nothing

    End Function
#End Region


    ''' <summary>
    ''' Title-cases every segment and joins them: "FECHA_ALTA" gives "FechaAlta", and a name without
    ''' underscores such as "NOMBRE" gives "Nombre".
    ''' </summary>
    Private Function fncNombreGetSet(ByVal argNombreColumna As String) As String
        Dim lcaseCol As String = argNombreColumna.ToLower
        Dim ret As String = ""

        If InStr(lcaseCol, "_", vbTextCompare) > 0 Then
            '' tiene guion del medio.
            Dim arr As String() = lcaseCol.Split("_")
            For Each item As String In arr
                If ret = "" Then
                    ret = fncPalabraTitulo(item)
                Else
                    ret = ret & fncPalabraTitulo(item)
                End If
            Next
        Else
            ret = fncPalabraTitulo(argNombreColumna)
        End If
        Return ret
    End Function
    ''' <summary>
    ''' Drops the first character and lowercases the second: "TCliente" gives "cliente" and "TC"
    ''' gives "c". A name shorter than two characters makes Substring throw.
    ''' </summary>
    Private Function fncTableID(ByVal argTableName As String) As String

        Return argTableName.Substring(1, 1).ToLower & argTableName.Substring(2)

    End Function
#End Region

#Region "StoredProcedure"

    ''' <summary>
    ''' Both branches return the table name unchanged, whatever the keyword.
    ''' </summary>
    Public Function getFileNameFromTable(ByVal argKeyWord As String, ByVal argTableName As String) As String Implements IGetter.getFileNameFromTable
        If argKeyWord = "" Then
            Return argTableName
        Else

            Return argTableName
        End If
    End Function
#End Region


    ''' <summary>
    ''' Returns the text unchanged, so all substitution happens in PreProcessTemplate.
    ''' </summary>
    Public Function PosProcessTemplate(argTemplateText as String, argTableName As String, argColumnName As String) As String Implements IGetter.PosProcessTemplate

        Return argTemplateText
    End Function

    ''' <summary>
    ''' Title-cases the whole name first, so "CLIENTE_DIRECCION" becomes "Cliente_direccion". It
    ''' then title-cases each later segment and joins them without underscores, giving
    ''' "ClienteDireccion".
    ''' </summary>
    Private Function fncPascalCase(ByVal argNombreColumna As String) As String
        Dim tituloCol As String = fncPalabraTitulo(argNombreColumna)
        Dim ret As String = ""

        If InStr(tituloCol, "_", vbTextCompare) > 0 Then
            '' tiene guion del medio.
            Dim arr As String() = tituloCol.Split("_")
            For Each item As String In arr
                If ret = "" Then
                    ret = item
                Else
                    ret = ret & fncPalabraTitulo(item)
                End If
            Next
        Else
            ret = tituloCol
        End If
        Return ret
    End Function
    ''' <summary>
    ''' Lowercases the first segment and title-cases the rest, joined without underscores:
    ''' "CLIENTE_DIRECCION" gives "clienteDireccion".
    ''' </summary>
    Private Function fncCamelCase(ByVal argNombreColumna As String) As String
        Dim lcaseCol As String = argNombreColumna.ToLower
        Dim ret As String = ""

        If InStr(lcaseCol, "_", vbTextCompare) > 0 Then
            '' tiene guion del medio.
            Dim arr As String() = lcaseCol.Split("_")
            For Each item As String In arr
                If ret = "" Then
                    ret = item
                Else
                    ret = ret & fncPalabraTitulo(item)
                End If
            Next
        Else
            ret = lcaseCol
        End If
        Return ret
    End Function

End Class
