Imports VATPro

Public Class MainMenuTests

    ' The main menu opens behind the gate; what it offers follows the registration count.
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

    ' Select Registration makes the registration found by its number the working one
    ' and the main menu shows it; File, Exit closes the main menu, and the program's shutdown then
    ' releases the data file's lock.
    <Fact>
    Public Sub SelectRegistration_ThenExit()
        Using App As New VATProApp
            App.AddVATReg("123456782", "First Ltd")
            Dim Id As Long = App.AddVATReg("987654321", "Second Ltd")
            Dim F As mainMenu = Global.VATPro.My.MyProject.Forms.mainMenu
            F.Show()
            Dim Listed As Integer
            Run(Sub() F.SelRegBtn.PerformClick(), Answer("frmSetVatReg", Sub(D)
                                                                           Dim S As frmSetVatReg = D
                                                                           Listed = S.lvVRS.Items.Count
                                                                           S.findVRN.Text = "987654321"
                                                                           Click(S, "Close")
                                                                       End Sub))
            Assert.Equal(3, Listed)
            Assert.Equal(Id, LoadedVR.SelectedVRID)
            Assert.Equal("987 6543 21 - Second Ltd", F.selVRdetslbl.Text)

            Assert.DoesNotContain("<UserName />", IO.File.ReadAllText(App.DataFile & "_LOCK"))
            F.ExitToolStripMenuItem.PerformClick()
            Assert.True(F.IsDisposed)
            GetType(ApplicationServices.WindowsFormsApplicationBase).GetMethod("OnShutdown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Global.VATPro.My.MyProject.Application, Nothing)
            Assert.Contains("<UserName />", IO.File.ReadAllText(App.DataFile & "_LOCK"))
        End Using
    End Sub

    ' While another user on another computer holds the data file's lock, a start is refused
    ' with who holds it and since when.
    <Fact>
    Public Sub Lock_HeldByAnotherUser_RefusesTheStart()
        Using App As New VATProApp
            Locking.UnlockPRFile()
            IO.File.WriteAllText(App.DataFile & "_LOCK", "<lock><UserName>jsmith</UserName><CompName>OFFICE-PC</CompName><LockTime>2024-01-02T09:30:00</LockTime></lock>")
            Dim Locked As Boolean = True
            Assert.Equal({"   Application Locked: This application is currently being run on OFFICE-PC by jsmith." & vbCrLf & "This application has been running since 02/01/2024 09:30."},
                         Run(Sub() Locked = Locking.LockPRFile(), Press("MessageBoxForm", "OK")))
            Assert.False(Locked)
        End Using
    End Sub

    ' The /s run shows the Settings dialog alone (its default instance, before any main menu);
    ' a data file chosen there is copied and opened, and the lock is released at the end.
    <Fact>
    Public Sub SettingsOnlyRun_ChangesTheDataFileWithoutTheMainMenu()
        Using App As New VATProApp
            App.AddVATReg("123456782", "First Ltd")
            Dim NewDb As String = IO.Path.Combine(IO.Path.GetDirectoryName(App.DataFile), "Moved.mdb")
            Run(Sub() Global.VATPro.My.MyProject.Forms.frmSetup.ShowDialog(), Answer("frmSetup", Sub(D)
                                                                                                  Dim S As frmSetup = D
                                                                                                  S.SelectFileBtn.PerformClick()
                                                                                                  S.Close()
                                                                                              End Sub), ChooseFile(NewDb))
            Locking.UnlockPRFile("")
            Assert.Equal(1L, Global.VATPro.My.MyProject.Application.DataCon.GetNoVatRegRecs())
            Assert.Equal(NewDb, Properties.PayrollsFile)
            Assert.Contains("<UserName />", IO.File.ReadAllText(App.DataFile & "_LOCK"))
        End Using
    End Sub
End Class
