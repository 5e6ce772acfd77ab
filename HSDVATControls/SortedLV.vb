''' <summary>
''' A ListView that sorts itself when a column header is clicked: a new column sorts ascending,
''' the same column again reverses the order. Until the first click the items keep the order in
''' which they were added; after it, added items take their sorted place.
''' </summary>
Public Class SortedLV
    Inherits ListView

    Private m_Sorter As ListViewColumnSorter = Nothing
    Private m_DataRangeCol As Integer = -1

    ''' <summary>
    ''' Set by the forms' designers (always -1); the list itself does not read it.
    ''' </summary>
    Public Property DataRangeCol As Integer
        Get
            Return m_DataRangeCol
        End Get
        Set(value As Integer)
            m_DataRangeCol = value
        End Set
    End Property

    Protected Overrides Sub OnColumnClick(e As ColumnClickEventArgs)
        If m_Sorter Is Nothing Then m_Sorter = New ListViewColumnSorter()
        If e.Column = m_Sorter.SortColumn AndAlso m_Sorter.Order = SortOrder.Ascending Then
            m_Sorter.Order = SortOrder.Descending
        Else
            m_Sorter.SortColumn = e.Column
            m_Sorter.Order = SortOrder.Ascending
        End If
        If ListViewItemSorter IsNot m_Sorter Then ListViewItemSorter = m_Sorter
        Sort()
        MyBase.OnColumnClick(e)
    End Sub
End Class
