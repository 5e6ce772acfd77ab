Imports LandaVio
Imports LandaVio.GlobalProcs

''' <summary>
''' Shows one VAT return with its nine boxes for editing. The caller sets Ret, calls LoadData and
''' shows the form, then reads Deleted. With DoesSave False, or once the return is submitted, the
''' return is shown for viewing only.
''' </summary>
Friend Class vatRet
    Public Ret As VATReturn
    Public DoesSave As Boolean = True
    Public Deleted As Boolean = False
    Private fgLoading As Boolean = False

    Private Property SelectedVRID As String
        Get
            ' Reads the chosen registration as the Ref text of its list item, or "" when nothing
            ' is selected, which Save treats as missing.
            Dim li As Lists.ListFld = cboVatRegs.SelectedItem
            If li Is Nothing Then Return "" Else Return li.Ref
        End Get
        Set(value As String)
            ' Text that is not a whole number, or is zero or less, clears the selection: "" and
            ' "abc" both leave vrId at 0 and select nothing.
            Dim vrId As Long
            Long.TryParse(value, vrId)
            If vrId <= 0 Then
                cboVatRegs.SelectedIndex = -1
            Else
                Lists.SetLFList(cboVatRegs, vrId)
            End If
        End Set
    End Property

    Private ReadOnly Property CanEdit As Boolean
        Get
            ' Editing needs both the caller's permission and an unsubmitted return, so a submitted
            ' return stays read-only even when DoesSave is True.
            Return DoesSave AndAlso Not SToB(Ret.IsSubmitted)
        End Get
    End Property

    Public Sub LoadData()
        ' The combo is filled first because the SelectedVRID setter looks the registration up
        ' among its items.
        My.Application.DataCon.PopulateRegCB(cboVatRegs, True, False)
        ' While fgLoading is True, Box_TextChanged does nothing, so boxes 3 and 5 show their
        ' stored values instead of being worked out again as each box is filled.
        fgLoading = True
        ' The registration can only be chosen while the return has no ID.
        cboVatRegs.Enabled = (cLongS(Ret.vatRetID) <= 0)
        ' Selecting raises SelectedIndexChanged, which fills in the VRN box for the chosen
        ' registration.
        SelectedVRID = Ret.vatRegistrationID
        periodStartDate.Text = FormatDt(Ret.periodStartDate)
        periodEndDate.Text = FormatDt(Ret.periodEndDate)
        returnDueDate.Text = FormatDt(Ret.returnDueDate)
        ShowAmounts()
        fgLoading = False
        If SToB(Ret.IsSubmitted) Then
            lblStatus.Text = "Submitted " & FormatDt(Ret.submittedDate)
        Else
            lblStatus.Text = "Not submitted"
        End If
        ' Every editable box follows CanEdit, so a read-only return can be looked at but not
        ' changed.
        For Each TB As TextBox In New TextBox() {periodStartDate, periodEndDate, returnDueDate, VATSales, VATAquisitions, VATPurchases, totalSales, totalPurchase, totalSupplies, totalAquisitions}
            EnabTB(TB, CanEdit)
        Next
        ' Boxes 3 and 5 always follow from the others.
        EnabTB(VATTotal, False)
        EnabTB(VATNet, False)
        SaveBtn.Visible = CanEdit
        RecalcBtn.Visible = CanEdit
        ' Only a return that already has an ID above 0 can be deleted; a new, unsaved return has
        ' nothing to delete.
        DeleteBtn.Visible = CanEdit AndAlso Ret.vatRetID > 0
        ' SetLabels reads the period end date, so it has to run after the dates are filled.
        SetLabels()
    End Sub

    Private Sub ShowAmounts()
        ' Boxes 1 to 5 show pounds and pence and boxes 6 to 9 whole pounds, which matches the
        ' checks in Save.
        VATSales.Text = Format(Ret.VATSales, "0.00")
        VATAquisitions.Text = Format(Ret.VATAquisitions, "0.00")
        VATTotal.Text = Format(Ret.VATTotal, "0.00")
        VATPurchases.Text = Format(Ret.VATPurchases, "0.00")
        VATNet.Text = Format(Ret.VATNet, "0.00")
        totalSales.Text = Format(Ret.totalSales, "0")
        totalPurchase.Text = Format(Ret.totalPurchases, "0")
        totalSupplies.Text = Format(Ret.totalSupplies, "0")
        totalAquisitions.Text = Format(Ret.totalAquisitions, "0")
    End Sub

    Private Sub cboVatRegs_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cboVatRegs.SelectedIndexChanged
        If cboVatRegs.SelectedIndex < 0 Then
            vrn.Text = ""
        Else
            ' The selected item's Ref is converted to a Long to look up the VAT number, which is
            ' then formatted for display.
            vrn.Text = FormatVRN(My.Application.DataCon.Get_VRNForReg(CLng(SelectedVRID)))
        End If
    End Sub

    Private Sub tbDate_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles returnDueDate.Validated, periodStartDate.Validated, periodEndDate.Validated
        Dim bx As TextBox = sender
        ' A date the user typed is rewritten in the program's display format; empty or non-date
        ' text is left for Save to reject.
        If bx.Text <> "" AndAlso IsDate(bx.Text) Then bx.Text = FormatDt(bx.Text)
        ' Only the period end date changes the wording of the boxes.
        If bx Is periodEndDate Then SetLabels()
    End Sub

    ''' <summary>
    ''' Box 3 is box 1 plus box 2, and box 5 the difference between boxes 3 and 4.
    ''' </summary>
    Private Sub Box_TextChanged(sender As Object, e As EventArgs) Handles VATSales.TextChanged, VATAquisitions.TextChanged, VATPurchases.TextChanged
        ' Skipped while the boxes are being filled from Ret, so the stored box 3 and 5 values are
        ' kept.
        If fgLoading Then Exit Sub
        Dim Tot As Decimal = Validation.Amt(VATSales.Text) + Validation.Amt(VATAquisitions.Text)
        VATTotal.Text = Format(Tot, "0.00")
        ' Box 5 is the size of the difference, whatever its sign: box 1 120.50 and box 2 0 give
        ' box 3 120.50, and with box 4 200 box 5 is 79.50.
        VATNet.Text = Format(Math.Abs(Tot - Validation.Amt(VATPurchases.Text)), "0.00")
    End Sub

    Private Function Save() As Boolean
        ' Checks run in screen order and stop at the first failure, focusing that box; Ret is only
        ' changed once every check has passed.
        If SelectedVRID = "" Then
            MsgBox("Please select the company", MsgBoxStyle.Exclamation, "   Missing Value")
            cboVatRegs.Focus()
            Return False
        End If
        ' Only the period end date must be given; the start and due dates may be empty and are
        ' then stored as "".
        If Not Validation.ValidateDateString(periodEndDate.Text, True) Then
            MsgBox("Please enter a valid period end date", MsgBoxStyle.Exclamation, "   Invalid Value")
            periodEndDate.Focus()
            Return False
        End If
        If Not (Validation.ValidateDateString(periodStartDate.Text, False) AndAlso Validation.ValidateDateString(returnDueDate.Text, False)) Then
            MsgBox("Please enter valid dates", MsgBoxStyle.Exclamation, "   Invalid Value")
            Return False
        End If
        ' Boxes 3 and 5 are not checked here because Box_TextChanged works them out from boxes 1,
        ' 2 and 4.
        For Each TB As TextBox In New TextBox() {VATSales, VATAquisitions, VATPurchases}
            If Not Validation.ValidAmtPence(TB.Text, 11) Then
                MsgBox("Please enter an amount in pounds and pence", MsgBoxStyle.Exclamation, "   Invalid Value")
                TB.Focus()
                Return False
            End If
        Next
        For Each TB As TextBox In New TextBox() {totalSales, totalPurchase, totalSupplies, totalAquisitions}
            If Not Validation.ValidAmtPounds(TB.Text, 13) Then
                MsgBox("Please enter an amount in whole pounds", MsgBoxStyle.Exclamation, "   Invalid Value")
                TB.Focus()
                Return False
            End If
        Next
        Ret.vatRegistrationID = SelectedVRID
        Ret.periodStartDate = If(periodStartDate.Text = "", "", FormatXD(periodStartDate.Text))
        Ret.periodEndDate = FormatXD(periodEndDate.Text)
        Ret.returnDueDate = If(returnDueDate.Text = "", "", FormatXD(returnDueDate.Text))
        Ret.VATSales = Validation.Amt(VATSales.Text)
        Ret.VATAquisitions = Validation.Amt(VATAquisitions.Text)
        Ret.VATTotal = Validation.Amt(VATTotal.Text)
        Ret.VATPurchases = Validation.Amt(VATPurchases.Text)
        Ret.VATNet = Validation.Amt(VATNet.Text)
        Ret.totalSales = Validation.Amt(totalSales.Text)
        Ret.totalPurchases = Validation.Amt(totalPurchase.Text)
        Ret.totalSupplies = Validation.Amt(totalSupplies.Text)
        Ret.totalAquisitions = Validation.Amt(totalAquisitions.Text)
        ' The result decides whether SaveBtn_Click closes the form.
        Return My.Application.DataCon.SaveVATRet(Ret, True)
    End Function

    ''' <summary>
    ''' Links the registration's unallocated invoices up to the period end to this return and works
    ''' the boxes out again from them. Nothing is kept until Save.
    ''' </summary>
    Private Sub RecalcBtn_Click(sender As Object, e As EventArgs) Handles RecalcBtn.Click
        Try
            ' Invoices are linked only to a return that already has an ID; a new return goes
            ' straight to CalcAmounts.
            If Ret.vatRetID > 0 Then
                My.Application.DataCon.AllocSales(Ret.vatRetID, Ret.periodEndDate, cLongS(Ret.vatRegistrationID))
                My.Application.DataCon.AllocPurchases(Ret.vatRetID, Ret.periodEndDate, cLongS(Ret.vatRegistrationID))
            End If
            Ret.CalcAmounts(My.Application.DataCon, Properties.DB_UseTxnCode)
            ' fgLoading keeps Box_TextChanged from overwriting the box 3 and 5 values that
            ' CalcAmounts produced.
            fgLoading = True
            ShowAmounts()
            fgLoading = False
        Catch ex As Exception
            ' On any failure from the linking or the calculation, the message is shown and the
            ' form stays open.
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "   Error Occurred")
        End Try
    End Sub

    Private Sub SaveBtn_Click(sender As Object, e As EventArgs) Handles SaveBtn.Click
        Try
            ' The form closes only when Save returns True; a failed check or a False from
            ' SaveVATRet leaves the user's entries on screen.
            If Save() Then Close()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "   Error Occurred")
        End Try
    End Sub

    Private Sub DeleteBtn_Click(sender As Object, e As EventArgs) Handles DeleteBtn.Click
        ' DefaultButton2 makes No the default, so pressing Enter alone does not delete the return.
        If MsgBox("Delete this VAT return?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question Or MsgBoxStyle.DefaultButton2, "   Delete") = MsgBoxResult.Yes Then
            ' When DeleteVATRet returns False, Deleted stays False and the form stays open.
            If My.Application.DataCon.DeleteVATRet(Ret) Then
                Deleted = True
                Close()
            End If
        End If
    End Sub

    Private Sub CloseBtn_Click(sender As Object, e As EventArgs) Handles CloseBtn.Click
        Me.Close()
    End Sub

    Private Sub SetLabels()
        ' Only the wording of boxes 2, 4, 8 and 9 differs between the two period ranges.
        If MoveXSL.IsPreApr2021(periodEndDate.Text) Then
            ' Periods that IsPreApr2021 reports for the period end date get the EC wording; all
            ' other periods get the Northern Ireland wording.
            Label8.Text = "Box 2 - VAT due in the period on acquisitions from other member states of the EC"
            Label10.Text = "Box 4 - VAT reclaimed in the period on purchases and other inputs (including acquisitions from the EC)"
            Label14.Text = "Box 8 - Total value of all supplies of goods and related costs, excluding any VAT, to other EC member states"
            Label15.Text = "Box 9 - Total value of all acquisitions of goods and related costs, excluding any VAT, from other EC member states"
        Else
            Label8.Text = "Box 2 - VAT due in the period on acquisitions of goods made in Northern Ireland from EU Member States "
            Label10.Text = "Box 4 - VAT reclaimed in the period on purchases and other inputs (including acquisitions in Northern Ireland from EU member states)"
            Label14.Text = "Box 8 - Total value of dispatches of goods and related costs (excluding VAT) from Northern Ireland to EU Member States"
            Label15.Text = "Box 9 - Total value of acquisitions of goods and related costs (excluding VAT) made in Northern Ireland from EU Member States"
        End If
    End Sub
End Class
