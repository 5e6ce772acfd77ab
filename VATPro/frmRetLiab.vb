''' <summary>
''' Dialog that asks for a return date range and the VR IDs to report on. Load restores the last
''' saved dates, and leaving either date box tidies its text. OK checks the range and picks the IDs,
''' then saves the dates and closes. Callers read Cancelled, sdt, edt and retID once it closes.
''' PrepForm fills the VR labels before showing.
''' </summary>
Friend Class frmRetLiab
    ''' <summary>
    ''' Stays True unless OK succeeds, so closing any other way reports a cancel.
    ''' </summary>
    Public Cancelled As Boolean = True
    ''' <summary>
    ''' sdt and edt are filled only by TryParse in OK, so they are meaningful only after a
    ''' successful OK.
    ''' </summary>
    Public sdt As Date
    Public edt As Date

    ''' <summary>
    ''' Holds either the one selected ID or the list from the data connection; read it only when
    ''' Cancelled is False.
    ''' </summary>
    Public retID() As Long = Nothing

    Public Sub PrepForm()
        CompName.Text = LoadedVR.SelectVRLabel
        vrn.Text = LoadedVR.SelectedVRN
    End Sub

    Private Sub ChangeVRBtn_Click(sender As Object, e As EventArgs) Handles ChangeVRBtn.Click
        If LoadedVR.SetSelectedVR() Then
        End If
        CompName.Text = LoadedVR.SelectVRNameLabel
        vrn.Text = LoadedVR.SelectedVRN
    End Sub

    Private Sub tbDate_Validated(sender As Object, e As EventArgs) Handles toDt.Validated, fromDt.Validated
        Dim tb As TextBox = CType(sender, TextBox)

        If tb.Text <> "" Then
            If IsDate(tb.Text) Then
                ' Invalid text is cleared so OK rejects it. Valid text becomes the current
                ' culture's short date.
                tb.Text = Format(CDate(tb.Text), "d")
            Else
                tb.Text = ""
            End If
        End If
    End Sub

    Private Sub OKBtn_Click(sender As Object, e As EventArgs) Handles OKBtn.Click
        If Not Date.TryParse(fromDt.Text, sdt) Then
            MsgBox("Please enter a valid return from date", vbExclamation, "   Invalid Selection")
        ElseIf Not Date.TryParse(toDt.Text, edt) Then
            MsgBox("Please enter a valid return to date", vbExclamation, "   Invalid Selection")
        ElseIf edt < sdt Then
            MsgBox("The return to date cannot be earlier than the return from date", vbExclamation, "   Invalid Selection")
        ElseIf (edt - sdt).TotalDays > 365 Then
            MsgBox("The return to date cannot be more than 365 days after the return from date", vbExclamation, "   Invalid Selection")
        Else
            ' An ID of zero or below means no single VR is selected, so the IDs come from the data
            ' connection instead.
            If LoadedVR.SelectedVRID > 0 Then
                retID = {LoadedVR.SelectedVRID}
            Else
                retID = My.Application.DataCon.API_GetvrIDs()
            End If

            ' With no IDs the dialog stays open, the dates are not saved and Cancelled stays True.
            If retID IsNot Nothing Then
                ' The saved text is what Load puts back the next time the form opens.
                Properties.Default_FromDt = fromDt.Text
                Properties.Default_ToDt = toDt.Text

                Cancelled = False
                Me.Close()
            End If
        End If
    End Sub

    Private Sub frmRetLiab_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        fromDt.Text = Properties.Default_FromDt
        toDt.Text = Properties.Default_ToDt
    End Sub

    Private Sub CancelBtn_Click(sender As Object, e As EventArgs) Handles CancelBtn.Click
        Me.Close()
    End Sub

End Class
