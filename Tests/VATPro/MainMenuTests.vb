Imports VATPro

Public Class MainMenuTests

    ' Job 1: the main menu opens behind the gate; what it offers follows the registration count.
    <Fact>
    Public Sub MainMenu_OpensWithTheRegistrationCount()
        Using App As New VATProApp
            Dim F As mainMenu = Global.VATPro.My.MyProject.Forms.mainMenu
            F.Show()
            Assert.Equal("All VAT Registrations Selected", F.selVRdetslbl.Text)
            Assert.False(F.VATProcessingToolStripMenuItem.Enabled)
            Assert.False(F.RetrieveDataFromHMRCToolStripMenuItem.Enabled)

            App.AddVATReg("123456782", "First Ltd")
            F.SetVRCompName()
            Assert.True(F.VATProcessingToolStripMenuItem.Enabled)
            Assert.True(F.DR_ObligBtn.Enabled)
            Assert.False(F.SelectRegistrationToolStripMenuItem.Enabled)

            App.AddVATReg("987654321", "Second Ltd")
            F.SetVRCompName()
            Assert.True(F.SelectRegistrationToolStripMenuItem.Enabled)
            F.Close()
        End Using
    End Sub
End Class
