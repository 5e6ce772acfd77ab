''' <summary>
''' Shows VAT return submission results in two list views, failed and successful, each exportable to
''' Excel through Export.exportToExcel with the same four-entry format array. On first display it
''' widens the failed list's fourth column to fill the remaining space and warns the user when any
''' failures are listed. Separate buttons close the form or open Constants.PayVATURL.
''' </summary>
Friend Class frmVATRetRpt
    ''' <summary>
    ''' Set on the first Shown so the layout and warning run only once.
    ''' </summary>
    Private fgShown As Boolean = False

    Private Sub F_ExpToExcBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles F_ExpToExcBtn.Click
        Export.exportToExcel(lvFailed, New String() {"", "", "d", ""})
    End Sub

    Private Sub S_ExpToExcBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles S_ExpToExcBtn.Click
        Export.exportToExcel(lvSucc, New String() {"", "", "d", ""})
    End Sub

    Private Sub frmVATRetRpt_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown
        If Not Me.fgShown Then
            fgShown = True
            Dim fVal As Single
            ' Fourth column takes what remains: 600 wide with columns 100, 120 and 80 gives
            ' 600-8-300 = 292.
            fVal = lvFailed.Width - 8
            fVal = fVal - lvFailed.Columns.Item(0).Width
            fVal = fVal - lvFailed.Columns.Item(1).Width
            fVal = fVal - lvFailed.Columns.Item(2).Width
            lvFailed.Columns.Item(3).Width = CInt(fVal)
            MiscFunctions.SetColWidth(lvFailed, 4)
            ' Warning comes after layout so the list is already sized behind the message box.
            If lvFailed.Items.Count > 0 Then
                MsgBox("Please note that one or more submissions have failed.  Please review the screen for further details.", MsgBoxStyle.Information, "VAT Returns")
            End If
        End If
    End Sub

    Private Sub CloseBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseBtn.Click
        Me.Close()
    End Sub

    Private Sub frmVATRetRpt_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub

    Private Sub PVRBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PVRBtn.Click
        System.Diagnostics.Process.Start(Constants.PayVATURL)
    End Sub
End Class
