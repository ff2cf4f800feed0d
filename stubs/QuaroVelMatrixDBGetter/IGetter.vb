' Stand-in for the host program's plug-in contract (the host can't be had): only the members that
' Getter implements, in the same signatures.
Public Interface IGetter
    Event AfterAddingRow(ByVal argTableName As String, ByVal newRowName As String)
    Event AfterAddingTable(ByVal argTableName As String)
    Event BefforeAddingRow(ByVal argTableName As String, ByVal newRowName As String)
    Event BefforeAddingTable(ByVal argTableName As String)
    Event AddLog(ByVal argText As String)
    Property ConnectionString As String
    ReadOnly Property DisplayConnectionSource() As String
    Function GetTableList(argConnectionString As String, Optional ByVal argAutoCheckForImport As Boolean = True) As TableList
    Function Obtain(ByVal objTables As TableList) As System.Data.DataSet
    Property Rows As StructureRow
    Property Tables As StructureTable
    Sub SetConfig(ByVal argSettings As String)
    Function PreProcessTemplate(argTemplateText As String, argTableName As String, argColumnName As String) As String
    Function PosProcessTemplate(argTemplateText As String, argTableName As String, argColumnName As String) As String
    Property DataTypeSettingFile As String
    Property CustomVars As Generic.Dictionary(Of String, String)
    Function Definitions() As String()
    Function DefinitionsDelimiter() As Char
    Function getFileNameFromTable(ByVal argKeyWord As String, ByVal argTableName As String) As String
End Interface
