Imports System.IO
Imports VATPro

Public Class BackupMenuTests

    ' Backups go to a folder beside the temporary data file; the documents folder is made.
    Private Shared Function BackupFolder(App As VATProApp) As String
        Dim B As String = Path.Combine(Path.GetDirectoryName(App.DataFile), "Backups")
        Properties.SetBackupLocation(Properties.UserSettingsFile, B)
        Directory.CreateDirectory(App.DocsFolder)
        Return B & "/VAT Pro " & Format(Now, "yyyy-MM-dd")
    End Function

    ' Runs A and answers each dialog it shows: a message box by the next button named (or any
    ' button past the last named), the backup list by its newest backup. Returns the titles of the
    ' message boxes.
    Private Shared Function Answer(A As Action, ParamArray Buttons As String()) As List(Of String)
        Dim Titles As New List(Of String)
        Dim T As New Timer With {.Interval = 50}
        AddHandler T.Tick, Sub()
                               Dim F As Form = Application.OpenForms.Cast(Of Form).LastOrDefault()
                               If TypeOf F Is RTIRestore.frmRestore Then
                                   CType(F.AcceptButton, Button).PerformClick()
                               ElseIf F IsNot Nothing AndAlso F.GetType.Name = "MessageBoxForm" Then
                                   Titles.Add(F.Text)
                                   Dim N As String = Buttons.ElementAtOrDefault(Titles.Count - 1)
                                   F.Controls.OfType(Of Button).OrderBy(Function(X) X.Text <> N).First().PerformClick()
                               End If
                           End Sub
        T.Start()
        A()
        T.Stop()
        Return Titles
    End Function

    ' Tools > Backup, asked and confirmed, twice.
    <Fact>
    Public Sub Backup_MakesANewFolderWithTheDataFileSettingsAndMappingsThenTheNext()
        Using App As New VATProApp
            Dim L As String = BackupFolder(App)
            Dim F As mainMenu = Global.VATPro.My.MyProject.Forms.mainMenu
            F.Show()
            Assert.Equal({"   Create Backup", "   Create Backup"}, Answer(Sub() F.BackupToolStripMenuItem.PerformClick(), "OK", "OK"))
            For Each N As String In {"VAT Pro.mdb", "UserSettings.xml", "Mappings.xml"}
                Assert.True(File.Exists(L & "/" & N), N)
            Next
            Answer(Sub() F.BackupToolStripMenuItem.PerformClick(), "OK", "OK")
            Assert.True(File.Exists(L & " 01/VAT Pro.mdb"))
            ' The data file is open again.
            App.AddVATReg("123456782", "First Ltd")
            F.Close()
        End Using
    End Sub

    ' Tools > Restore from backup puts the data of the backup back and reopens it.
    <Fact>
    Public Sub Restore_PutsTheBackedUpDataBackAndReopensIt()
        Using App As New VATProApp
            BackupFolder(App)
            Dim F As mainMenu = Global.VATPro.My.MyProject.Forms.mainMenu
            F.Show()
            Answer(Sub() F.BackupToolStripMenuItem.PerformClick(), "OK", "OK")
            App.AddVATReg("123456782", "First Ltd")
            Assert.Empty(Answer(Sub() F.RestoreFromBackupToolStripMenuItem.PerformClick()))
            Assert.Equal(0L, Global.VATPro.My.MyProject.Application.DataCon.GetNoVatRegRecs())
            F.Close()
        End Using
    End Sub

    ' The /b start asks and backs up, or changes nothing when cancelled; either way the
    ' start ends there, without the main menu.
    <Fact>
    Public Sub BackupOnlyStart_AsksBacksUpAndEnds()
        Using App As New VATProApp
            Dim L As String = BackupFolder(App)
            Dim E As New ApplicationServices.StartupEventArgs(New ObjectModel.ReadOnlyCollection(Of String)({"/b"}))
            Answer(Sub() Global.VATPro.My.MyProject.Application.BackUpOnly(E), "Cancel")
            Assert.True(E.Cancel)
            Assert.False(Directory.Exists(L))
            E.Cancel = False
            Answer(Sub() Global.VATPro.My.MyProject.Application.BackUpOnly(E), "OK", "OK")
            Assert.True(E.Cancel)
            Assert.True(File.Exists(L & "/VAT Pro.mdb"))
        End Using
    End Sub

End Class
