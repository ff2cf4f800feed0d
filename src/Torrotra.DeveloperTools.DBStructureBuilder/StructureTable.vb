''' <summary>
''' Defines a DataTable with three string columns, codigotabla, nombre and propietario, named TABLAS
''' unless a name is given. StructureTableColumn mirrors those columns in order so fncValor can read
''' a cell by ordinal, while the string overload reads any column by name, including ones appended
''' through AddColumn.
''' </summary>
Public Class StructureTable
    Inherits System.Data.DataTable
    Public Sub New()
        MyBase.New()
        MyBase.Columns().Add("codigotabla", GetType(System.String))
        MyBase.Columns().Add("nombre", GetType(System.String))
        MyBase.Columns().Add("propietario", GetType(System.String))
        MyBase.TableName = "TABLAS"
    End Sub
    Public Sub New(ByVal TableName As String)
        Me.New()
        MyBase.TableName = TableName
    End Sub
    ''' <summary>
    ''' Shadows hides the inherited Rows but returns the same base collection, so both refer to the
    ''' same rows.
    ''' </summary>
    Public Shadows ReadOnly Property Rows() As System.Data.DataRowCollection
        Get
            Return MyBase.Rows
        End Get
    End Property
    ''' <summary>
    ''' Values 0 to 2 must stay aligned with the constructor's column order, because fncValor
    ''' indexes by the enum's integer value.
    ''' </summary>
    Public Enum StructureTableColumn
        codigotabla
        nombre
        propietario
    End Enum
    Public Sub AddColumn(ByVal argDataColumn As System.Data.DataColumn)
        MyBase.Columns.Add(argDataColumn)
    End Sub
    Public Function AddColumn(ByVal argColumnName As String, ByVal argType As System.Type) As System.Data.DataColumn
        Return MyBase.Columns.Add(argColumnName, argType)
    End Function
    Public Function fncValor(ByVal argRow As Integer, ByVal argColumna As StructureTable.StructureTableColumn) As Object
        Return MyBase.Rows(argRow).Item(argColumna)
    End Function
    Public Function fncValor(ByVal argRow As Integer, ByVal argColumn As String) As Object
        Return MyBase.Rows(argRow).Item(argColumn)
    End Function
End Class
