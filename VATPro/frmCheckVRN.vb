Imports LandaVio
Imports LandaVio.GlobalProcs

''' <summary>
''' Checks VAT numbers with HMRC. One number shows its result in frmChkVRNRes, several go to the
''' frmCVRNRpt report. As requester, the selected registration's number is sent as well and HMRC
''' answers with a consultation number.
''' </summary>
Friend Class frmCheckVRN

    ''' <summary>
    ''' Gets the selected item's Ref, or "" when nothing is selected. Setting a value that is not a
    ''' number, or is zero or less, clears the selection.
    ''' </summary>
    Private Property SelectedVRID As String
        Get
            Dim li As Lists.ListFld = cboVatRegs.SelectedItem
            If li Is Nothing Then Return "" Else Return li.Ref
        End Get
        Set(value As String)
            Dim vrId As Long
            ' TryParse leaves vrId at 0 when parsing fails, so "abc" clears the selection just
            ' like "0".
            Long.TryParse(value, vrId)
            If vrId <= 0 Then
                cboVatRegs.SelectedIndex = -1
            Else
                Lists.SetLFList(cboVatRegs, vrId)
            End If
        End Set
    End Property

    ''' <summary>
    ''' ID is the registration offered as requester; 0 leaves the choice to the user.
    ''' </summary>
    Public Sub LoadAgent(ByVal ID As Long)
        ' The combo must be filled before SelectedVRID is set, or there is nothing to select.
        My.Application.DataCon.PopulateRegCB(cboVatRegs, False, False)
        SelectedVRID = CStr(ID)
        ' The combo stays disabled unless the requester box is ticked, whatever was selected
        ' above.
        SetReq()
    End Sub

    Private Sub SetReq()
        cboVatRegs.Enabled = chkReq.Checked
    End Sub

    Private Sub chkReq_CheckedChanged(sender As Object, e As EventArgs) Handles chkReq.CheckedChanged
        SetReq()
    End Sub

    Private Sub cboVatRegs_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboVatRegs.SelectedIndexChanged
        ' This also covers the selection being cleared by the SelectedVRID setter, which empties
        ' the requester number.
        If cboVatRegs.SelectedIndex < 0 Then
            vrn.Text = ""
        Else
            ' Ref must be numeric here, because CLng throws on other text.
            vrn.Text = FormatVRN(My.Application.DataCon.Get_VRNForReg(CLng(SelectedVRID)))
        End If
    End Sub

    Private Sub CheckBtn_Click(sender As Object, e As EventArgs) Handles CheckBtn.Click
        Dim VRNs As New List(Of String)
        ' Each line is trimmed and has its inner spaces removed, so "GB 123 456 789" becomes
        ' "GB123456789". Blank lines are dropped, and duplicate lines are kept and checked again.
        For Each S As String In txtVRNs.Lines
            S = Replace(Trim(S), " ", "")
            If S <> "" Then VRNs.Add(S)
        Next
        If VRNs.Count = 0 Then
            MsgBox("Please enter the VAT numbers to check", MsgBoxStyle.Exclamation, "   Missing Value")
            txtVRNs.Focus()
            Exit Sub
        End If
        ' When the requester box is unticked, ReqVRN stays "" and the numbers are checked without
        ' a requester.
        Dim ReqVRN As String = ""
        If chkReq.Checked Then
            ' The requester number comes from the displayed text with its spaces removed, so it is
            ' empty when no registration is selected.
            ReqVRN = Replace(vrn.Text, " ", "")
            If ReqVRN = "" Then
                MsgBox("Please select the requesting company", MsgBoxStyle.Exclamation, "   Missing Value")
                cboVatRegs.Focus()
                Exit Sub
            End If
        End If
        Try
            ' The wait cursor is reset on every path, including the Catch, before any dialog or
            ' message appears.
            Cursor = Cursors.WaitCursor
            Dim VAT As New EvtaNor.cVATSub(My.Application.DataCon, SToB(SERVSTAT), Nothing, False, UserSettingsFile, xmlPath, SerNo, PinNo, LicNo,
                                           Me.Width, Me.Height, My.Application.Info.ProductName, My.Application.Info.Version.ToString, False)
            If VRNs.Count = 1 Then
                ' A failed single check has already been shown by ValidateVRN.
                Dim R As EvtaNor.ValidVRN = VAT.ValidateVRN(VRNs(0), ReqVRN, True)
                Cursor = Cursors.Default
                If Not R.IsErr Then
                    Dim F As New frmChkVRNRes
                    F.LoadAgent(R)
                    F.ShowDialog()
                End If
            Else
                Dim lstS As New List(Of ListViewItem), lstE As New List(Of ListViewItem)
                For Each V As String In VRNs
                    ' Here the third argument is False, and each failed number is collected as a
                    ' row instead of stopping the loop.
                    Dim R As EvtaNor.ValidVRN = VAT.ValidateVRN(V, ReqVRN, False)
                    Dim LI As New ListViewItem
                    ' An error row has three columns: the number as entered, the requester number
                    ' and the error message.
                    If R.IsErr Then
                        LI.Text = V
                        LI.SubItems.Add(ReqVRN)
                        LI.SubItems.Add(R.ErrMsg)
                        lstE.Add(LI)
                    Else
                        ' Subitems 5 to 7 and the address Tag are what the report prints and exports.
                        LI.Text = R.Target_VATNumber
                        LI.SubItems.Add(R.Target_Name)
                        ' The subitem shows the comma-separated address, and its Tag keeps
                        ' R.Target_Address for the report.
                        LI.SubItems.Add(R.Target_Address_CommaSep).Tag = R.Target_Address
                        LI.SubItems.Add(R.Target_Postcode)
                        LI.SubItems.Add(R.Target_CountryCode)
                        LI.SubItems.Add(R.ConsultationNumber)
                        LI.SubItems.Add(R.Requester)
                        LI.SubItems.Add(R.Frmt_Processing_Date)
                        lstS.Add(LI)
                    End If
                Next
                Cursor = Cursors.Default
                Dim F As New frmCVRNRpt
                ' The third argument is True when no requester number was sent.
                F.LoadRes(lstS, lstE, ReqVRN = "")
                F.ShowDialog()
            End If
        Catch ex As Exception
            ' The cursor is reset first so that it is not left as a wait cursor behind the message
            ' box.
            Cursor = Cursors.Default
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "   Error Occurred")
        End Try
    End Sub

    Private Sub CloseBtn_Click(sender As Object, e As EventArgs) Handles CloseBtn.Click
        Me.Close()
    End Sub
End Class
