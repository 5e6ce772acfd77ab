Imports System.IO
Imports RTIRestore

Public Class RestoreTests

    <Fact>
    Public Sub Restore_PutsThePickedBackupBackAndAsksForTheDataFileUpgrade()
        ' The data file holds "data" from here, so the first backup made below holds that.
        Dim D As String = BackupTests.NewDataFolder()
        Assert.True(BackupTests.NewBackUp(D).BackUpProcess())
        ' The file is changed between backups and again after, so each backup and the live file
        ' hold different text.
        File.WriteAllText(D & "/Settings/Database/VAT Pro.mdb", "later")
        Assert.True(BackupTests.NewBackUp(D).BackUpProcess())
        File.WriteAllText(D & "/Settings/Database/VAT Pro.mdb", "latest")
        File.Delete(D & "/UserDocs/Returns/VR1.xml")

        ' The user picks the older of the two backups, listed second.
        Dim T As New Timer With {.Interval = 50}
        ' Restore is called only after this, so the timer keeps polling every 50 ms until the
        ' restore form is open.
        AddHandler T.Tick, Sub()
                               Dim F As Form = Application.OpenForms.OfType(Of frmRestore).FirstOrDefault()
                               If F Is Nothing Then Exit Sub
                               ' The timer is stopped before the click so that a later tick does
                               ' not click again.
                               T.Stop()
                               F.Controls.OfType(Of ListBox).First().SelectedIndex = 1
                               CType(F.AcceptButton, Button).PerformClick()
                           End Sub
        T.Start()
        Dim R As New cRestore("VAT Pro")
        R.AppDataPath = D
        Dim doUpdate As Boolean
        Assert.True(R.Restore(doUpdate, D & "\Backups"))
        Assert.True(doUpdate)
        ' "data" can only come from the older backup; the newer one holds "later", and the live
        ' file "latest".
        Assert.Equal("data", File.ReadAllText(D & "/Settings/Database/VAT Pro.mdb"))
        Assert.True(File.Exists(D & "/UserDocs/Returns/VR1.xml"))
    End Sub

End Class
