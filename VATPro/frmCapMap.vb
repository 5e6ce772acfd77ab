''' <summary>
''' Asks for a profile name when column link mappings change and returns the outcome through public
''' fields that the caller reads after the form closes. SetUp or SetUpForNew sets the text and
''' button layout before the form is shown. Yes or OK sets Save and CanContinue to True, No sets
''' only CanContinue, and Cancel sets both to False.
''' </summary>
Friend Class frmCapMap
    Public Save As Boolean = False
    Public CanContinue As Boolean = False
    Public PrfName As String
    Public IsDef As Boolean
    Public Sub SetUpForNew()
        Me.Text = "   New Profile"
        Label1.Text = ""
        yesBtn.Text = "OK"
        NoBtn.Visible = False
        ' OK takes the slot of the hidden No button.
        yesBtn.Left = NoBtn.Left
        ProfileName.Text = ""
    End Sub
    Public Sub SetUp(ByVal Nm As String, ByVal IsSave As Boolean)
        If IsSave Then
            Label1.Text = "Changes have been made to the column link mappings."
            yesBtn.Text = "OK"
            NoBtn.Visible = False
            yesBtn.Left = NoBtn.Left
        Else
            Label1.Text = "Changes have been made to the column link, do you wish to save these changes?"
            yesBtn.Text = "Yes"
            NoBtn.Visible = True
            ' BW is the gap between No and Cancel, and Yes is placed that gap plus its own width
            ' left of No. For example, with No at 100, widths of 75 and Cancel at 185, BW is 10
            ' and Yes lands at 15.
            Dim BW As Integer = CancelBtn.Left - NoBtn.Left - NoBtn.Width
            yesBtn.Left = NoBtn.Left - (yesBtn.Width + BW)
        End If
        ProfileName.Text = Nm
    End Sub

    Private Sub yesBtn_Click(sender As Object, e As EventArgs) Handles yesBtn.Click
        ' An empty name keeps the form open and sets no fields.
        If ProfileName.Text = "" Then
            MsgBox("Please enter a profile name.", MsgBoxStyle.Exclamation, "   Invalid Value")
            ProfileName.Focus()
        Else
            PrfName = ProfileName.Text
            IsDef = chkDef.Checked
            CanContinue = True
            Save = True
            Me.Close()
        End If
    End Sub

    Private Sub CancelBtn_Click(sender As Object, e As EventArgs) Handles CancelBtn.Click
        Save = False
        CanContinue = False
        Me.Close()
    End Sub

    Private Sub NoBtn_Click(sender As Object, e As EventArgs) Handles NoBtn.Click
        ' Save is left unchanged, so the caller continues without saving.
        CanContinue = True
        Me.Close()
    End Sub

End Class
