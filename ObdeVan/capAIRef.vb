' Dialog that accepts an add-in code, checks it by unpacking it against Pin and looking the result
' up as a known reference, then stores it through Con. Callers set Pin and Con before showing the
' form and read IsNewCode and NewCode after it closes.
Imports LandaVio

Public Class capAIRef
    'variables for public use
    Public Pin As String = ""
    Public IsNewCode As Boolean = False
    Public NewCode As String = ""
    Public Con As DataConnection

    'define event handler for the OK button
    Private Sub OKBtn_Click(ByVal sender As System.Object, _
                            ByVal e As System.EventArgs) Handles OKBtn.Click

        If txtCode.Text = "" Then
            MsgBox("Please enter a valid Add-In Code", MsgBoxStyle.Exclamation, _
                   "   Invalid Value")
            txtCode.Focus()
            Exit Sub
        End If
        If Not ValidCode() Then
            MsgBox("The Add-In Code that has been entered is not valid", _
                   MsgBoxStyle.Exclamation, "   Invalid Value")
            txtCode.Focus()
            Exit Sub
        End If

        NewCode = txtCode.Text
        Con.PutAddIn(NewCode)
        ' GENVR1 and GENVR2 exclude each other: the unpacked reference is enabled only if its
        ' counterpart is not already enabled.
        Dim str As String = CodeGen.Unpack(Pin, txtCode.Text)
        If str = "GENVR1" Then
            If Not Con.GetProcFuncEnabled("GENVR2") Then
                Con.SetProcFuncEnabled(str, True)
            End If
        ElseIf str = "GENVR2" Then
            If Not Con.GetProcFuncEnabled("GENVR1") Then
                Con.SetProcFuncEnabled(str, True)
            End If
        End If
        ' Set only on the success path; Cancel leaves it False.
        IsNewCode = True
        Me.Close()
    End Sub

    'function to check if a valid code has been entered
    Private Function ValidCode() As Boolean
        ' An empty unpack result counts as invalid before the reference lookup is tried.
        Dim CALCULATED As String = CodeGen.Unpack(Pin, txtCode.Text)

        If CALCULATED = "" Then
            Return False
        Else
            Return AddInCodes.AddInsCol.IsValidRef(CALCULATED)
        End If
    End Function

    'define event handler for the Cancel button
    Private Sub CancelBtn_Click(ByVal sender As System.Object, _
                            ByVal e As System.EventArgs) Handles CancelBtn.Click
        Me.Close()
    End Sub
End Class
