''' <summary>
''' Restores one of the backups AlnoDor makes: the "&lt;ProductName&gt; yyyy-MM-dd[ NN]" folders under
''' the backup location. The user picks one, and its user settings, mappings, data file and
''' documents are copied back over the current ones in the product's data folder.
''' </summary>
Public Class cRestore

    Protected m_ProductName As String
    Protected m_AppDataPath As String

    Public Sub New(ByVal ProductName As String)
        Dim Pth As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)
        If Not Pth.EndsWith("\") Then Pth &= "\"
        m_ProductName = ProductName
        m_AppDataPath = Pth & "Valvatec Software\" & ProductName
    End Sub

    Public Property AppDataPath() As String
        Get
            Return m_AppDataPath
        End Get
        Set(ByVal Value As String)
            m_AppDataPath = Value
        End Set
    End Property

    ''' <summary>
    ''' True when a backup was put back. doUpdate then says whether it held a data file, which the
    ''' caller must upgrade and reopen; the settings are restored first, so the data file goes where
    ''' the restored settings point.
    ''' </summary>
    Public Function Restore(ByRef doUpdate As Boolean, ByVal Location As String) As Boolean
        Dim Bks As New List(Of String)
        doUpdate = False
        If My.Computer.FileSystem.DirectoryExists(Location) Then
            For Each F As String In My.Computer.FileSystem.GetDirectories(Location, FileIO.SearchOption.SearchTopLevelOnly, m_ProductName & " *")
                Bks.Add(IO.Path.GetFileName(F))
            Next
        End If
        If Bks.Count = 0 Then
            MsgBox("There are no backups in [" & Location & "].", MsgBoxStyle.Exclamation, "   Restore from Backup")
            Return False
        End If

        ' Newest first: the names sort by date, then by their number.
        Bks.Sort(StringComparer.Ordinal)
        Bks.Reverse()
        Dim frm As New frmRestore
        frm.lstBackups.Items.AddRange(Bks.ToArray())
        frm.lstBackups.SelectedIndex = 0
        If frm.ShowDialog() <> DialogResult.OK Then Return False

        Try
            Dim Src As String = Location & IIf(Location.EndsWith("\"), "", "\") & frm.lstBackups.SelectedItem
            Dim US As String = m_AppDataPath & "\Settings\xml\UserSettings.xml"
            RestoreFile(Src & "\UserSettings.xml", US)
            RestoreFile(Src & "\Mappings.xml", m_AppDataPath & "\Settings\xml\Mappings.xml")
            For Each F As String In My.Computer.FileSystem.GetFiles(Src, FileIO.SearchOption.SearchTopLevelOnly, "*.mdb")
                RestoreFile(F, AlnoDor.Settings.GetDataFile(US, m_AppDataPath, m_ProductName))
                doUpdate = True
            Next
            If My.Computer.FileSystem.DirectoryExists(Src & "\Documents") Then
                My.Computer.FileSystem.CopyDirectory(Src & "\Documents", AlnoDor.Settings.GetDocsFolder(US, m_AppDataPath), True)
            End If
            Return True
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "   Restore from Backup")
            Return False
        End Try
    End Function

    ' A file the backup does not hold is left as it is.
    Private Sub RestoreFile(ByVal Src As String, ByVal Dest As String)
        If My.Computer.FileSystem.FileExists(Src) Then
            My.Computer.FileSystem.CopyFile(Src, Dest, True)
        End If
    End Sub

End Class
