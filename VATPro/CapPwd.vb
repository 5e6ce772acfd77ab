''' <summary>
''' Asks for a password and checks it through the caller's CheckPassword. IsValidPassword is True
''' only after a password that passed the check.
''' </summary>
Friend Class CapPwd
    Public Delegate Function PasswordCheck(ByVal P As String) As Boolean
    Public CheckPassword As PasswordCheck
    Public IsValidPassword As Boolean = False

    Private Sub OkBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OkBtn.Click
        If CheckPassword(txtPwd.Text) Then
            IsValidPassword = True
            Close()
        Else
            MsgBox("The password is not correct.", MsgBoxStyle.Exclamation, "   Invalid Password")
            txtPwd.SelectAll()
            txtPwd.Focus()
        End If
    End Sub

    Private Sub CancelBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelBtn.Click
        Close()
    End Sub
End Class
