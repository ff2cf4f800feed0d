' Stand-in for the host program's plug-in contract: the tables offered for import.
Public Class TableList
    Implements IEnumerable(Of TableListItem)
    Private ReadOnly items As New List(Of TableListItem)
    Public Function Add(ByVal argTableName As String) As TableListItem
        Dim item As New TableListItem With {.TableName = argTableName}
        items.Add(item)
        Return item
    End Function
    Public Function GetEnumerator() As IEnumerator(Of TableListItem) Implements IEnumerable(Of TableListItem).GetEnumerator
        Return items.GetEnumerator()
    End Function
    Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
        Return GetEnumerator()
    End Function
End Class
