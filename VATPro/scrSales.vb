' Lists the sales records for the record selected in LoadedVR and lets the user search, view, add
' and export them. The search fields and the list button fill lvSales through
' DataCon.PopulateSalesLv. Double-clicking a row, the view button or the add button opens the
' Sales dialog modally through LoadSalesRec. When the dialog closes, only that row is removed or
' refreshed rather than the whole list being queried again. Rows are keyed by the record ID as a
' string in both Name and Tag, and every lookup here relies on that.
Imports LandaVio

Friend Class scrSales
    Private Sub SetVRLbl()
        UcVatRegDets1.VRN = LoadedVR.SelectVRNoLabel
        UcVatRegDets1.CompName = LoadedVR.SelectVRNameLabel
    End Sub
    ''' <summary>
    ''' Resets the screen: it empties the list without running a query, ticks chkUnsub and refreshes
    ''' the header labels, so the list stays empty until PopLV runs.
    ''' </summary>
    Public Sub Init()
        lvSales.Items.Clear()
        chkUnsub.Checked = True
        SetVRLbl()
    End Sub
    ''' <summary>
    ''' Normalises either date box when focus leaves it: text that parses as a date is rewritten in
    ''' the current culture's short date format, text that does not parse is cleared, and an empty
    ''' box is left alone.
    ''' </summary>
    Private Sub tbDate_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles fromDt.Validated, toDt.Validated
        Dim tb As TextBox
        tb = sender
        If tb.Text <> "" Then
            If IsDate(tb.Text) Then
                tb.Text = Format(CDate(tb.Text), "d")
            Else
                tb.Text = ""
            End If
        End If
    End Sub
    Private Sub Search_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles findInvDesc.KeyPress, findInvNo.KeyPress, toDt.KeyPress, fromDt.KeyPress
        ' Character code 13 is Enter, so pressing Enter in any search box runs the same query as
        ' the list button.
        If Asc(e.KeyChar) = 13 Then
            PopLV()
        End If
    End Sub
    Public Sub PopLV()
        ListBtn.Enabled = False
        ' Filters come straight from the controls; inactive records are excluded when
        ' LoadedVR.IncInActive is False, and the last four flags are fixed.
        My.Application.DataCon.PopulateSalesLv(lvSales, LoadedVR.SelectedVRID, fromDt.Text, toDt.Text, chkUnsub.Checked, Not LoadedVR.IncInActive, _
        findInvDesc.Text, findInvNo.Text, True, False, False, False)
        ListBtn.Enabled = True
    End Sub

    Private Sub ChangeVRBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeVRBtn.Click
        ' The result of SetSelectedVR is not acted on; the labels are refreshed either way.
        If LoadedVR.SetSelectedVR Then
        End If
        SetVRLbl()
    End Sub

    ''' <summary>
    ''' Clears the filters only: unlike Init it unticks chkUnsub and does not refill the list, so
    ''' the next PopLV runs without filters.
    ''' </summary>
    Private Sub ClearBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearBtn.Click
        fromDt.Text = ""
        toDt.Text = ""
        chkUnsub.Checked = False
        findInvNo.Text = ""
        findInvDesc.Text = ""
    End Sub

    Private Sub ListBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBtn.Click
        PopLV()
    End Sub

    ''' <summary>
    ''' Last pointer position over lvSales, written by the MouseMove handler; DoubleClick's
    ''' EventArgs carry no coordinates, so the hit test relies on these.
    ''' </summary>
    Private VR_curX, VR_curY As Integer
    Private Sub lvSales_Filtered_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvSales.DoubleClick
        Dim ht As ListViewHitTestInfo
        ht = lvSales.HitTest(VR_curX, VR_curY)
        ' Double-clicking empty space finds no item and does nothing.
        If Not ht.Item Is Nothing Then
            Dim vrID As Long
            vrID = GlobalProcs.cLongS(ht.Item.Tag)
            LoadSalesRec(vrID)
        End If
    End Sub

    Private Sub AddSalesBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddSalesBtn.Click
        ' ID -1 is passed when adding; if the dialog reports Updated, UpdateItm finds no row keyed
        ' by the saved salesID and appends one.
        LoadSalesRec(-1)
    End Sub
    Public Sub LoadSalesRec(ByVal vrID As Long)
        Try
            Dim frm As New Sales
            frm.salesRec = My.Application.DataCon.GetSales(vrID)
            frm.LoadData(False)
            frm.ShowDialog()
            ' Deleted is checked before Updated, so a record that was both edited and deleted is
            ' only removed. The Long ID converts to its string form, for example 1057 becomes
            ' "1057", which matches the row's Name.
            If frm.Deleted Then
                RemoveItm(lvSales, vrID)
            ElseIf frm.Updated Then
                UpdateItm(lvSales, frm.salesRec, frm.VR_CompName, frm.VR_VRN)
            End If
            ' A form shown with ShowDialog is not disposed when it closes, so it is disposed here
            ' after its results are read.
            frm.Dispose()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    Private Sub RemoveItm(ByVal lv As ListView, ByVal ky As String)
        ' A missing key, such as a record that was never listed, is ignored.
        If lv.Items.ContainsKey(ky) Then
            lv.Items.RemoveByKey(ky)
        End If
    End Sub

    Private Sub UpdateItm(ByVal lv As ListView, ByVal r As LandaVio.Sales, ByVal CN As String, ByVal VRN As String)
        Dim key As String
        key = CStr(r.salesID)
        If lv.Items.ContainsKey(key) Then
            ' SubItems indices 2 to 8 follow the column order in the designer, the order
            ' PopulateSalesLv fills: payment date, invoice date, invoice number and so on. Columns
            ' 0 and 1, company and VRN, are not refreshed here.
            With lv.Items(key)
                .SubItems(2).Text = GlobalProcs.FormatDt(r.PaytDate)
                .SubItems(3).Text = GlobalProcs.FormatDt(r.invDate)
                .SubItems(4).Text = r.InvoiceNo
                .SubItems(5).Text = r.salesDesc
                .SubItems(6).Text = GlobalProcs.FormatCurrPS(r.netAmt)
                .SubItems(7).Text = GlobalProcs.FormatCurrPS(r.vatAmt)
                .SubItems(8).Text = GlobalProcs.FormatCurrPS(r.grossAmt)
            End With
        Else
            ' New rows get all nine columns, with Name and Tag both set to the ID, so later
            ' removal, double-click and view lookups can find them.
            Dim lvi As ListViewItem
            lvi = New ListViewItem
            lvi.Name = key
            lvi.Tag = key
            lvi.Text = CN
            lvi.SubItems.Add(VRN)
            lvi.SubItems.Add(GlobalProcs.FormatDt(r.PaytDate))
            lvi.SubItems.Add(GlobalProcs.FormatDt(r.invDate))
            lvi.SubItems.Add(r.InvoiceNo)
            lvi.SubItems.Add(r.salesDesc)
            lvi.SubItems.Add(GlobalProcs.FormatCurrPS(r.netAmt))
            lvi.SubItems.Add(GlobalProcs.FormatCurrPS(r.vatAmt))
            lvi.SubItems.Add(GlobalProcs.FormatCurrPS(r.grossAmt))
            lv.Items.Add(lvi)
        End If
    End Sub
    Private Sub ViewSalesBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ViewSalesBtn.Click
        ' Nothing happens when no row or several rows are selected.
        If lvSales.SelectedItems.Count = 1 Then
            Dim vrID As Long
            vrID = GlobalProcs.cLongS(lvSales.SelectedItems.Item(0).Tag)
            LoadSalesRec(vrID)

        End If
    End Sub

    Private Sub lvSales_Filtered_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvSales.MouseMove
        VR_curX = e.X
        VR_curY = e.Y
    End Sub
    Private Sub ExpToExcBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExpToExcBtn.Click
        ' Give one format per list column, in order: columns 2 and 3 are dates and columns 6 to 8
        ' are currency.
        Export.exportToExcel(lvSales, New String() {"", "", "d", "d", "", "", "£#,##0.00", "£#,##0.00", "£#,##0.00"})
    End Sub

    Private Sub ImpSalesBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImpSalesBtn.Click
        Dim frm As SnPMenu
        frm = New SnPMenu(SnPMenu._MenuTyp.Sales, True)
        ' Refs is passed through mainMenu.SalesRefs in both directions, so the value left by one
        ' import dialog is handed to the next.
        frm.Refs = mainMenu.SalesRefs
        frm.ShowDialog()
        mainMenu.SalesRefs = frm.Refs
        frm.Dispose()
    End Sub
End Class
