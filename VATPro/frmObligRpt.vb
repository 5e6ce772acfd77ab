' Form with two list views, one for failed and one for successful entries, each exportable to
' Excel with a per-column format array or to CSV through shared helpers. On first display it sizes
' the columns: the failed list's last column takes the leftover width, and the success list's
' columns get fixed fractions of the list's width.
Option Strict Off
Option Explicit On
Friend Class frmObligRpt
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Makes the Shown handler size the columns only once per form instance.
    ''' </summary>
    Private fgShown As Boolean = False

	Private Sub F_ExpToExcBtn_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles F_ExpToExcBtn.Click
		Dim vFormat() As String
		
		' Three entries, one per column of lvFailed, all empty.
		vFormat = New String() {"", "", ""}
		
		Call exportToExcel(Me.lvFailed, vFormat)
	End Sub
	
	Private Sub S_ExpToExcBtn_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles S_ExpToExcBtn.Click
		Dim vFormat() As String
		
		' Seven entries for lvSucc's seven columns, with "d" passed for columns 2, 3, 4 and 6.
		vFormat = New String() {"", "", "d", "d", "d", "", "d"}
		
		Call exportToExcel(Me.lvSucc, vFormat)
	End Sub
	
	Private Sub F_ExpToCSVBtn_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles F_ExpToCSVBtn.Click
		
		Call exportToCSV(Me.lvFailed)
	End Sub
	
	Private Sub S_ExpToCSVBtn_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles S_ExpToCSVBtn.Click
		
		Call exportToCSV(Me.lvSucc)
	End Sub

    Private Sub frm_Shown(sender As Object, e As System.EventArgs) Handles Me.Shown
        If fgShown Then Exit Sub
        fgShown = True

        Dim lWidth As Single

        ' Column 2 gets the width left after columns 0 and 1 and an 8-pixel margin; for example, a
        ' width of 400 with columns of 100 and 120 gives 172.
        lWidth = lvFailed.Width - 8
        lWidth = lWidth - lvFailed.Columns(0).Width
        lWidth = lWidth - lvFailed.Columns(1).Width
        lvFailed.Columns(2).Width = CInt(lWidth)

        Dim iholder As Integer

        iholder = lvSucc.Width

        ' The fractions add up to about 0.96, so a width of 600 gives column 0 a width of 104 and
        ' leaves about 25 pixels unassigned.
        lvSucc.Columns(0).Width = CInt(0.1729200652528548 * iholder)
        lvSucc.Columns(1).Width = CInt(0.12398042414355628 * iholder)
        lvSucc.Columns(2).Width = CInt(0.15171288743882544 * iholder)
        lvSucc.Columns(3).Width = CInt(0.1500815660685155 * iholder)
        lvSucc.Columns(4).Width = CInt(0.12234910277324633 * iholder)
        lvSucc.Columns(5).Width = CInt(0.09787928221859707 * iholder)
        lvSucc.Columns(6).Width = CInt(0.13866231647634583 * iholder)


        SetColWidth(lvFailed, 3)
    End Sub

    Private Sub CloseBtn_Click(sender As Object, e As EventArgs) Handles CloseBtn.Click
        Me.Close()
    End Sub

    Private Sub frmObligRpt_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub
End Class
