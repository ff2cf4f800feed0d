' Plays the host program's part: loads the getter through IGetter and prints what it reads.
Module Program
    Function Main(args As String()) As Integer
        ' args(0) is the connection string, and it is reused by TestConnection and GetTableList
        ' below. Passing both a StructureTable and a StructureRow lets Obtain fill tables and
        ' columns alike.
        Dim getter As IGetter = New Getter(args(0), New StructureTable, New StructureRow)
        AddHandler getter.BefforeAddingTable, Sub(t) Console.WriteLine("BefforeAddingTable " & t)
        AddHandler getter.AfterAddingTable, Sub(t) Console.WriteLine("AfterAddingTable " & t)
        AddHandler getter.BefforeAddingRow, Sub(t, c) Console.WriteLine("BefforeAddingRow " & t & "." & c)
        AddHandler getter.AfterAddingRow, Sub(t, c) Console.WriteLine("AfterAddingRow " & t & "." & c)
        getter.CustomVars = New Dictionary(Of String, String) From {{"<!autor!>", "Back end"}}
        Try
            ' TestConnection is not part of IGetter, hence the cast. It reports the server's
            ' message, whereas GetTableList would just return Nothing on a bad connection.
            DirectCast(getter, Getter).TestConnection(args(0))
        Catch ex As Exception
            Console.WriteLine(ex.Message)
            Return 1
        End Try
        Dim tables = getter.GetTableList(args(0))
        getter.Obtain(tables)
        For Each table As DataRow In getter.Tables.Rows
            Console.WriteLine("TABLA " & String.Join(" | ", table.ItemArray))
        Next
        For Each column As DataRow In getter.Rows.Rows
            Console.WriteLine("COLUMNA {0}.{1} {2} clave={3} nulo={4} escala={5} precision={6} longitud={7} java={8},{9},{10}",
                              column("codigotabla"), column("nombre"), column("tiposql"), column("esclave"), column("aceptanulo"),
                              column("escala"), column("precision"), column("longitud"),
                              column("ExtraTextColumn1"), column("ExtraTextColumn2"), column("ExtraTextColumn3"))
        Next
        For Each table In tables
            ' With the column name empty, "TCliente" expands to "class TclienteDao ' tcliente,
            ' Back end". fncPalabraTitulo lowercases the whole name before capitalising the first
            ' letter.
            Console.WriteLine(getter.PreProcessTemplate("class <!tabla.nombre.pascal!>Dao ' <!tabla.nombre.camel!>, <!autor!>", table.TableName, ""))
        Next
        Return 0
    End Function
End Module
