''' <summary>
''' Column sorting for the list views. The column's Tag names how its texts compare: "Numeric"
''' (Val), "Date" (as dates; texts that are no date come first) or anything else as text.
''' </summary>
Module basListViewSort
    ''' <summary>Sorts lv on Column, ascending unless Descending.</summary>
    Public Sub SortMyListView(ByVal lv As ListView, ByVal Column As Integer, ByVal Descending As Boolean, Optional ByVal CaseSensitive As Boolean = False)
        lv.ListViewItemSorter = New ColumnComparer(Column, CStr(lv.Columns(Column).Tag), Descending, CaseSensitive)
        lv.Sort()
    End Sub

    Private Class ColumnComparer
        Implements IComparer
        Private Column As Integer, Typ As String, Descending As Boolean, CaseSensitive As Boolean

        Public Sub New(ByVal Column As Integer, ByVal Typ As String, ByVal Descending As Boolean, ByVal CaseSensitive As Boolean)
            Me.Column = Column : Me.Typ = Typ : Me.Descending = Descending : Me.CaseSensitive = CaseSensitive
        End Sub

        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
            Dim a As String = CellText(x), b As String = CellText(y)
            Dim r As Integer
            Select Case Typ
                Case "Numeric"
                    r = Val(a).CompareTo(Val(b))
                Case "Date"
                    r = If(IsDate(a), CDate(a), Date.MinValue).CompareTo(If(IsDate(b), CDate(b), Date.MinValue))
                Case Else
                    r = String.Compare(a, b, Not CaseSensitive)
            End Select
            Return If(Descending, -r, r)
        End Function

        Private Function CellText(ByVal o As Object) As String
            Dim li As ListViewItem = CType(o, ListViewItem)
            If Column < li.SubItems.Count Then Return li.SubItems(Column).Text
            Return ""
        End Function
    End Class
End Module
