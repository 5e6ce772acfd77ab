' Shows one VAT return, held in the public Ret field, as a read-only summary form and lets the
' user print it. LoadData must be called after Ret is set: it fills the registration combo,
' selects the return's registration, writes each formatted amount into its text box, then picks
' the box label wording from the period end date. Selecting a registration fills the VRN box
' through the combo's change handler, and the print button sends the same Ret to a template
' printer.
Imports LandaVio
Imports LandaVioClass

Friend Class vatRetSum
    Public Ret As VATReturn
    ''' <summary>
    ''' Set to True only while LoadData writes the fields.
    ''' </summary>
    Private fgLoading As Boolean = False

    ''' <summary>
    ''' Reads the Ref of the selected list item, or "" when nothing is selected. Writing parses the
    ''' value as a Long, so "abc", "" or "0" give 0 or less and clear the selection, while "15"
    ''' selects the entry keyed "15".
    ''' </summary>
    Private Property SelectedVRID As String
        Get

            Dim v_Item As Lists.ListFld = CType(cboVatRegs.SelectedItem, Lists.ListFld)
            If v_Item Is Nothing Then Return ""
            Return v_Item.Ref
        End Get
        Set(value As String)
            Dim v_ID As Long
            Long.TryParse(value, v_ID)
            If v_ID > 0 Then
                Lists.SetLFList(cboVatRegs, CStr(v_ID))
            Else
                cboVatRegs.SelectedIndex = -1
            End If
        End Set
    End Property

    Private Sub vatRetSum_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
    End Sub

    Private Sub vatRetSum_Load(eventSender As System.Object, eventArgs As System.EventArgs) Handles MyBase.Load

    End Sub

    Public Sub LoadData()

        ' The combo must be filled before SelectedVRID is assigned, or there is no item to select.
        With My.Application.DataCon
            .PopulateRegCB(cboVatRegs, True, False)
        End With

        fgLoading = True
        ' The registration is shown but cannot be changed here.
        cboVatRegs.Enabled = False
        SelectedVRID = Ret.vatRegistrationID
        periodStartDate.Text = FormatDt(Ret.periodStartDate)
        periodEndDate.Text = FormatDt(Ret.periodEndDate)
        VATSales.Text = FormatCurrPS(Ret.VATSales)
        VATAquisitions.Text = FormatCurrPS(Ret.VATAquisitions)
        VATTotal.Text = FormatCurrPS(Ret.VATTotal)
        VATPurchases.Text = FormatCurrPS(Ret.VATPurchases)
        VATNet.Text = FormatCurrPS(Ret.VATNet)
        totalSales.Text = FormatCurrPS(Ret.totalSales)
        totalPurchase.Text = FormatCurrPS(Ret.totalPurchases)
        totalSupplies.Text = FormatCurrPS(Ret.totalSupplies)
        totalAquisitions.Text = FormatCurrPS(Ret.totalAquisitions)
        fgLoading = False

        ' Runs after the fields are filled because SetLabels reads the formatted end date from
        ' periodEndDate.Text.
        SetLabels()
        EnableTextBoxs()
    End Sub

    Private Sub cboVatRegs_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cboVatRegs.SelectedIndexChanged
        ' A cleared selection, such as one from an unparsable registration ID, blanks the VRN box.
        If cboVatRegs.SelectedIndex < 0 Then
            vrn.Text = ""
        Else
            vrn.Text = My.Application.DataCon.Get_VRNForReg(CLng(SelectedVRID))
        End If
    End Sub

    Private Sub EnableTextBoxs()

        ' The same False flag goes to every amount and date box.
        Dim r_Tmp As Boolean = False
        EnabTB(periodStartDate, r_Tmp)
        EnabTB(periodEndDate, r_Tmp)
        EnabTB(VATSales, r_Tmp)
        EnabTB(VATAquisitions, r_Tmp)
        EnabTB(VATTotal, r_Tmp)
        EnabTB(VATPurchases, r_Tmp)
        EnabTB(VATNet, r_Tmp)
        EnabTB(totalSales, r_Tmp)
        EnabTB(totalPurchase, r_Tmp)
        EnabTB(totalSupplies, r_Tmp)
        EnabTB(totalAquisitions, r_Tmp)
    End Sub

    Private Sub CloseBtn_Click(sender As Object, e As EventArgs) Handles CloseBtn.Click
        Me.Close()
    End Sub

    Private Sub PrintVRBtn_Click(sender As Object, e As EventArgs) Handles PrintVRBtn.Click
        Dim x_Printer As HSDRTIPrinting.TemplatePrinter = Nothing
        Dim v_PrTp As String
        Try

            x_Printer = New HSDRTIPrinting.TemplatePrinter
            x_Printer.AppDataPathString = AppDataPath
            v_PrTp = "VATRET"
            ' If printer preparation fails the method returns before ResetProg is reached.
            If Not x_Printer.PrepPrinter(PRINTRETSINGLEDOC, 1, True) Then
                Exit Sub
            End If

            ' Offsets for the "VATRET" layout shift the template when it is loaded.
            Dim v_Xoff As Decimal = Properties.XOffSet("VATRET")
            Dim v_Yoff As Decimal = Properties.YOffSet("VATRET")

            ' The template name depends on the period end date; if loading fails nothing prints
            ' but ResetProg still runs.
            If x_Printer.LoadTemplate(MoveXSL.GetVRTmpName(Ret.periodEndDate), v_Xoff, v_Yoff) Then
                Dim v_VRPrnt As IVR_PrintData = miscData.GetVRPrintDatFromObj(Ret)

                x_Printer.PrintVatRet(v_VRPrnt)
            End If

            x_Printer.ResetProg()

        Catch ex As Exception
            ' The printer may be Nothing when its constructor threw.
            If x_Printer IsNot Nothing Then
                x_Printer.ResetProg()
            End If
            MsgBox(ex.Message, MsgBoxStyle.Exclamation + MsgBoxStyle.OKOnly, ex.Source)
        End Try
    End Sub
    Private Sub SetLabels()
        ' Both branches set the same four labels, so switching between returns of different
        ' periods always replaces the earlier wording.
        If MoveXSL.IsPreApr2021(periodEndDate.Text) Then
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
