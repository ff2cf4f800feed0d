' Stand-in for the host program's plug-in contract: one table of a TableList.
Public Class TableListItem
    Public Property TableName As String
    Public Property CheckForImport As Boolean
End Class
