' Lets the user browse drives and folders, optionally create a subfolder, and confirm a folder
' path. Choosing a drive moves the directory list, and the directory selection is copied into
' Text1. OK copies Text1 into Path and sets IsOK, which Load resets to False, so callers check
' IsOK after the form closes.
Partial Class frmFoldSel

	Public IsOK As Boolean
	Public Path As String

	Public Sub SetPath(ByRef p As String)
		On Error GoTo ErrHandler
		If p <> "" Then
			Drive1.Drive = p
			Dir1.Path = p
			Text1.Text = p
		Else
			Dir1.Path = Drive1.Drive
			Text1.Text = Dir1.Path
		End If
		Exit Sub
ErrHandler:
		DispErr()
	End Sub

	Private Sub CancelBtn_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CancelBtn.Click
		Me.Close()
	End Sub

	Private Sub Dir1_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Dir1.Change
		Text1.Text = Dir1.DirList(Dir1.DirListIndex)
	End Sub

	Private Sub Dir1_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Dir1.SelectedIndexChanged
		Text1.Text = Dir1.DirList(Dir1.DirListIndex)
	End Sub

	Private Sub Drive1_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Drive1.SelectedIndexChanged
		Dim OldPath As String = Dir1.Path
		On Error GoTo ErrHandler
		Dir1.Path = Drive1.Drive
		Exit Sub
ErrHandler:
		DispErr()
		' On a failed drive change, the drive list is set back from the directory list's path,
		' which still holds the previous folder.
		Drive1.Drive = Dir1.Path
	End Sub

	Private Sub frmFoldSel_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		IsOK = False
		Drive1.Drive = "C:"
		Dir1_SelectedIndexChanged(Dir1, New System.EventArgs())
	End Sub

	Private Sub NewFolderBtn_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles NewFolderBtn.Click
		Dim NewPath As String = Text1.Text
		' The trailing backslash lets the folder name appended below form a child path, e.g.
		' C:\Data becomes C:\Data\ and then C:\Data\Reports.
		If Strings.Right(NewPath, 1) <> "\" Then NewPath = NewPath & "\"
		My.Forms.frmFoldSelNew.Path = NewPath
		My.Forms.frmFoldSelNew.ShowDialog()
		If My.Forms.frmFoldSelNew.IsOK Then
			On Error GoTo ErrHandler
			NewPath = NewPath & My.Forms.frmFoldSelNew.Folder
			MkDir(NewPath)
			Dir1.Path = NewPath
			Text1.Text = NewPath
		End If
		Exit Sub
ErrHandler:
		DispErr()
	End Sub

	Private Sub OkBtn_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OkBtn.Click
		Path = Text1.Text
		IsOK = True
		Me.Close()
	End Sub
End Class
