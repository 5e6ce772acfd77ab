' Shows penalty report results in two list views, one for failures and one for successes. Buttons
' export either list to Excel or CSV, and another opens a detail form for the focused successful
' row. Column widths are set once, on the first Shown event.
Imports VATProTypes

Friend Class frmPntlyRpt
   ''' <summary>
   ''' Set on the first Shown event so the column sizing runs only once for each form instance.
   ''' </summary>
   Dim fgShown As Boolean = False
   Private Sub F_ExpToExcBtn_Click(sender As Object, e As EventArgs) Handles F_ExpToExcBtn.Click
      exportToExcel(Me.lvFailed, New String() {"", "", ""})
   End Sub
   Private Sub S_ExpToExcBtn_Click(sender As Object, e As EventArgs) Handles S_ExpToExcBtn.Click
      ' One entry per column: eleven here to match the eleven successful-list columns sized in
      ' frm_Shown, and three for the failed list.
      exportToExcel(Me.lvSucc, New String() {"", "", "", "", "", "", "d", "d", "", "£#,##0.00", "d"})
   End Sub

   Private Sub F_ExpToCSVBtn_Click(sender As Object, e As EventArgs) Handles F_ExpToCSVBtn.Click
      exportToCSV(Me.lvFailed)
   End Sub
   Private Sub S_ExpToCSVBtn_Click(sender As Object, e As EventArgs) Handles S_ExpToCSVBtn.Click
      exportToCSV(Me.lvSucc)
   End Sub

   Private Sub frm_Shown(sender As Object, e As EventArgs) Handles Me.Shown
      If fgShown = False Then
         fgShown = True
         Dim w As Single
         ' The third failed column fills the remaining width; a 500-pixel list with columns of 100
         ' and 150 gives 500-8-100-150 = 242.
         w = Me.lvFailed.Width - 8
         w -= Me.lvFailed.Columns(0).Width
         w -= Me.lvFailed.Columns(1).Width
         Me.lvFailed.Columns(2).Width = w

         Dim i As Integer = Me.lvSucc.Width
         ' Each column takes a fixed fraction of the list width; at 784 pixels, column 0 gets 784
         ' × 0.1186 ≈ 93.
         lvSucc.Columns(0).Width = i * 0.11862244897959184
         lvSucc.Columns(1).Width = i * 0.09566326530612244
         lvSucc.Columns(2).Width = i * 0.08673469387755102
         lvSucc.Columns(3).Width = i * 0.06505102040816327
         lvSucc.Columns(4).Width = i * 0.1288265306122449
         lvSucc.Columns(5).Width = i * 0.09311224489795919
         lvSucc.Columns(6).Width = i * 0.10459183673469388
         lvSucc.Columns(7).Width = i * 0.10076530612244898
         lvSucc.Columns(8).Width = i * 0.08035714285714286
         lvSucc.Columns(9).Width = i * 0.08418367346938775
         lvSucc.Columns(10).Width = i * 0.09311224489795919
         SetColWidth(lvFailed, 3)
      End If
   End Sub

   Private Sub CloseBtn_Click(sender As Object, e As EventArgs) Handles CloseBtn.Click
      Close()
   End Sub

   Private Sub frmPntlyRpt_Load(sender As Object, e As EventArgs) Handles MyBase.Load

   End Sub

   Private Sub ViewPDetBtn_Click(sender As Object, e As EventArgs) Handles ViewPDetBtn.Click
      Try
         If (lvSucc.FocusedItem Is Nothing) = False Then
            With lvSucc.FocusedItem
               If TypeOf .Tag Is Penalties Then
                  ' Val gives 0 when the tag text is not numeric.
                  Dim VRN As Long = Val(.SubItems(2).Tag)
                  ' The Tag type of the second column picks which detail form opens; any other
                  ' type opens nothing.
                  If TypeOf .SubItems(1).Tag Is Penalties.Penalty_Details Then
                     Dim nfrm As New frmPnltyLS
                     nfrm.LoadRec(.SubItems(1).Tag, VRN)
                     nfrm.Show()
                     nfrm.BringToFront()
                  ElseIf TypeOf .SubItems(1).Tag Is Penalties.latePaymentPenalty_Details Then
                     Dim nfrm As New frmPnltyLP
                     nfrm.LoadRec(.SubItems(1).Tag, VRN)
                     nfrm.Show()
                     nfrm.BringToFront()
                  End If
               End If
            End With
         End If
      Catch ex As Exception
         MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Error Occurred")
      End Try
   End Sub
End Class
