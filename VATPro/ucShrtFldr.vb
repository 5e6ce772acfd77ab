' A folder picker control whose text box holds the chosen path. SetFolder builds a subfolder path,
' creates it if needed and raises FolderChanged. ChangeBtn opens frmFoldSel, starting at the
' current folder, or at the default stored under UseDefaultPthName when no folder is set. When the
' user confirms, the control takes the new path and stores its parent as the next default. Then it
' raises FolderChanged.
Option Strict Off
Option Explicit On
Friend Class ucShrtFldr
    Inherits System.Windows.Forms.UserControl
    Public Event FolderChanged(ByVal Sender As Object, ByVal e As System.EventArgs)
    Protected m_UseDefaultPthName As String = ""
    Public Property UseDefaultPthName() As String
        Get
            UseDefaultPthName = m_UseDefaultPthName
        End Get
        Set(ByVal Value As String)
            m_UseDefaultPthName = Value
        End Set
    End Property
    Public Property Folder() As String
        Get
            Folder = txtFolder.Text
        End Get
        Set(ByVal Value As String)
            txtFolder.Text = Value
        End Set
    End Property
    Public Sub SetFolder(ByVal S As String, ByVal ST As String)
        Dim Fol As String
        ' Adds a separator only when needed: "C:\Data" or "C:\Data\" with ST "Out" both give
        ' "C:\Data\Out".
        Fol = S & IIf(S.EndsWith("\"), "", "\") & ST
        If My.Computer.FileSystem.DirectoryExists(Fol) = False Then
            My.Computer.FileSystem.CreateDirectory(Fol)
        End If
        Folder = Fol
        ' The event is raised with Nothing as its EventArgs, so handlers must not read e.
        RaiseEvent FolderChanged(Me, Nothing)
    End Sub
    Private Sub ChangeBtn_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ChangeBtn.Click
        Dim F As New frmFoldSel
        If Folder = "" AndAlso (m_UseDefaultPthName <> "") Then
            F.SetPath(Properties.DefaultPth(m_UseDefaultPthName))
        Else
            F.SetPath(Folder)
        End If
        F.ShowDialog()
        If F.IsOK = True Then
            Folder = F.Path
            SetDefPth(F.Path)
            RaiseEvent FolderChanged(Me, Nothing)
        End If
        ' The dialog is disposed only after F.Path has been read.
        F.Dispose()
        F = Nothing
    End Sub
    Private Sub OpenFolderBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpenFolderBtn.Click
        If Folder = "" Then Exit Sub
        OpenFile(Folder)
    End Sub
    Private Sub SetDefPth(ByVal pth As String)
        If m_UseDefaultPthName = "" Then
            Exit Sub
        End If
        Dim di As System.IO.DirectoryInfo = My.Computer.FileSystem.GetDirectoryInfo(pth)
        ' Saving the parent means choosing C:\Data\Out stores C:\Data. A root folder has no
        ' parent, so the default stays unchanged.
        Dim Up As System.IO.DirectoryInfo = di.Parent
        If Up IsNot Nothing Then
            Properties.DefaultPth(m_UseDefaultPthName) = Up.FullName
        End If
    End Sub
End Class
