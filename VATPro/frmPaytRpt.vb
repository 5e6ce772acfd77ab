''' <summary>
''' Shows two list views, lvFailed and lvSucc, and passes each to the shared exportToExcel or
''' exportToCSV helpers from its own buttons, with a column format array for Excel. On the first
''' Shown event, lvFailed's third column is widened to fill the space left over.
''' </summary>
Friend Class frmPaytRpt

    Private Sub F_ExpToExcBtn_Click(sender As Object, e As EventArgs) Handles F_ExpToExcBtn.Click
        exportToExcel(lvFailed, {"", "", ""})
    End Sub

    Private Sub S_ExpToExcBtn_Click(sender As Object, e As EventArgs) Handles S_ExpToExcBtn.Click
        ' Formats follow column order: the third column as pounds with two decimals, the fourth as
        ' "d".
        exportToExcel(lvSucc, {"", "", "£#,##0.00", "d"})
    End Sub

    Private Sub F_ExpToCSVBtn_Click(sender As Object, e As EventArgs) Handles F_ExpToCSVBtn.Click
        exportToCSV(lvFailed)
    End Sub

    Private Sub S_ExpToCSVBtn_Click(sender As Object, e As EventArgs) Handles S_ExpToCSVBtn.Click
        exportToCSV(lvSucc)
    End Sub

    Private Sub frmPaytRpt_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub

    Dim fgShown As Boolean = False
    Private Sub frmPaytRpt_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' The flag limits column sizing to the first time this form instance is shown.
        If Not fgShown Then
            fgShown = True
            Dim tWid As Single
            ' Third column gets the width left after 8 and the first two columns: with a 500 width
            ' and columns of 100 and 150, it gets 242.
            tWid = lvFailed.Width - 8
            tWid -= lvFailed.Columns(0).Width
            tWid -= lvFailed.Columns(1).Width
            lvFailed.Columns(2).Width = CInt(tWid)
            SetColWidth(lvFailed, 3)
        End If
    End Sub

    Private Sub CloseBtn_Click(sender As Object, e As EventArgs) Handles CloseBtn.Click
        Me.Close()
    End Sub
End Class
