''' <summary>
''' Dialog that chooses which record IDs to process. OK uses the selected ID when it is above zero,
''' and otherwise takes the array from DataCon.API_GetvrIDs. Cancelled stays True unless retID ends
''' up non-Nothing, so callers should check Cancelled before reading retID.
''' </summary>
Friend Class frmRetPntly
    Public Cancelled As Boolean = True
    Public retID() As Long = Nothing

    Public Sub PrepForm()
        CompName.Text = LoadedVR.SelectVRLabel
        vrn.Text = LoadedVR.SelectedVRN
    End Sub

    Private Sub ChangeVRBtn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChangeVRBtn.Click
        If LoadedVR.SetSelectedVR() Then
        End If
        CompName.Text = LoadedVR.SelectVRNameLabel
        vrn.Text = LoadedVR.SelectedVRN
    End Sub

    Private Sub OKBtn_Click(sender As Object, e As EventArgs) Handles OKBtn.Click
        If LoadedVR.SelectedVRID > 0 Then
            ReDim retID(0)
            retID(0) = LoadedVR.SelectedVRID
        Else
            retID = My.Application.DataCon.API_GetvrIDs()
        End If
        If retID IsNot Nothing Then
            Cancelled = False
            Me.Close()
        End If
    End Sub

    Private Sub CancelBtn_Click(sender As Object, e As EventArgs) Handles CancelBtn.Click
        Me.Close()
    End Sub
End Class
