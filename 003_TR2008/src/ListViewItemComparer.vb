' Orders ListView items by the text of one subitem column, which is chosen when the comparer is
' built.
Option Explicit On 

Class ListViewItemComparer
    Implements IComparer

    Private col As Integer

    Public Sub New()
        col = 0
    End Sub

    Public Sub New(ByVal column As Integer)
        col = column
    End Sub

    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare

        On Error Resume Next
 
		' Subitem 0 holds the item's own text, so the parameterless constructor sorts by the first
		' column.
		Return (String.Compare(CType(x, ListViewItem).SubItems(col).Text, CType(y, ListViewItem).SubItems(col).Text))
 
		If gExec = False And Err.Number > 0 Then Stop
    End Function

End Class
