''' <summary>
''' Asks for the name of a new folder under Path. IsOK is True and Folder holds the name only when
''' Ok was pressed with a name that can be a folder.
''' </summary>
Partial Class frmFoldSelNew

	Public IsOK As Boolean
	Public Path As String
	Public Folder As String

	Private Sub frmFoldSelNew_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		' Reset so a reopened form reports not OK until Ok is pressed.
		IsOK = False
		Folder = ""
		Text1.Text = ""
		lblPath.Text = Path
	End Sub

	Private Sub OkBtn_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OkBtn.Click
		Dim N As String = Trim(Text1.Text)
		If N = "" OrElse N.IndexOfAny(IO.Path.GetInvalidFileNameChars) >= 0 OrElse N.Contains("\") Then
			MsgBox("Please enter a valid folder name", MsgBoxStyle.Exclamation, "   New Folder")
			Exit Sub
		End If
		Folder = N
		IsOK = True
		Me.Close()
	End Sub

	Private Sub CancelBtn_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CancelBtn.Click
		Me.Close()
	End Sub
End Class
