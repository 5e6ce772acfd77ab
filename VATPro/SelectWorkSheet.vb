''' <summary>
''' The caller fills ListBox1 with one ListBoxItem per worksheet, valued by its 1-based index.
''' SheetIndex is that index after OK, and 0 otherwise.
''' </summary>
Friend Class SelectWorkSheet

    Public SheetIndex As Integer = 0

    Private Sub SetSheet()
        Dim LI As ListBoxItem = ListBox1.SelectedItem
        If LI Is Nothing Then
            MsgBox("Please select a worksheet.", MsgBoxStyle.Information, "Select Worksheet")
        Else
            SheetIndex = CInt(LI.Value)
            DialogResult = System.Windows.Forms.DialogResult.OK
            Close()
        End If
    End Sub

    Private Sub OKBtn_Click(sender As Object, e As EventArgs) Handles OKBtn.Click
        SetSheet()
    End Sub

    Private Sub ListBox1_DoubleClick(sender As Object, e As EventArgs) Handles ListBox1.DoubleClick
        SetSheet()
    End Sub

    Private Sub CancelBtn_Click(sender As Object, e As EventArgs) Handles CancelBtn.Click
        SheetIndex = 0
        Close()
    End Sub
End Class
