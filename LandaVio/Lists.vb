''' <summary>
''' Items for combo and list boxes: the box shows Text and the code reads Ref back.
''' </summary>
Public Module Lists

    Public Class ListFld
        Public Text As String
        Public Ref As String

        Public Sub New(ByVal fText As String)
            Me.New(fText, "")
        End Sub

        Public Sub New(ByVal fText As String, ByVal fRef As String)
            Text = fText
            Ref = fRef
        End Sub

        Public Overrides Function ToString() As String
            Return Text
        End Function
    End Class

    ''' <summary>
    ''' Selects the item whose Ref is R; with no such item nothing is selected.
    ''' </summary>
    Public Sub SetLFList(ByVal cb As ComboBox, ByVal R As String)
        Dim sel As Integer = -1
        For i As Integer = 0 To cb.Items.Count - 1
            Dim lf As ListFld = TryCast(cb.Items(i), ListFld)
            If lf IsNot Nothing AndAlso lf.Ref = R Then sel = i : Exit For
        Next
        cb.SelectedIndex = sel
    End Sub

End Module
