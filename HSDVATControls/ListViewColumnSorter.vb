''' <summary>
''' Sorts ListView items by the text of one column. Cells that both read as amounts (currency signs
''' and thousands separators allowed), or both as dates, compare by value; any other cells
''' compare as text, ignoring case. Order None leaves the items as they are.
''' </summary>
Public Class ListViewColumnSorter
    Implements IComparer

    Private m_Col As Integer = 0
    Private m_Order As SortOrder = SortOrder.None
    Private ReadOnly m_Text As New CaseInsensitiveComparer()

    Public Property SortColumn As Integer
        Get
            Return m_Col
        End Get
        Set(value As Integer)
            m_Col = value
        End Set
    End Property

    Public Property Order As SortOrder
        Get
            Return m_Order
        End Get
        Set(value As SortOrder)
            m_Order = value
        End Set
    End Property

    Public Function Compare(x As Object, y As Object) As Integer Implements IComparer.Compare
        If m_Order = SortOrder.None Then Return 0
        Dim r As Integer = CompareText(CellText(x), CellText(y))
        If m_Order = SortOrder.Descending Then r = -r
        Return r
    End Function

    ''' <summary>
    ''' A column past the item's last sub-item reads as blank.
    ''' </summary>
    Private Function CellText(itm As Object) As String
        Dim lvi As ListViewItem = CType(itm, ListViewItem)
        If m_Col < 0 OrElse m_Col >= lvi.SubItems.Count Then Return ""
        Return lvi.SubItems(m_Col).Text
    End Function

    Private Function CompareText(a As String, b As String) As Integer
        Dim na As Decimal, nb As Decimal
        Dim st As Globalization.NumberStyles = Globalization.NumberStyles.Currency
        If Decimal.TryParse(a, st, Nothing, na) AndAlso Decimal.TryParse(b, st, Nothing, nb) Then Return Decimal.Compare(na, nb)
        Dim da As Date, db As Date
        If Date.TryParse(a, da) AndAlso Date.TryParse(b, db) Then Return Date.Compare(da, db)
        Return m_Text.Compare(a, b)
    End Function
End Class
