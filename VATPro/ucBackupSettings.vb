''' <summary>
''' Displays and edits the backup folder kept in a user settings file. Setting UserSettings loads
''' the saved folder into UcFolder1, and each later FolderChanged writes the folder back to that
''' file, so UserSettings must be set first.
''' </summary>
Friend Class ucBackupSettings
  Protected m_AppDataPath As String
  Protected m_UserSettings As String

  Public Property AppDataPath() As String
    Get
      Return m_AppDataPath
    End Get
    Set(ByVal Value As String)
      m_AppDataPath = Value
    End Set
  End Property

  Public Property UserSettings() As String
    Get
      Return m_UserSettings
    End Get
    Set(ByVal Value As String)
      m_UserSettings = Value
      Call GetPath()
    End Set
  End Property

  Private Sub UcFolder1_FolderChanged(ByVal Sender As Object, ByVal e As System.EventArgs) Handles UcFolder1.FolderChanged
    Call Properties.SetBackupLocation(m_UserSettings, UcFolder1.Folder)
  End Sub

  Private Sub GetPath()
    If m_UserSettings <> "" Then
      ' Dir$ with the Hidden attribute also finds a hidden settings file; if the file is missing,
      ' the control keeps its current folder.
      If Dir$(m_UserSettings, FileAttribute.Hidden) <> "" Then
        UcFolder1.Folder = Properties.GetBackupLocation(m_UserSettings)
      End If
    End If
  End Sub


  Private Sub UcFolder1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles UcFolder1.Load

  End Sub
End Class
