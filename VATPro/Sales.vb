Imports LandaVio.GlobalProcs

''' <summary>
''' Edits one sales invoice. The caller sets salesRec, calls LoadData and shows the form, then
''' reads Deleted, or Updated with VR_CompName and VR_VRN for its list.
''' </summary>
Friend Class Sales
    ''' <summary>
    ''' LoadData reads every field from this record, and Save overwrites them before passing it to
    ''' SaveSales, so it must be set before LoadData.
    ''' </summary>
    Public salesRec As LandaVio.Sales
    ''' <summary>
    ''' True only after SaveSales returns True; Deleted is set only after a confirmed delete.
    ''' </summary>
    Public Updated As Boolean = False
    Public Deleted As Boolean = False
    ''' <summary>
    ''' Both are filled only on a successful save, from the VRN box and the selected item's text.
    ''' </summary>
    Public VR_VRN As String = ""
    Public VR_CompName As String = ""

    ''' <summary>
    ''' Reads as the selected item's Ref, or "". Writing text that is not a positive whole number,
    ''' such as "" or "abc" which TryParse leaves at 0, clears the selection.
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
        ' Filling the list first gives SetLFList items to match. A selection change then shows the
        ' VRN through SelectedIndexChanged.
        My.Application.DataCon.PopulateRegCB(cboVatRegs, True, False)
        Dim vrId As String = salesRec.vatRegID
        ' A new sale with no registration, such as vatRegID "", takes LoadedVR.SelectedVRID when
        ' it is positive; a stored ID wins.
        If cLongS(vrId) <= 0 AndAlso LoadedVR.SelectedVRID > 0 Then vrId = CStr(LoadedVR.SelectedVRID)
        SelectedVRID = vrId
        InvoiceNo.Text = salesRec.InvoiceNo
        invDate.Text = FormatDt(salesRec.invDate)
        PaytDate.Text = FormatDt(salesRec.PaytDate)
        invDesc.Text = salesRec.salesDesc
        TxnCode.Text = salesRec.TxnCode
        netAmt.Text = Format(salesRec.netAmt, "0.00")
        vatRate.Text = salesRec.vatRate
        vatAmt.Text = Format(salesRec.vatAmt, "0.00")
        grossAmt.Text = Format(salesRec.grossAmt, "0.00")
        ' The flag is text. Save stores CStr(Checked), which is "True" or "False", and SToB reads
        ' both back.
        chkECMbrState.Checked = SToB(salesRec.toECMbrState)
        invNotes.Text = salesRec.salesNotes
        ' The code box shows only while transaction codes are in use.
        Label5.Visible = Properties.DB_UseTxnCode
        TxnCode.Visible = Properties.DB_UseTxnCode
        SaveBtn.Visible = Not ViewOnly
        ' Delete only appears for a sale already stored, one with salesID above 0.
        DeleteBtn.Visible = Not ViewOnly AndAlso salesRec.salesID > 0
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
        ' Text that IsDate accepts is normalised by FormatDt; blank or unreadable text is left for
        ' Save to reject.
        If bx.Text <> "" AndAlso IsDate(bx.Text) Then bx.Text = FormatDt(bx.Text)
    End Sub

    ''' <summary>
    ''' Returns False at the first failed check, showing a message, focusing the box and leaving
    ''' salesRec untouched. Only when all checks pass is salesRec filled and SaveSales called.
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
        ElseIf Not (Validation.ValidAmtPence(netAmt.Text, 11) AndAlso Validation.ValidAmtPence(vatAmt.Text, 11) AndAlso Validation.ValidAmtPence(grossAmt.Text, 11)) Then
            MsgBox("Please enter valid amounts", MsgBoxStyle.Exclamation, "   Invalid Value")
            netAmt.Focus()
        Else
            salesRec.vatRegID = li.Ref
            salesRec.InvoiceNo = InvoiceNo.Text
            salesRec.invDate = FormatXD(invDate.Text)
            ' An optional blank payment date is stored as "" instead of going through FormatXD.
            salesRec.PaytDate = If(PaytDate.Text = "", "", FormatXD(PaytDate.Text))
            salesRec.salesDesc = invDesc.Text
            salesRec.TxnCode = TxnCode.Text
            salesRec.netAmt = Validation.Amt(netAmt.Text)
            salesRec.vatRate = vatRate.Text
            salesRec.vatAmt = Validation.Amt(vatAmt.Text)
            salesRec.grossAmt = Validation.Amt(grossAmt.Text)
            salesRec.toECMbrState = CStr(chkECMbrState.Checked)
            salesRec.salesNotes = invNotes.Text
            If My.Application.DataCon.SaveSales(salesRec) Then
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
            ' Only a True result closes the form. A False save, or an exception whose message is
            ' shown, keeps it open for correction.
            If Save() Then Close()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "   Error Occurred")
        End Try
    End Sub

    Private Sub DeleteBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteBtn.Click
        ' No is the default button, so Enter alone does not delete.
        If MsgBox("Delete this sales invoice?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question Or MsgBoxStyle.DefaultButton2, "   Delete") = MsgBoxResult.Yes Then
            My.Application.DataCon.DeleteSales(salesRec)
            Deleted = True
            Close()
        End If
    End Sub

    Private Sub CloseBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseBtn.Click
        Close()
    End Sub
End Class
