''' <summary>
''' Lets the user pick one VAT registration, or all of them, from a filtered list view and stores
''' the choice in the shared SelectedVRID, SelectedVRN and SelectedName values. Any change to the
''' name filter, the VRN filter or the inactive checkbox reloads the list through the data
''' connection, then reselects the current choice. PopLV gates reloading, so Load and Clear can set
''' several controls without one reload per change and then reload once.
''' </summary>
Friend Class frmSetVatReg
    ''' <summary>
    ''' While False, Updated does nothing.
    ''' </summary>
    Private PopLV As Boolean = True

    Private Sub ClearBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearBtn.Click
        PopLV = False
        findVRN.Text = ""
        findCName.Text = ""
        chkIncInAct.Checked = False
        PopLV = True
        Updated()
    End Sub

    Private Sub Updated()
        If PopLV Then
            My.Application.DataCon.PopulateVatRegLV(lvVRS, findCName.Text, findVRN.Text, Not chkIncInAct.Checked, True)
            ' With no filter text and more than one registration, a row tagged 0 labelled "All Vat
            ' Registrations" goes first.
            If findCName.Text = "" And findVRN.Text = "" Then
                If lvVRS.Items.Count > 1 Then
                    Dim lvi As New ListViewItem
                    With lvi
                        .Name = 0
                        .Tag = 0
                        .Text = ""
                        .SubItems.Add("All Vat Registrations")
                    End With
                    lvVRS.Items.Insert(0, lvi)
                End If
            End If

            ' A lone row is selected and the handler is called directly so the shared selection
            ' follows it; otherwise the earlier choice is restored by its ID.
            If lvVRS.Items.Count = 1 Then
                lvVRS.Items(0).Selected = True
                lvVRS_SelectedIndexChanged(Nothing, Nothing)
            Else
                RTI.setLVByData(lvVRS, SelectedVRID)
            End If
            setSVRText()
        End If
    End Sub

    Private Sub frmSetVatReg_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Down Then
            Dim i2 As Integer = 0
            ' Moves one row past the first selected item, clamped to the last row; with nothing
            ' selected, row 0 is chosen.
            If lvVRS.SelectedItems.Count > 0 Then i2 = lvVRS.SelectedItems(i2).Index + 1
            If i2 >= lvVRS.Items.Count Then i2 = lvVRS.Items.Count - 1
            If lvVRS.Items.Count > 0 Then lvVRS.Items(i2).Selected = True
            e.Handled = True
        ElseIf e.KeyCode = Keys.Up Then
            ' With nothing selected, the last row is chosen; otherwise one row up, clamped at 0.
            Dim i2 As Integer = lvVRS.Items.Count - 1
            If lvVRS.SelectedItems.Count > 0 Then i2 = lvVRS.SelectedItems(0).Index - 1
            If i2 < 0 Then i2 = 0
            If lvVRS.Items.Count > 0 Then lvVRS.Items(i2).Selected = True
            e.Handled = True
        End If
    End Sub

    Private Sub frmSetVatReg_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Keeps the checkbox assignment from reloading before the columns are sized.
        PopLV = False
        chkIncInAct.Checked = IncInActive
        Dim Tw As Integer = lvVRS.Width
        ' Widths are fixed fractions of the list width; a 367-pixel list gives columns of 98 and
        ' 234 pixels.
        lvVRS.Columns(0).Width = CInt(0.2670299727520436 * Tw)
        lvVRS.Columns(1).Width = CInt(0.6376021798365122 * Tw)
        PopLV = True
        Updated()
        lvVRS.Focus()
    End Sub
    Private Sub setSVRText()
        Dim s As String = "All"
        ' A positive ID shows "VRN - name"; zero or below shows "All".
        If SelectedVRID > 0 Then s = SelectedVRN & " - " & SelectedName
        lblSVRCap.Text = "Selected Registration: "
        lblSVRVal.Text = s
    End Sub

    Private Sub findCName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles findCName.TextChanged, findVRN.TextChanged, chkIncInAct.CheckedChanged
        ' Records the checkbox in IncInActive, which Load reads to restore it.
        IncInActive = chkIncInAct.Checked
        Updated()
    End Sub

    Private Sub CloseBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseBtn.Click
        Me.Close()
    End Sub

    Private Sub lvVRS_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lvVRS.SelectedIndexChanged
        If lvVRS.SelectedItems.Count > 0 Then
            Dim lvi As ListViewItem = lvVRS.SelectedItems(0)
            ' The "All" row's tag 0 gives an ID of 0, which blanks the name and VRN.
            SelectedVRID = LandaVio.GlobalProcs.cLongS(CStr(lvi.Tag))
            If SelectedVRID > 0 Then
                SelectedName = lvi.SubItems(1).Text
                SelectedVRN = lvi.Text
            Else
                SelectedName = ""
                SelectedVRN = ""
            End If
            setSVRText()
        End If
    End Sub

    Private Sub Label10_Click(sender As Object, e As EventArgs) Handles Label10.Click

    End Sub
End Class
