''' <summary>
''' A list box entry showing Text and carrying Value. Entries sort by their text.
''' </summary>
Friend Class ListBoxItem
    Implements IComparable

    Public Text As String
    Public Value As String

    Public Sub New(ByVal fText As String, ByVal fValue As String)
        Text = fText
        Value = fValue
    End Sub

    Public Overrides Function ToString() As String
        Return Text
    End Function

    Public Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
        Return String.Compare(Text, CType(obj, ListBoxItem).Text, StringComparison.CurrentCultureIgnoreCase)
    End Function
End Class
