''' <summary>
''' Dialog that collects a return date range, an obligation status and a set of IDs, and hands them
''' back through public fields that the caller reads after it closes. PrepForm and the change button
''' fill the name and VRN labels from LoadedVR. The date boxes are normalised as the user leaves
''' them. OK validates the entries, fills Stat and retID, saves the dates as defaults and clears
''' Cancelled.
''' </summary>
Friend Class frmRetOblig
    ''' <summary>
    ''' Starts True, so any close other than a completed OK reports cancellation.
    ''' </summary>
    Public Cancelled As Boolean = True
    Public sdt As Date, edt As Date
    Public HasSDT As Boolean, HasEDT As Boolean
    Public Stat As String = ""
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

    Private Sub tbDate_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles toDt.Validated, fromDt.Validated
        Dim tb As TextBox = DirectCast(sender, TextBox)
        ' An empty box is left empty. Text that parses is rewritten in the culture's short date
        ' pattern, and anything else is cleared.
        If tb.Text = "" Then Exit Sub
        If IsDate(tb.Text) Then
            tb.Text = Format(CDate(tb.Text), "d")
        Else
            tb.Text = ""
        End If
    End Sub
    Private Sub frmRetOblig_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        fromDt.Text = My.Settings.Default_FromDt
        toDt.Text = My.Settings.Default_ToDt
    End Sub

    Private Sub OKBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKBtn.Click
        HasSDT = (fromDt.Text <> "" Or (Not optOpenOb.Checked))
        HasEDT = (toDt.Text <> "" Or (Not optOpenOb.Checked))
        If HasSDT And Not HasEDT Then HasEDT = True
        If HasEDT And Not HasSDT Then HasSDT = True
        If HasSDT Then
            If Not Date.TryParse(fromDt.Text, sdt) Then
                MsgBox("Please enter a valid return from date", vbExclamation, "   Invalid Selection")
                Exit Sub
            End If
        End If
        If HasEDT Then
            If Not Date.TryParse(toDt.Text, edt) Then
                MsgBox("Please enter a valid return to date", vbExclamation, "   Invalid Selection")
                Exit Sub
            End If
        End If
        If HasSDT And HasEDT Then
            If edt < sdt Then
                MsgBox("The return to date cannot be earlier than the return from date", vbExclamation, "   Invalid Selection")
                Exit Sub
            End If
            ' The limit is sdt plus one calendar year, so the same day and month in the next year
            ' still passes.
            If edt > sdt.AddYears(1) Then
                MsgBox("The return to date cannot be more than 366 days after the return from date", vbExclamation, "   Invalid Selection")
                Exit Sub
            End If
        End If
        ' If neither option is checked, Stat keeps its earlier value.
        If optFullOb.Checked Then Stat = "F"
        If optOpenOb.Checked Then Stat = "O"

        ' A positive selected ID becomes a one-element array. Otherwise the IDs come from the data
        ' connection.
        If LoadedVR.SelectedVRID > 0 Then
            ReDim retID(0)
            retID(0) = LoadedVR.SelectedVRID
        Else
            retID = My.Application.DataCon.API_GetvrIDs()
        End If

        ' When retID is Nothing, the form stays open with Cancelled still True and no message.
        If retID IsNot Nothing Then

            My.Settings.Default_FromDt = fromDt.Text
            My.Settings.Default_ToDt = toDt.Text
            Cancelled = False
            Me.Close()
        End If
    End Sub
    Private Sub CancelBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelBtn.Click
        Me.Close()
    End Sub
End Class
