' Shows a new account's details in one text box until OK closes the form; callers fill it with
' SetText for a sender ID, password and VAT registration number, or with SetTextAA for the longer
' set.
Imports System.Text
Friend Class frmNewUser
    Private Sub OkBtn_Click(sender As Object, e As EventArgs) Handles OkBtn.Click
        Me.Close()
    End Sub

    Private Sub frmNewUser_Load(sender As Object, e As EventArgs) Handles Me.Load

    End Sub
    Public Sub SetText(ID As String, Pwd As String, VRN As String)
        Dim sb As New StringBuilder
        ' {0} is the line break, so each labelled value gets its own line.
        sb.AppendFormat("Sender ID: {1}{0}Sender Password: {2}{0}VAT Registration Number: {3}", vbNewLine, ID, Pwd, VRN)
        TextBox1.Text = sb.ToString
    End Sub

    Public Sub SetTextAA(ID As String, Pwd As String, FN As String, EA As String, ARN As String, grpID As String)
        Dim sb As New StringBuilder
        ' Same layout with six values; whichever setter runs last replaces the whole text.
        sb.AppendFormat("Sender ID: {1}{0}Sender Password: {2}{0}Full Name: {3}{0}Email: {4}{0}ARN: {5}{0}Group Identifier: {6}", vbNewLine, ID, Pwd, FN, EA, ARN, grpID)
        TextBox1.Text = sb.ToString
    End Sub
End Class
