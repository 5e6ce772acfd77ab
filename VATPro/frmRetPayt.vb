Imports LandaVioClass
Friend Class frmRetPayt
    ''' <summary>
    ''' Stays True unless OK completes, so the caller sees a cancel on every other way out.
    ''' </summary>
    Public Cancelled As Boolean = True
    ''' <summary>
    ''' Filled by TryParse in OKBtn_Click; they hold the accepted range only once Cancelled is
    ''' False.
    ''' </summary>
    Public sdt As Date
    Public edt As Date
    ''' <summary>
    ''' Set by OK to either the one selected VR ID or the list API_GetvrIDs returns.
    ''' </summary>
    Public retID As Long() = Nothing

    ''' <summary>
    ''' Copies the current selection's label and VRN into the display fields.
    ''' </summary>
    Public Sub PrepForm()
        CompName.Text = LoadedVR.SelectVRLabel
        vrn.Text = LoadedVR.SelectedVRN
    End Sub
    Private Sub ChangeVRBtn_Click(sender As Object, e As EventArgs) Handles ChangeVRBtn.Click
        ' The result of SetSelectedVR is not checked; the fields are refreshed either way.
        If (LoadedVR.SetSelectedVR()) Then
        End If
        CompName.Text = LoadedVR.SelectVRNameLabel
        vrn.Text = LoadedVR.SelectedVRN
    End Sub

    Private Sub tbDate_Validated(sender As Object, e As EventArgs) Handles fromDt.Validated, toDt.Validated
        Dim tbDt As TextBox = CType(sender, TextBox)
        If (tbDt.Text <> "") Then
            If (IsDate(tbDt.Text)) Then
                ' Rewrites the text as a culture short date; text that isn't a date is cleared, so
                ' OK reports it as missing.
                tbDt.Text = Format(CDate(tbDt.Text), "d")
            Else
                tbDt.Text = ""
            End If
        End If
    End Sub

    Private Sub OKBtn_Click(sender As Object, e As EventArgs) Handles OKBtn.Click
        ' Checks run in order and stop at the first failure, which shows a message and leaves the
        ' form open.
        If (Date.TryParse(fromDt.Text, sdt) = False) Then
            MsgBox("Please enter a valid return from date", MsgBoxStyle.Exclamation, "   Invalid Selection")
        ElseIf (Date.TryParse(toDt.Text, edt) = False) Then
            MsgBox("Please enter a valid return to date", MsgBoxStyle.Exclamation, "   Invalid Selection")
        ElseIf (Date.Compare(edt, sdt) < 0) Then
            MsgBox("The return to date cannot be earlier than the return from date", MsgBoxStyle.Exclamation, "   Invalid Selection")
        ElseIf ((edt - sdt).TotalDays > 365) Then
            MsgBox("The return to date cannot be more than 365 days after the return from date", MsgBoxStyle.Exclamation, "   Invalid Selection")
        Else
            ' A positive selected ID is used on its own; otherwise the IDs come from the API call.
            If (LoadedVR.SelectedVRID > 0) Then
                retID = {LoadedVR.SelectedVRID}
            Else
                retID = My.Application.DataCon.API_GetvrIDs()
            End If

            ' With no IDs, the form stays open and nothing is saved.
            If Not (retID Is Nothing) Then
                ' These texts become the defaults that the Load handler puts back next time.
                Properties.Default_FromDt = fromDt.Text
                Properties.Default_ToDt = toDt.Text
                Cancelled = False
                Me.Close()
            End If
        End If
    End Sub

    Private Sub frmRetPayt_Load(sender As Object, e As EventArgs) Handles Me.Load
        fromDt.Text = Properties.Default_FromDt
        toDt.Text = Properties.Default_ToDt
    End Sub

    Private Sub CancelBtn_Click(sender As Object, e As EventArgs) Handles CancelBtn.Click
        ' Closes without touching Cancelled, so the caller sees a cancel.
        Me.Close()
    End Sub
End Class
