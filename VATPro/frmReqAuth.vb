Imports LandaVio
Imports LandaVio.GlobalProcs

''' <summary>
''' Sends the agent's authorisation request for one client registration to HMRC. The outcome is
''' shown by cVATSub itself.
''' </summary>
Friend Class frmReqAuth
    ''' <summary>
    ''' LoadAgent sets this value and RequestBtn_Click reads it, so LoadAgent must run before a
    ''' request is sent or the request carries 0.
    ''' </summary>
    Private Agent_SndrID As Long

    Public Sub LoadAgent(ByVal ID As Long)
        Agent_SndrID = ID
        My.Application.DataCon.PopulateRegCB(cboVatRegs, False, False)
    End Sub

    Private Sub cboVatRegs_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboVatRegs.SelectedIndexChanged
        Dim C As Lists.ListFld = cboVatRegs.SelectedItem
        If C Is Nothing Then
            vrn.Text = ""
            ClientType.Text = ""
        Else
            ' The combo item's Ref holds the registration ID. cLongS converts it so the VATReg can
            ' be fetched for the formatted VRN and the client type labels.
            Dim VR As VATReg = My.Application.DataCon.GetVATReg(cLongS(C.Ref))
            vrn.Text = FormatVRN(VR.VRN)
            ClientType.Text = VR.ClientType
        End If
    End Sub

    Private Sub RequestBtn_Click(sender As Object, e As EventArgs) Handles RequestBtn.Click
        Dim C As Lists.ListFld = cboVatRegs.SelectedItem
        If C Is Nothing Then
            MsgBox("Please select the client", MsgBoxStyle.Exclamation, "   Missing Value")
            cboVatRegs.Focus()
            Exit Sub
        End If
        Try
            Dim cAPI As New EvtaNor.cVATSub(My.Application.DataCon, SToB(SERVSTAT), Nothing, True, UserSettingsFile, xmlPath, SerNo, PinNo, LicNo,
                                            Width, Height, My.Application.Info.ProductName, My.Application.Info.Version.ToString, False)
            ' One AgentIDS pairs the agent with the chosen registration, so each click requests
            ' authorisation for exactly one client.
            cAPI.AgntID = {New AgentIDS(Agent_SndrID, cLongS(C.Ref))}
            ' The form closes only when SubmitAgentAuth returns True. Otherwise it stays open, and
            ' errors from building or submitting are shown by the Catch below.
            If cAPI.SubmitAgentAuth() Then Close()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "   Error Occurred")
        End Try
    End Sub

    Private Sub CloseBtn_Click(sender As Object, e As EventArgs) Handles CloseBtn.Click
        Me.Close()
    End Sub
End Class
