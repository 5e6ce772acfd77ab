' Holds a folder path in a text box under a captioned group box, and raises FolderChanged when
' SetFolder runs or the selection dialog is confirmed; assigning Folder directly raises no event.
Partial Friend Class ucFolder

    Public Event FolderChanged(ByVal Sender As Object, ByVal e As System.EventArgs)

    Public Property Folder() As String
        Get
            Folder = txtFolder.Text
        End Get
        Set(ByVal value As String)
            txtFolder.Text = value
        End Set
    End Property

    Public Property Caption() As String
        Get
            Caption = GroupBox1.Text
        End Get
        Set(ByVal value As String)
            GroupBox1.Text = value
        End Set
    End Property

    Public Sub SetFolder(ByVal S As String, ByVal ST As String)
        Dim FF As String
        ' Adds a backslash only when S lacks one, so "C:\Data" or "C:\Data\" with ST "Out" both
        ' give "C:\Data\Out".
        FF = S & IIf(S.EndsWith("\"), "", "\") & ST
        If Not My.Computer.FileSystem.DirectoryExists(FF) Then
            My.Computer.FileSystem.CreateDirectory(FF)
        End If
        Folder = FF
        ' Raised even when the path is unchanged, with Nothing as the event args.
        RaiseEvent FolderChanged(Me, Nothing)
    End Sub

    Private Sub ChangeBtn_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ChangeBtn.Click
        Dim F As New frmFoldSel
        ' A stale or missing folder is not passed to the dialog.
        If My.Computer.FileSystem.DirectoryExists(Folder) Then F.SetPath(Folder)
        Call F.ShowDialog()
        If F.IsOK Then
            Folder = F.Path
            RaiseEvent FolderChanged(Me, Nothing)
        End If
        F.Dispose()
        F = Nothing
    End Sub

    Private Sub OpenFolderBtn_Click(sender As Object, e As EventArgs) Handles OpenFolderBtn.Click
        ' An empty path is never passed to OpenFile.
        If Folder = "" Then Exit Sub
        Call OpenFile(Folder)
    End Sub
End Class
