''' <summary>
''' Defines a DataTable with a fixed 30-column schema, named COLUMNAS unless a name is given. Its
''' rows carry string and integer attributes keyed by codigotabla and codigocolumna. The
''' StructureRowColumn enum lists the same columns in the same order, so its values double as
''' ordinal indexes into each DataRow. fncGetValue and fncGetRow use those indexes for
''' position-based reads and for linear first-match searches, optionally limited to one codigotabla.
''' AddColumn appends further columns after the fixed ones, leaving those ordinals intact.
''' </summary>
Public Class StructureRow
    Inherits System.Data.DataTable
    ''' <summary>
    ''' Column add order matters: the n-th column added here must match the n-th StructureRowColumn
    ''' member, because reads index rows by the enum's integer value. Inserting or reordering a line
    ''' here without changing the enum makes enum-based reads return the wrong field.
    ''' </summary>
    Public Sub New()
        MyBase.TableName = "COLUMNAS"
        MyBase.Columns().Add("codigotabla", GetType(System.String))
        MyBase.Columns().Add("codigocolumna", GetType(System.String))
        MyBase.Columns().Add("codigotablaforanea", GetType(System.String))
        MyBase.Columns().Add("codigocolumnaforanea", GetType(System.String))
        MyBase.Columns().Add("esclave", GetType(System.String))
        MyBase.Columns().Add("nombre", GetType(System.String))
        MyBase.Columns().Add("tiponet", GetType(System.String))
        MyBase.Columns().Add("tiposql", GetType(System.String))
        MyBase.Columns().Add("tipopersonalisado", GetType(System.String))
        MyBase.Columns().Add("escala", GetType(System.Int64))
        MyBase.Columns().Add("precision", GetType(System.Int64))
        MyBase.Columns().Add("longitud", GetType(System.Int64))
        MyBase.Columns().Add("tipodato", GetType(System.Int32))
        MyBase.Columns().Add("aceptanulo", GetType(System.Int16))
        MyBase.Columns().Add("formula", GetType(System.String))
        MyBase.Columns().Add("orden", GetType(System.Int64))
        MyBase.Columns().Add("colid", GetType(System.Int64))
        MyBase.Columns().Add("ProcedureInsertDirection", GetType(System.String))
        MyBase.Columns().Add("ProcedureUpdateDirection", GetType(System.String))
        MyBase.Columns().Add("ConvertType", GetType(System.String))
        MyBase.Columns().Add("ExtraTextColumn1", GetType(System.String))
        MyBase.Columns().Add("ExtraTextColumn2", GetType(System.String))
        MyBase.Columns().Add("ExtraTextColumn3", GetType(System.String))
        MyBase.Columns().Add("ExtraTextColumn4", GetType(System.String))
        MyBase.Columns().Add("ExtraTextColumn5", GetType(System.String))
        MyBase.Columns().Add("ExtraNumericColumn1", GetType(System.Int64))
        MyBase.Columns().Add("ExtraNumericColumn2", GetType(System.Int64))
        MyBase.Columns().Add("ExtraNumericColumn3", GetType(System.Int64))
        MyBase.Columns().Add("ExtraNumericColumn4", GetType(System.Int64))
        MyBase.Columns().Add("ExtraNumericColumn5", GetType(System.Int64))
    End Sub
    ''' <summary>
    ''' Columns added here or through the overload below go after ExtraNumericColumn5, so they have
    ''' no enum member and can be read only by name through the string overload of fncGetValue.
    ''' </summary>
    Public Sub AddColumn(ByVal argDataColumn As System.Data.DataColumn)
        MyBase.Columns().Add(argDataColumn)
    End Sub
    Public Function AddColumn(ByVal argColumnName As String, ByVal argType As System.Type) As System.Data.DataColumn
        Return MyBase.Columns().Add(argColumnName, argType)
    End Function
    ''' <summary>
    ''' Builds the standard schema first, then replaces the default COLUMNAS name.
    ''' </summary>
    Public Sub New(ByVal argTableName As String)
        Me.New()
        MyBase.TableName = argTableName
    End Sub
    ''' <summary>
    ''' Implicit values run from 0 (CodigoTabla) to 29 (ExtraNumericColumn5) and equal the column
    ''' positions set in the constructor; for example TipoSQL is 7, which is the eighth column
    ''' added, tiposql.
    ''' </summary>
    Public Enum StructureRowColumn
        CodigoTabla
        CodigoColumna
        CodigoTablaForanea
        CodigoColumnaForanea
        Esclave
        Nombre
        TipoNet
        TipoSQL
        TipoPersonalisado
        Escala
        Precision
        Longitud
        TipoDato
        AceptaNulo
        Formula
        Orden
        Colid
        ProcedureInsertDirection
        ProcedureUpdateDirection
        ConvertType
        ExtraTextColumn1
        ExtraTextColumn2
        ExtraTextColumn3
        ExtraTextColumn4
        ExtraTextColumn5
        ExtraNumericColumn1
        ExtraNumericColumn2
        ExtraNumericColumn3
        ExtraNumericColumn4
        ExtraNumericColumn5
    End Enum
    ''' <summary>
    ''' The values are distinct powers of two, so they can be combined and tested bitwise.
    ''' </summary>
    Public Enum StructureRowType
        Texto = 1
        Fecha = 2
        Numero = 4
        NumeroDecimal = 8
    End Enum
    ''' <summary>
    ''' The enum converts to an Integer, so this uses the row's ordinal indexer; an argRow outside 0
    ''' to Rows.Count - 1 throws.
    ''' </summary>
    Public Function fncGetValue(ByVal argRow As Integer, ByVal argColumn As StructureRow.StructureRowColumn) As Object
        Return Rows(argRow)(argColumn)
    End Function
    ''' <summary>
    ''' Reading by name is the only way to reach columns added through AddColumn.
    ''' </summary>
    Public Function fncGetValue(ByVal argRow As Integer, ByVal argColumn As String) As Object
        Return Rows(argRow)(argColumn)
    End Function
    ''' <summary>
    ''' Scans rows in table order and returns argColumn from the first row whose argColumnFilter
    ''' value equals argObjValue, or Nothing when no row matches; a matching row whose target field
    ''' is null yields DBNull.Value rather than Nothing. An empty or Nothing table name searches
    ''' every row, since Nothing &lt;&gt; "" is False in Visual Basic.
    ''' </summary>
    Public Function fncGetValue(ByVal argColumnFilter As StructureRow.StructureRowColumn, ByVal argObjValue As Object, ByVal argColumn As StructureRow.StructureRowColumn, ByVal argTableName As String) As Object
        If argTableName <> "" Then
            ' The = between Object values is resolved at run time, and rows whose filter field is
            ' null are skipped before that comparison runs.
            For Each objRow As System.Data.DataRow In Me.Rows
                ' argTableName is matched against codigotabla, not against nombre.
                If objRow.Item(StructureRowColumn.CodigoTabla) = argTableName AndAlso Not IsDBNull(objRow(argColumnFilter)) AndAlso objRow(argColumnFilter) = argObjValue Then
                    Return objRow(argColumn)
                End If
            Next
        Else
            For Each objRow As System.Data.DataRow In Me.Rows
                If Not IsDBNull(objRow(argColumnFilter)) AndAlso objRow(argColumnFilter) = argObjValue Then
                    Return objRow(argColumn)
                End If
            Next
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Same search as the filtered fncGetValue, but returns the whole first matching DataRow, or
    ''' Nothing; the row belongs to this table, so edits to it change the table's data.
    ''' </summary>
    Public Function fncGetRow(ByVal argColumnFilter As StructureRow.StructureRowColumn, ByVal argObjValue As Object, ByVal argCodigoTabla As String) As System.Data.DataRow
        If argCodigoTabla <> "" Then
            For Each objRow As System.Data.DataRow In Me.Rows
                If objRow.Item(StructureRowColumn.CodigoTabla) = argCodigoTabla AndAlso Not IsDBNull(objRow(argColumnFilter)) AndAlso objRow(argColumnFilter) = argObjValue Then
                    Return objRow
                End If
            Next
        Else
            For Each objRow As System.Data.DataRow In Me.Rows
                If Not IsDBNull(objRow(argColumnFilter)) AndAlso objRow(argColumnFilter) = argObjValue Then
                    Return objRow
                End If
            Next
        End If
        Return Nothing
    End Function
End Class
