Imports LandaVio
Imports LandaVio.GlobalProcs

''' <summary>
''' Asks HMRC whether the agent is authorised for a client, identified by its VAT number and
''' registration date.
''' </summary>
Friend Class frmCheckRel
    ''' <summary>
    ''' Set by LoadAgent and sent to CheckRelationShip as the agent's sender ID, so LoadAgent must
    ''' run before the check button is used.
    ''' </summary>
    Private Agent_SndrID As Long

    Public Sub LoadAgent(ByVal ID As Long)
        Agent_SndrID = ID
        ' The combo is filled before anything is selected, so both boxes start empty until the
        ' user picks a registration.
        My.Application.DataCon.PopulateRegCB(cboVatRegs, False, False)
    End Sub

    Private Sub cboVatRegs_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboVatRegs.SelectedIndexChanged
        ' The list item's Ref holds the registration ID used to look up its stored VRN and date.
        Dim C As Lists.ListFld = cboVatRegs.SelectedItem
        If C Is Nothing Then
            vrn.Text = ""
            VatRegDate.Text = ""
        Else
            ' The date is only a starting value: the user can edit it, and the check button
            ' validates the text again.
            Dim VR As VATReg = My.Application.DataCon.GetVATReg(cLongS(C.Ref))
            vrn.Text = FormatVRN(VR.VRN)
            VatRegDate.Text = FormatDt(VR.VatRegDate)
        End If
    End Sub

    Private Sub CheckBtn_Click(sender As Object, e As EventArgs) Handles CheckBtn.Click
        If cboVatRegs.SelectedItem Is Nothing Then
            MsgBox("Please select the client", MsgBoxStyle.Exclamation, "   Missing Value")
            cboVatRegs.Focus()
            Exit Sub
        End If
        ' An empty or invalid date stops the check here, before any service object is created.
        If Not Validation.ValidateDateString(VatRegDate.Text, True) Then
            MsgBox("Please enter the client's VAT registration date", MsgBoxStyle.Exclamation, "   Missing Value")
            VatRegDate.Focus()
            Exit Sub
        End If
        Try
            ' Any exception from creating cVATSub or from the check itself ends up in the Catch
            ' below as a message box.
            Dim cAPI As New EvtaNor.cVATSub(My.Application.DataCon, SToB(SERVSTAT), Nothing, True, UserSettingsFile, xmlPath, SerNo, PinNo, LicNo,
                                            Width, Height, My.Application.Info.ProductName, My.Application.Info.Version.ToString, False)
            ' Success is shown by cVATSub; a refusal comes back in its Failed list.
            If Not cAPI.CheckRelationShip(Agent_SndrID, Replace(vrn.Text, " ", ""), FormatXD(VatRegDate.Text)) Then
                Dim Msg As String = ""
                ' Each failed item's last subitem is taken as its message, and the messages are
                ' joined one per line.
                For Each LI As ListViewItem In cAPI.Failed
                    If Msg <> "" Then Msg &= vbCrLf
                    Msg &= LI.SubItems(LI.SubItems.Count - 1).Text
                Next
                MsgBox("Check Relationship Failed!" & vbCrLf & Msg, MsgBoxStyle.Exclamation, "   Check Relationship")
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "   Error Occurred")
        End Try
    End Sub

    Private Sub CloseBtn_Click(sender As Object, e As EventArgs) Handles CloseBtn.Click
        Me.Close()
    End Sub
End Class
