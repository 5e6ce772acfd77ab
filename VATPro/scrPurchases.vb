' Lists the purchase records of the currently loaded VAT registration, filtered by date range,
' invoice number, description and the unsub checkbox, and opens single records in a modal
' Purchases dialog. Every search goes through PopLV, which hands the filters to the application's
' data connection to fill the list. After the dialog closes, only the affected row is removed,
' rewritten or appended, keyed by purchase ID, and the list is not queried again. The position
' recorded on MouseMove tells the double-click handler which row was hit.
Imports LandaVio

Friend Class scrPurchases
    Inherits System.Windows.Forms.UserControl

#Region "Structures & Variables"
    ''' <summary>
    ''' Written on every mouse move over the list and read by the double-click hit test, because
    ''' DoubleClick's EventArgs carries no position.
    ''' </summary>
    Private VR_curX As Integer              ' x pos of doubleclick event
    Private VR_curY As Integer              ' y pos of doubleclick event

#End Region
    ''' <summary>
    ''' Copies the loaded registration's number and name into the header control; Init and the
    ''' change-registration button both call it.
    ''' </summary>
    Private Sub SetVRLbl()
        UcVatRegDets1.VRN = LoadedVR.SelectVRNoLabel
        UcVatRegDets1.CompName = LoadedVR.SelectVRNameLabel

    End Sub

    Public Sub Init()
        lvPurchases.Items.Clear()
        chkUnsub.Checked = True
        SetVRLbl()
    End Sub

    ''' <summary>
    ''' Any text that parses as a date is rewritten in the current culture's short-date pattern
    ''' ("d"). Text that does not parse is blanked, so the search never gets an unparseable date.
    ''' </summary>
    Private Sub tbDate_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles toDt.Validated, fromDt.Validated

        Dim tb As TextBox = CType(sender, TextBox)
        If tb.Text <> "" Then
            If IsDate(tb.Text) Then
                tb.Text = Format(CDate(tb.Text), "d")
            Else
                tb.Text = ""
            End If
        End If

    End Sub

    Private Sub Search_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles findInvNo.KeyPress, findInvDesc.KeyPress, fromDt.KeyPress, toDt.KeyPress
        ' Pressing Enter in any of the four filter boxes runs the same search as the List button.
        If Asc(e.KeyChar) = Keys.Enter Then popLV()
    End Sub

    Public Sub PopLV()
        Me.ListBtn.Enabled = False
        ' The negation of LoadedVR.IncInActive is passed, and the four trailing flags are fixed
        ' for this screen.
        My.Application.DataCon.PopulatePurchasesLv(Me.lvPurchases, LoadedVR.SelectedVRID, Me.fromDt.Text, Me.toDt.Text, Me.chkUnsub.Checked, Not LoadedVR.IncInActive, Me.findInvDesc.Text, Me.findInvNo.Text, True, False, False, False)
        Me.ListBtn.Enabled = True
    End Sub

    Private Sub ChangeVRBtn_Click(sender As Object, e As EventArgs) Handles ChangeVRBtn.Click
        ' The result of SetSelectedVR is ignored, and the labels are refreshed either way. The
        ' list is not reloaded here.
        If LoadedVR.SetSelectedVR Then
        End If
        SetVRLbl()
    End Sub

    Private Sub ClearBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearBtn.Click
        Me.fromDt.Text = ""
        Me.toDt.Text = ""
        ' Unlike Init, which ticks chkUnsub, Clear unticks it; no search is run.
        Me.chkUnsub.Checked = False
        Me.findInvNo.Text = ""
        Me.findInvDesc.Text = ""
    End Sub

    Private Sub ListBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBtn.Click
        PopLV()
    End Sub

    Private Sub lvPurchases_Filtered_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lvPurchases.DoubleClick
        ' Uses the last recorded mouse position; double-clicking empty space yields no item and
        ' opens nothing.
        Dim lvhti As ListViewHitTestInfo = Me.lvPurchases.HitTest(VR_curX, VR_curY)
        If Not (lvhti.Item Is Nothing) Then
            ' The row Tag holds the purchase ID as text, as UpdateItm sets it.
            Dim PurcID As Long = cLongS(CStr(lvhti.Item.Tag))
            LoadPurchasesRec(PurcID)
        End If
    End Sub

    Private Sub AddPurchasesBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddPurchaseBtn.Click
        ' Passes -1 rather than an existing ID. If the saved record's ID is not already a row key,
        ' UpdateItm appends a new row.
        Call LoadPurchasesRec(-1)
    End Sub

    ''' <summary>
    ''' Loads the record, shows it modally, then patches the list from the dialog's flags, checking
    ''' Deleted before Updated. Any exception is shown in a message box.
    ''' </summary>
    Public Sub LoadPurchasesRec(ByVal vrID As Long)
        Try
            Dim f As New Purchases
            f.PurchasesRec = My.Application.DataCon.GetPurchases(vrID)
            f.LoadData(False)
            f.ShowDialog()
            If f.Deleted Then
                ' The key is the ID that was passed in, so for -1 no row matches and nothing is
                ' removed.
                RemoveItm(Me.lvPurchases, CStr(vrID))
            ElseIf f.Updated Then
                UpdateItm(Me.lvPurchases, f.PurchasesRec, f.VR_CompName, f.VR_VRN)
            End If
            f.Dispose()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub RemoveItm(ByVal lv As ListView, ByVal ky As String)
        If lv.Items.ContainsKey(ky) Then
            lv.Items.RemoveByKey(ky)
        End If

    End Sub

    ''' <summary>
    ''' Rewrites the existing row when the ID key is present; otherwise builds a full row whose
    ''' first two columns come from the dialog's company name and VRN.
    ''' </summary>
    Private Sub UpdateItm(ByVal lv As ListView, ByVal r As LandaVio.Purchases, ByVal CN As String, ByVal VRN As String)
        Dim ky As String = CStr(r.purchaseID)
        If lv.Items.ContainsKey(ky) Then
            ' Sub-item indexes 2 to 9 follow the column order from payment date to gross amount.
            ' Company name and VRN are left as they were.
            With lv.Items(ky)
                .SubItems(2).Text = FormatDt(r.PaytDate)
                .SubItems(3).Text = FormatDt(r.invDate)
                .SubItems(4).Text = r.InvoiceNo
                .SubItems(5).Text = r.purchaseDesc
                .SubItems(6).Text = FormatCurrPS(r.netAmt)
                .SubItems(7).Text = FormatCurrPS(r.RecVAT)
                .SubItems(8).Text = FormatCurrPS(r.NonRecVAT)
                .SubItems(9).Text = FormatCurrPS(r.grossAmt)
            End With
        Else
            ' Add New Item
            Dim itm As New ListViewItem
            itm.Name = ky
            itm.Tag = ky
            itm.Text = CN
            itm.SubItems.Add(VRN)
            itm.SubItems.Add(FormatDt(r.PaytDate))
            itm.SubItems.Add(CStr(FormatDt(r.invDate)))
            itm.SubItems.Add(CStr(r.InvoiceNo))
            itm.SubItems.Add(CStr(r.purchaseDesc))
            itm.SubItems.Add(CStr(FormatCurrPS(r.netAmt)))
            itm.SubItems.Add(FormatCurrPS(r.RecVAT))
            itm.SubItems.Add(FormatCurrPS(r.NonRecVAT))
            itm.SubItems.Add(FormatCurrPS(r.grossAmt))

            lv.Items.Add(itm)
        End If


    End Sub

    Private Sub ViewPurchasesBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ViewPurchaseBtn.Click
        ' Acts only when exactly one row is selected.
        If lvPurchases.SelectedItems.Count = 1 Then
            Dim PurcID As Long = cLongS(CStr(lvPurchases.SelectedItems(0).Tag))
            LoadPurchasesRec(PurcID)
        End If
    End Sub
    
    Private Sub lvPurchases_Filtered_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvPurchases.MouseMove
        VR_curX = e.X
        VR_curY = e.Y
    End Sub

    Private Sub ExpToExcBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExpToExcBtn.Click
        ' One format per column, in column order. Indexes 2 and 3 are the dates and 6 to 9 are
        ' the amounts. These must stay aligned if columns change.
        Dim formats() As String = {"", "", "d", "d", "", "", "£#,##0.00", "£#,##0.00", "£#,##0.00", "£#,##0.00"}
        Export.exportToExcel(lvPurchases, formats)
    End Sub

    Private Sub ImpPurchasesBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImpPurchasesBtn.Click
        ' Hands the purchase references held by mainMenu to the dialog, then stores whatever Refs
        ' it holds after closing, however it was closed.
        Dim f As New SnPMenu(SnPMenu._MenuTyp.Purchases, True)
        f.Refs = mainMenu.PurcRefs
        f.ShowDialog()
        mainMenu.PurcRefs = f.Refs
        f.Dispose()
    End Sub

    Private Sub findInvNo_TextChanged(sender As Object, e As EventArgs) Handles findInvNo.TextChanged

    End Sub

    Private Sub fromDt_TextChanged(sender As Object, e As EventArgs) Handles fromDt.TextChanged

    End Sub
End Class
