' Shows two list views, one of failed entries and one of successful entries, each with buttons
' that export it to Excel or CSV. When the form is first shown, the column widths are fitted to
' each list's width.
Option Explicit On

Friend Class frmLiabRpt
    ''' <summary>
    ''' Set on the first Shown event so that the column layout runs only once.
    ''' </summary>
    Private fgShown As Boolean = False

    Private Sub F_ExpToExcBtn_Click(ByVal sender As System.Object, _
                              ByVal e As System.EventArgs) Handles F_ExpToExcBtn.Click
        ' Passes three empty format strings, one for each of the three lvFailed columns sized in
        ' frm_Shown.
        exportToExcel(Me.lvFailed, New String() {"", "", ""})
    End Sub

    Private Sub S_ExpToExcBtn_Click(ByVal sender As System.Object, _
                          ByVal e As System.EventArgs) Handles S_ExpToExcBtn.Click
        ' Passes one format for each of the eight lvSucc columns: "d" for columns 2, 3 and 7, and
        ' a pound currency format for columns 5 and 6.
        exportToExcel(Me.lvSucc, New String() {"", "", "d", "d", "", "£#,##0.00", _
                        "£#,##0.00", "d"})
    End Sub

    Private Sub F_ExpToCSVBtn_Click(ByVal sender As System.Object, _
                                    ByVal e As System.EventArgs) Handles F_ExpToCSVBtn.Click
        exportToCSV(Me.lvFailed)
    End Sub

    Private Sub S_ExpToCSVBtn_Click(ByVal sender As System.Object, _
                                    ByVal e As System.EventArgs) Handles S_ExpToCSVBtn.Click
        exportToCSV(Me.lvSucc)
    End Sub

    Private Sub frm_Shown(ByVal sender As System.Object, _
                         ByVal e As System.EventArgs) Handles Me.Shown
        If Not Me.fgShown Then
            Me.fgShown = True
            ' The last column takes the width the first two leave, less 8 pixels. For example, a
            ' width of 500 with columns of 100 and 150 gives 242.
            Dim colWidth As Single = Me.lvFailed.Width - 8
            colWidth -= Me.lvFailed.Columns(0).Width
            colWidth -= Me.lvFailed.Columns(1).Width
            Me.lvFailed.Columns(2).Width = CInt(colWidth)

            ' Each column gets a fixed fraction of the list width, and the fractions total about
            ' 0.97. With w = 784, column 0 becomes 96.
            Dim w As Integer = Me.lvSucc.Width
            Me.lvSucc.Columns(0).Width = CInt(0.12244897959183673 * w)
            Me.lvSucc.Columns(1).Width = CInt(0.09693877551020408 * w)
            Me.lvSucc.Columns(2).Width = CInt(0.125 * w)
            Me.lvSucc.Columns(3).Width = CInt(0.11096938775510204 * w)
            Me.lvSucc.Columns(4).Width = CInt(0.2066326530612245 * w)
            Me.lvSucc.Columns(5).Width = CInt(0.1096938775510204 * w)
            Me.lvSucc.Columns(6).Width = CInt(0.10459183673469388 * w)
            Me.lvSucc.Columns(7).Width = CInt(0.09311224489795919 * w)

            SetColWidth(Me.lvFailed, 3)
        End If
    End Sub

    Private Sub CloseBtn_Click(ByVal sender As System.Object, _
                               ByVal e As System.EventArgs) Handles CloseBtn.Click
        Me.Close()
    End Sub


    Private Sub frmLiabRpt_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub
End Class
