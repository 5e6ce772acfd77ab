' Lists the returns of the registration chosen through LoadedVR, narrowed by the two date boxes
' and the three check boxes, and opens the dialogs that create, view, import and submit returns.
' Any action that may change the returns calls PopLV afterwards so the list reflects the database:
' changing registration, new, view, import and the end of a submission. A new return passes
' through two dialogs that share one VATReturn object. A submission runs on its own thread, and
' its Finish event is brought back to the form's thread before any form is shown.
Imports LandaVio

''' <summary>
''' The VAT Returns screen: the returns of the selected registration with the screen's filters,
''' and new, view, import and submission to HMRC.
''' </summary>
Friend Class scrVATRets
    Private Sub SetVRLbl()
        UcVatRegDets1.VRN = LoadedVR.SelectVRNoLabel
        UcVatRegDets1.CompName = LoadedVR.SelectVRNameLabel
    End Sub

    Public Sub Init()
        lvVATRets.Items.Clear()
        ' Init sets the filter but does not fill the list, so it stays empty until PopLV runs.
        chkUnsub.Checked = True
        SetVRLbl()
    End Sub

    ''' <summary>
    ''' The bridging edition keeps no purchases and sales, so its returns are imported rather than
    ''' generated.
    ''' </summary>
    Public Sub SetBridge()
        NewRetBtn.Visible = Not IsBridge
    End Sub

    Public Sub PopLV()
        ' The List button stays disabled while the fill runs and is enabled again afterwards.
        ListBtn.Enabled = False
        My.Application.DataCon.PopulateVatRetsLv(lvVATRets, LoadedVR.SelectedVRID, fromDt.Text, toDt.Text, chkUnsub.Checked, chkSubToday.Checked, chkDueMonth.Checked, "", "", Not LoadedVR.IncInActive, True)
        ListBtn.Enabled = True
    End Sub

    ''' <summary>
    ''' Validated fires when the box is left. Readable text is rewritten in the culture's short date
    ''' pattern, so under a UK culture "5 April 2021" becomes "05/04/2021". Unreadable text is
    ''' blanked, so PopLV only ever receives a date or "".
    ''' </summary>
    Private Sub tbDate_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles fromDt.Validated, toDt.Validated
        Dim tb As TextBox = sender
        If tb.Text <> "" Then
            If IsDate(tb.Text) Then
                tb.Text = Format(CDate(tb.Text), "d")
            Else
                tb.Text = ""
            End If
        End If
    End Sub

    Private Sub ChangeVRBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeVRBtn.Click
        LoadedVR.SetSelectedVR()
        SetVRLbl()
        PopLV()
    End Sub

    ''' <summary>
    ''' Clearing does not re-list; the old rows stay until List is pressed.
    ''' </summary>
    Private Sub ClearBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearBtn.Click
        fromDt.Text = ""
        toDt.Text = ""
        chkUnsub.Checked = False
        chkSubToday.Checked = False
        chkDueMonth.Checked = False
    End Sub

    Private Sub ListBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBtn.Click
        PopLV()
    End Sub

    Private Sub NewRetBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NewRetBtn.Click
        Try
            Dim F As New newvatRet
            F.Ret = New VATReturn
            F.Ret.InitNew()
            ' The return is tied to a registration only when one is selected (ID above 0);
            ' otherwise the value InitNew gave it is kept.
            If LoadedVR.SelectedVRID > 0 Then F.Ret.vatRegistrationID = CStr(LoadedVR.SelectedVRID)
            F.LoadData()
            F.ShowDialog()
            ' vatRet opens only when newvatRet reports Updated, and it receives the same Ret
            ' object, so it edits the return the first dialog created.
            If F.Updated Then
                Dim F2 As New vatRet
                F2.Ret = F.Ret
                F2.LoadData()
                F2.ShowDialog()
                PopLV()
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub ViewRet()
        ' Zero or several selected rows do nothing; the row's Tag holds the return's ID.
        If lvVATRets.SelectedItems.Count <> 1 Then Exit Sub
        Try
            Dim F As New vatRet
            F.Ret = My.Application.DataCon.GetVatRet(GlobalProcs.cLongS(lvVATRets.SelectedItems(0).Tag))
            F.LoadData()
            F.ShowDialog()
            PopLV()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub ViewRetBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ViewRetBtn.Click
        ViewRet()
    End Sub

    Private Sub lvVATRets_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvVATRets.DoubleClick
        ViewRet()
    End Sub

    Private Sub ImpRetBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImpRetBtn.Click
        Dim frm As New SnPMenu(SnPMenu._MenuTyp.Vat, True)
        ' Refs go in and are copied back so the main menu keeps what the import left; the list is
        ' rebuilt only if an import ran.
        frm.Refs = mainMenu.VATRefs
        frm.ShowDialog()
        mainMenu.VATRefs = frm.Refs
        If frm.ImportRan Then PopLV()
    End Sub

    ''' <summary>
    ''' Sends the selected returns to HMRC once the declaration is accepted, on a worker thread as
    ''' the main menu runs the other HMRC calls; Finish shows what HMRC answered.
    ''' </summary>
    Private Sub SubmitBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SubmitBtn.Click
        If lvVATRets.SelectedItems.Count = 0 Then
            MsgBox("Please select the VAT Returns to be submitted.", MsgBoxStyle.Information, "   Submit VAT Returns")
            Exit Sub
        End If
        If Not AcceptDec() Then Exit Sub
        Dim IDs As New List(Of Long)
        ' The IDs come from the Tags of all selected rows.
        For Each itm As ListViewItem In lvVATRets.SelectedItems
            IDs.Add(GlobalProcs.cLongS(itm.Tag))
        Next
        Dim VAT As New EvtaNor.cVATSub(My.Application.DataCon, RTI.SToB(SERVSTAT), IDs.ToArray, False, UserSettingsFile, xmlPath, SerNo, PinNo, LicNo,
                                     ParentForm.Width, ParentForm.Height, My.Application.Info.ProductName, My.Application.Info.Version.ToString, False)
        AddHandler VAT.Finish, New EvtaNor.cVATSub.FinishEventHandler(AddressOf Finish)
        ' The thread is started and not waited on, so the click returns at once.
        Dim Thread As New System.Threading.Thread(AddressOf VAT.SubmitReturns)
        Thread.Start()
    End Sub

    ''' <summary>
    ''' Raised on the worker thread when the submission ends: shows the returns sent and those
    ''' refused, then lists the returns again.
    ''' </summary>
    Private Sub Finish(ByVal API As EvtaNor.cVATSub, ByVal Proc As EvtaNor.cVATSub.Process, ByVal RV As Boolean)
        ' Invoke calls Finish again on the form's thread with the same arguments, so the report
        ' form and PopLV always run there.
        If Me.InvokeRequired Then
            Me.Invoke(New Constants.dlg_Finish(AddressOf Finish), New Object() {API, Proc, RV})
        Else
            Dim prmpt As New frmVATRetRpt
            prmpt.lvSucc.Items.AddRange(API.Success.ToArray)
            prmpt.lvFailed.Items.AddRange(API.Failed.ToArray)
            prmpt.ShowDialog()
            PopLV()
        End If
    End Sub
End Class
