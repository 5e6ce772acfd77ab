' Dialog that creates or edits a VAT return for one registration, holding its period start, end
' and due dates. Set Ret before calling LoadData, which fills the registration list, shows Ret's
' dates and may replace them with defaults from SetDefDates. On OK, Save copies the form back into
' Ret and saves it. It then runs the data layer's sales and purchase allocation, recalculates
' amounts and saves again. Updated, VR_CompName and VR_VRN tell the caller what was saved.
Option Explicit On


Imports LandaVio
Imports LandaVio.GlobalProcs

Friend Class newvatRet
    Public Ret As VATReturn
    Public Updated As Boolean = False
    Public VR_VRN As String = ""
    Public VR_CompName As String = ""

    ''' <summary>
    ''' Reading gives the selected item's Ref, or "" when nothing is selected. Writing a value that
    ''' does not parse to a positive Long clears the selection. Any other value selects the matching
    ''' item through Lists.SetLFList.
    ''' </summary>
    Private Property SelectedVRID As String
        Get
            Dim li As Lists.ListFld
            li = cboVatRegs.SelectedItem
            If li Is Nothing Then Return "" Else Return li.Ref
        End Get
        Set(value As String)
            Dim vrId As Long
            Long.TryParse(value, vrId)
            If vrId <= 0 Then
                cboVatRegs.SelectedIndex = -1
            Else
                Lists.SetLFList(cboVatRegs, vrId)
            End If
        End Set
    End Property

    Private Sub UpdateObj()
        Ret.vatRegistrationID = SelectedVRID
        Ret.calcVatTots = "True"
        Ret.periodEndDate = FormatXD(periodEndDate.Text)
        Ret.periodStartDate = FormatXD(periodStartDate.Text)
        Ret.returnDueDate = FormatXD(returnDueDate.Text)
    End Sub

    ''' <summary>
    ''' Returns True only when a registration and a period end date are present and the first
    ''' SaveVATRet succeeds. A missing value shows a message and focuses that control. Exceptions
    ''' are shown, and the result stays False.
    ''' </summary>
    Private Function Save() As Boolean
        Dim Result As Boolean = False
        Try
            Dim li As Lists.ListFld = cboVatRegs.SelectedItem
            If li Is Nothing Then
                MsgBox("Please select the company", MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, "Missing Value")
                cboVatRegs.Focus()
            Else
                If periodEndDate.Text = "" Then
                    MsgBox("Please select the period end date", MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, "Missing Value")
                    periodEndDate.Focus()
                Else
                    UpdateObj()
                    ' Allocation and CalcAmounts use Ret.vatRetID, so the return is saved first.
                    ' The second save then stores the recalculated amounts.
                    If My.Application.DataCon.SaveVATRet(Ret, True) Then
                        My.Application.DataCon.AllocSales(Ret.vatRetID, Ret.periodEndDate, LandaVio.GlobalProcs.cLongS(Ret.vatRegistrationID))
                        My.Application.DataCon.AllocPurchases(Ret.vatRetID, Ret.periodEndDate, LandaVio.GlobalProcs.cLongS(Ret.vatRegistrationID))
                        Ret.CalcAmounts(My.Application.DataCon, Properties.DB_UseTxnCode)
                        My.Application.DataCon.SaveVATRet(Ret, True)
                        Updated = True
                        VR_CompName = li.Text
                        VR_VRN = vrn.Text
                        Result = True
                    End If
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        Return Result
    End Function

    Private fgLoading As Boolean = False
    Public Sub LoadData()
        My.Application.DataCon.PopulateRegCB(cboVatRegs, True, False)
        fgLoading = True
        ' The registration can be changed only while vatRetID is zero or less.
        FindCompBtn.Visible = (LandaVio.GlobalProcs.cLongS(Ret.vatRetID) <= 0)
        cboVatRegs.Enabled = (LandaVio.GlobalProcs.cLongS(Ret.vatRetID) <= 0)
        SelectedVRID = Ret.vatRegistrationID
        periodStartDate.Text = FormatDt(Ret.periodStartDate)
        periodEndDate.Text = FormatDt(Ret.periodEndDate)
        returnDueDate.Text = FormatDt(Ret.returnDueDate)
        ' When no registration is selected and the list holds exactly one, that one is chosen. The
        ' change handler is then called directly to fill the VRN and default dates. Otherwise
        ' SetDefDates runs, and it overwrites the dates shown just above whenever the registration
        ' has a parseable earliest date.
        If ((cboVatRegs.SelectedIndex = -1) And (cboVatRegs.Items.Count = 1)) Then
            cboVatRegs.SelectedIndex = 0
            cboVatRegs_SelectedIndexChanged(cboVatRegs, Nothing)
        Else
            SetDefDates()
        End If
        fgLoading = False
    End Sub
    ''' <summary>
    ''' Reformats text that parses as a date and blanks anything that does not. Because of this,
    ''' invalid period end text fails Save's empty check.
    ''' </summary>
    Private Sub tbDate_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles returnDueDate.Validated, periodStartDate.Validated, periodEndDate.Validated
        Dim bx As TextBox = sender
        If bx.Text <> "" Then
            If IsDate(bx.Text) Then
                bx.Text = FormatDt(bx.Text)
            Else
                bx.Text = ""
            End If
        End If
    End Sub

    Private Sub FindCompBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FindCompBtn.Click
        Dim fg As New selectVatReg
        fg.InitForm(False, False)
        fg.ShowDialog()
        ' Setting SelectedVRID changes the combo selection, which runs the change handler and
        ' refreshes the VRN and dates.
        If fg.IsOK Then SelectedVRID = fg.vrID
    End Sub

    Private Sub cboVatRegs_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboVatRegs.SelectedIndexChanged
        If cboVatRegs.SelectedIndex < 0 Then
            vrn.Text = ""
        Else
            ' SelectedIndex is not negative here, so SelectedVRID holds the Ref of a selected
            ' item.
            vrn.Text = LandaVio.GlobalProcs.FormatVRN(My.Application.DataCon.Get_VRNForReg(CLng(SelectedVRID)))
            SetDefDates()
        End If
    End Sub

    Private Sub CancelBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelBtn.Click
        Close()
    End Sub

    Private Sub OKBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKBtn.Click
        If Save() Then Close()
    End Sub
    ''' <summary>
    ''' Picks the first period that contains the registration's earliest date. It uses StartMonth
    ''' and the first letter of ReportPeriod: A for annual, Q for quarterly, M for monthly. The due
    ''' date is the end of the month after the period end, or two months after when the period ends
    ''' in December. Nothing changes when no registration is selected or the earliest date does not
    ''' parse.
    ''' </summary>
    Public Sub SetDefDates()
        Dim SD As Date, ED As Date, DD As Date
        Try
            Dim vrId As Long = cLongS(SelectedVRID)
            If vrId > 0 Then
                Dim LED As Date
                If Date.TryParse(My.Application.DataCon.GetEarliestDate(vrId), LED) Then
                    Dim VR As VATReg = My.Application.DataCon.GetVATReg(vrId)
                    Dim StMo As Integer = cIntS(VR.StartMonth)
                    Select Case UCase(Mid(VR.ReportPeriod, 1, 1))
                        Case "A"
                            'find current Year End Date
                            SD = New Date(LED.Year, StMo, 1)
                            If SD > LED Then SD = SD.AddYears(-1)
                            ED = SD.AddYears(1).AddDays(-1)
                            If ED.Month = 12 Then
                                DD = SD.AddMonths(14).AddDays(-1)
                            Else
                                DD = SD.AddMonths(13).AddDays(-1)
                            End If
                        Case "Q"
                            'find the end of the quarter start month + 2,5,8,11
                            SD = New Date(LED.Year, StMo, 1)
                            If SD > LED Then SD = SD.AddYears(-1)
                            Do
                                ED = SD.AddMonths(3).AddDays(-1)
                                If LED <= ED Then
                                    If ED.Month = 12 Then
                                        DD = SD.AddMonths(5).AddDays(-1)
                                    Else
                                        DD = SD.AddMonths(4).AddDays(-1)
                                    End If
                                    Exit Do
                                Else
                                    SD = SD.AddMonths(3)
                                End If
                            Loop Until SD > LED
                        Case "M"
                            SD = New Date(LED.Year, LED.Month, 1)
                            ED = SD.AddMonths(1).AddDays(-1)
                            If SD.Month = 12 Then
                                DD = SD.AddMonths(3).AddDays(-1)
                            Else
                                DD = SD.AddMonths(2).AddDays(-1)
                            End If
                    End Select
                    ' Ret stores yyyy-MM-dd text, while the boxes show the FormatDt form.
                    Ret.periodStartDate = Format(SD, "yyyy-MM-dd")
                    Ret.periodEndDate = Format(ED, "yyyy-MM-dd")
                    Ret.returnDueDate = Format(DD, "yyyy-MM-dd")
                    periodStartDate.Text = FormatDt(Ret.periodStartDate)
                    periodEndDate.Text = FormatDt(Ret.periodEndDate)
                    returnDueDate.Text = FormatDt(Ret.returnDueDate)
                End If
            End If
        Catch ex As Exception
            ' Errors such as a StartMonth outside 1 to 12 in New Date are shown here, and Ret and
            ' the boxes are left unchanged.
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "   Error Occurred")
        End Try
    End Sub

End Class
