''' <summary>
''' A dialog that collects a from/to date range and the ids to process, which callers read from sdt,
''' edt and retID after it closes. Each date box is reformatted as it is left. OK checks the range
''' before filling retID. The last accepted dates are saved as defaults, and the Load handler puts
''' them back next time.
''' </summary>
Friend Class frmRetReturns
    ''' <summary>
    ''' Stays True unless OK passes every check and retID is not Nothing, so closing by any other
    ''' route reads as cancelled.
    ''' </summary>
    Public Cancelled As Boolean = True
    Public sdt As Date
    Public edt As Date
    Public retID() As Long = Nothing

    Public Sub PrepForm()
        CompName.Text = LoadedVR.SelectVRLabel
        vrn.Text = LoadedVR.SelectedVRN
    End Sub

    Private Sub ChangeVRBtn_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ChangeVRBtn.Click
        If LoadedVR.SetSelectedVR() Then
            'no code - just want to change selected occurence
        End If
        CompName.Text = LoadedVR.SelectVRNameLabel
        vrn.Text = LoadedVR.SelectedVRN
    End Sub

    Private Sub tbDate_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles toDt.Validated, fromDt.Validated
        Dim tb As TextBox = DirectCast(sender, TextBox)
        If tb.Text = "" Then
            'OK
        ElseIf IsDate(tb.Text) Then
            ' Rewrites any text IsDate accepts in the short date form; text it rejects is cleared
            ' instead.
            tb.Text = Format(CDate(tb.Text), "d")
        Else
            tb.Text = ""
        End If
    End Sub

    Private Sub OKBtn_Click(ByVal sender As Object, ByVal e As EventArgs) Handles OKBtn.Click

        If Not Date.TryParse(fromDt.Text, sdt) Then
            MsgBox("Please enter a valid return from date", vbExclamation, "   Invalid Selection")
            Exit Sub
        End If

        If Not Date.TryParse(toDt.Text, edt) Then
            MsgBox("Please enter a valid return to date", vbExclamation, "   Invalid Selection")
            Exit Sub
        End If

        If edt < sdt Then
            MsgBox("The return to date cannot be earlier than the return from date", vbExclamation, "   Invalid Selection")
            Exit Sub
        End If

        ' AddYears(1) allows up to one calendar year, e.g. 1 Jan to 1 Jan of the next year passes,
        ' 2 Jan fails.
        If edt > sdt.AddYears(1) Then
            MsgBox("The return to date cannot be more than 366 days after the return from date", vbExclamation, "   Invalid Selection")
            Exit Sub
        End If

        'check if selected VR or All
        If LoadedVR.SelectedVRID > 0 Then
            ' A positive id means one chosen VR; otherwise every id is fetched from the data
            ' connection.
            retID = New Long() {LoadedVR.SelectedVRID}
        Else
            retID = My.Application.DataCon.API_GetvrIDs()
        End If

        ' If no ids come back the form stays open without a message.
        If Not (retID Is Nothing) Then
            ' save properties (default settings)
            Properties.Default_FromDt = Me.fromDt.Text
            Properties.Default_ToDt = Me.toDt.Text
            Cancelled = False
            Me.Close()
        End If

    End Sub

    Private Sub frmRetReturns_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        Me.fromDt.Text = Properties.Default_FromDt
        Me.toDt.Text = Properties.Default_ToDt
    End Sub

    Private Sub CancelBtn_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CancelBtn.Click
        Me.Close()
    End Sub
End Class
