Imports LandaVio.GlobalProcs

''' <summary>
''' Edits one purchase invoice. The caller sets PurchasesRec, calls LoadData and shows the form, then
''' reads Deleted, or Updated with VR_CompName and VR_VRN for its list.
''' </summary>
Friend Class Purchases
    ''' <summary>
    ''' LoadData reads every field from this record, and Save overwrites them before passing it to
    ''' SavePurchase.
    ''' </summary>
    Public PurchasesRec As LandaVio.Purchases
    ''' <summary>
    ''' Set only after SavePurchase returns True.
    ''' </summary>
    Public Updated As Boolean = False
    Public Deleted As Boolean = False
    ''' <summary>
    ''' VR_VRN and VR_CompName are filled only on a successful save, from the shown VRN box and the
    ''' selected item's text.
    ''' </summary>
    Public VR_VRN As String = ""
    Public VR_CompName As String = ""

    ''' <summary>
    ''' The getter gives the selected item's Ref, or "" with no selection. The setter clears the
    ''' selection unless the text is a positive whole number; TryParse leaves 0 for "" or "abc".
    ''' </summary>
    Private Property SelectedVRID As String
        Get
            Dim li As LandaVio.Lists.ListFld = cboVatRegs.SelectedItem
            If li Is Nothing Then Return "" Else Return li.Ref
        End Get
        Set(value As String)
            Dim vrId As Long
            Long.TryParse(value, vrId)
            If vrId <= 0 Then
                cboVatRegs.SelectedIndex = -1
            Else
                LandaVio.Lists.SetLFList(cboVatRegs, vrId)
            End If
        End Set
    End Property

    ''' <summary>
    ''' ViewOnly shows the invoice without Save and Delete. A new invoice takes the selected
    ''' registration.
    ''' </summary>
    Public Sub LoadData(ByVal ViewOnly As Boolean)
        ' The list is filled before the selection is set, so that SetLFList has items to match. A
        ' selection change then fills the VRN box through SelectedIndexChanged.
        My.Application.DataCon.PopulateRegCB(cboVatRegs, True, False)
        Dim vrId As String = PurchasesRec.vatRegID
        ' A record without a registration takes the one selected in LoadedVR when it is positive.
        ' So vatRegID "" with LoadedVR.SelectedVRID 7 selects 7, while a stored ID is kept.
        If cLongS(vrId) <= 0 AndAlso LoadedVR.SelectedVRID > 0 Then vrId = CStr(LoadedVR.SelectedVRID)
        SelectedVRID = vrId
        InvoiceNo.Text = PurchasesRec.InvoiceNo
        invDate.Text = FormatDt(PurchasesRec.invDate)
        PaytDate.Text = FormatDt(PurchasesRec.PaytDate)
        invDesc.Text = PurchasesRec.purchaseDesc
        TxnCode.Text = PurchasesRec.TxnCode
        netAmt.Text = Format(PurchasesRec.netAmt, "0.00")
        vatRate.Text = PurchasesRec.vatRate
        RecVAT.Text = Format(PurchasesRec.RecVAT, "0.00")
        NonRecVAT.Text = Format(PurchasesRec.NonRecVAT, "0.00")
        ' Flags are stored as text. Save writes CStr(Checked), which is "True" or "False", and
        ' SToB reads either back.
        chkOverseas.Checked = SToB(PurchasesRec.OverSeasServTxn)
        grossAmt.Text = Format(PurchasesRec.grossAmt, "0.00")
        chkECMbrState.Checked = SToB(PurchasesRec.toECMbrState)
        invNotes.Text = PurchasesRec.purchaseNotes
        ' The code box shows only while transaction codes are in use.
        Label5.Visible = Properties.DB_UseTxnCode
        TxnCode.Visible = Properties.DB_UseTxnCode
        SaveBtn.Visible = Not ViewOnly
        ' Delete is offered only for a stored invoice, one with a positive purchaseID.
        DeleteBtn.Visible = Not ViewOnly AndAlso PurchasesRec.purchaseID > 0
    End Sub

    Private Sub cboVatRegs_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboVatRegs.SelectedIndexChanged
        If cboVatRegs.SelectedIndex < 0 Then
            vrn.Text = ""
        Else
            vrn.Text = FormatVRN(My.Application.DataCon.Get_VRNForReg(CLng(SelectedVRID)))
        End If
    End Sub

    Private Sub tbDate_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles invDate.Validated, PaytDate.Validated
        Dim bx As TextBox = sender
        ' Shared by both date boxes. Text that IsDate accepts is rewritten by FormatDt, while
        ' blank or unreadable text is left for Save to report.
        If bx.Text <> "" AndAlso IsDate(bx.Text) Then bx.Text = FormatDt(bx.Text)
    End Sub

    ''' <summary>
    ''' Checks run in this order: company, required invoice date, optional payment date, then
    ''' amounts. The first failure shows a message, focuses its box and returns False before
    ''' PurchasesRec is touched.
    ''' </summary>
    Private Function Save() As Boolean
        Dim li As LandaVio.Lists.ListFld = cboVatRegs.SelectedItem
        If li Is Nothing Then
            MsgBox("Please select the company", MsgBoxStyle.Exclamation, "   Missing Value")
            cboVatRegs.Focus()
        ElseIf Not Validation.ValidateDateString(invDate.Text, True) Then
            MsgBox("Please enter a valid invoice date", MsgBoxStyle.Exclamation, "   Invalid Value")
            invDate.Focus()
        ElseIf Not Validation.ValidateDateString(PaytDate.Text, False) Then
            MsgBox("Please enter a valid payment date", MsgBoxStyle.Exclamation, "   Invalid Value")
            PaytDate.Focus()
        ElseIf Not (Validation.ValidAmtPence(netAmt.Text, 11) AndAlso Validation.ValidAmtPence(RecVAT.Text, 11) AndAlso Validation.ValidAmtPence(NonRecVAT.Text, 11) AndAlso Validation.ValidAmtPence(grossAmt.Text, 11)) Then
            MsgBox("Please enter valid amounts", MsgBoxStyle.Exclamation, "   Invalid Value")
            netAmt.Focus()
        Else
            PurchasesRec.vatRegID = li.Ref
            PurchasesRec.InvoiceNo = InvoiceNo.Text
            PurchasesRec.invDate = FormatXD(invDate.Text)
            ' The payment date is optional, so a blank one is stored as "" rather than passed to
            ' FormatXD.
            PurchasesRec.PaytDate = If(PaytDate.Text = "", "", FormatXD(PaytDate.Text))
            PurchasesRec.purchaseDesc = invDesc.Text
            PurchasesRec.TxnCode = TxnCode.Text
            PurchasesRec.netAmt = Validation.Amt(netAmt.Text)
            PurchasesRec.vatRate = vatRate.Text
            PurchasesRec.RecVAT = Validation.Amt(RecVAT.Text)
            PurchasesRec.NonRecVAT = Validation.Amt(NonRecVAT.Text)
            PurchasesRec.OverSeasServTxn = CStr(chkOverseas.Checked)
            PurchasesRec.grossAmt = Validation.Amt(grossAmt.Text)
            PurchasesRec.toECMbrState = CStr(chkECMbrState.Checked)
            PurchasesRec.purchaseNotes = invNotes.Text
            If My.Application.DataCon.SavePurchase(PurchasesRec) Then
                Updated = True
                VR_CompName = li.Text
                VR_VRN = vrn.Text
                Return True
            End If
        End If
        Return False
    End Function

    Private Sub SaveBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveBtn.Click
        Try
            ' The form closes only when Save returns True. A False result, or an exception shown
            ' in a message, leaves it open.
            If Save() Then Close()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "   Error Occurred")
        End Try
    End Sub

    Private Sub DeleteBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteBtn.Click
        ' DefaultButton2 makes No the default answer, so pressing Enter does not delete.
        If MsgBox("Delete this purchase invoice?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question Or MsgBoxStyle.DefaultButton2, "   Delete") = MsgBoxResult.Yes Then
            My.Application.DataCon.DeletePurchases(PurchasesRec)
            Deleted = True
            Close()
        End If
    End Sub

    Private Sub CloseBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseBtn.Click
        Close()
    End Sub
End Class
