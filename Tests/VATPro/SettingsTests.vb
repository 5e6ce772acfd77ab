Imports VATPro

''' <summary>
''' The Settings dialog (Setup → Application Settings, or the program run with /s).
''' </summary>
Public Class SettingsTests

    ' "Change" on the alternative location copies the data file to the new file chosen,
    ' which then becomes the data file the program has open.
    <Fact>
    Public Sub DataFileLocation_ChangedCopiesTheDataFileAndReopensIt()
        Using App As New VATProApp
            App.AddVATReg("123456782", "Acme Ltd")
            Dim NewDb As String = IO.Path.Combine(IO.Path.GetDirectoryName(App.DataFile), "Moved.mdb")
            Dim F As New frmSetup
            F.Show()
            Assert.True(F.prAlt.Checked)
            Run(Sub() F.SelectFileBtn.PerformClick(), ChooseFile(NewDb))
            Assert.Equal({NewDb, NewDb, NewDb}, {F.txtAltLoc.Text, Properties.PayrollsFile, Con.Path})
            Assert.Equal(1L, Con.GetNoVatRegRecs())
            F.Close()
        End Using
    End Sub

    ' The documents and backup folders picked in the folder selector, and the proxy
    ' set in Proxy Settings, are kept in the user settings.
    <Fact>
    Public Sub DocumentsBackupFoldersAndProxy_AreKept()
        Using App As New VATProApp
            Dim Docs As String = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetDirectoryName(App.DataFile), "Docs")).FullName
            Dim Backups As String = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetDirectoryName(App.DataFile), "Backups")).FullName
            Dim F As New frmSetup
            F.Show()
            Run(Sub() F.UcFolder1.ChangeBtn.PerformClick(), PickFolder(Docs))
            Run(Sub() F.UcBackupSettings1.UcFolder1.ChangeBtn.PerformClick(), PickFolder(Backups))
            Run(Sub() F.ProxySetBtn.PerformClick(), Answer("frmProxy", Sub(D)
                                                                         All(Of RadioButton)(D).Last().Checked = True
                                                                         All(Of TextBox)(D).First().Text = "127.0.0.1"
                                                                         All(Of TextBox)(D).Last().Text = "3128"
                                                                         Click(D, "OK")
                                                                     End Sub))
            Assert.Equal(Docs & "\", Properties.DOCSFolder)
            Assert.Equal(Backups, Properties.GetBackupLocation(Properties.UserSettingsFile))
            Dim USF As String = Properties.UserSettingsFile
            Assert.Equal({"2", "127.0.0.1", "3128"}, {CStr(CInt(VELROLIXProxySet.Settings.ProxyOption(USF))), VELROLIXProxySet.Settings.ProxyServer(USF), VELROLIXProxySet.Settings.ProxyPort(USF)})
            F.Close()
        End Using
    End Sub

    ' Advanced Settings refuses a password shorter than 3 characters, then keeps the admin
    ' and submission passwords and the sandbox switch; the admin password is then asked for before
    ' VAT Registrations opens, and a wrong one is refused.
    <Fact>
    Public Sub AdvancedSettings_PasswordsAndSandbox()
        Using App As New VATProApp
            Dim F As New frmSetup
            F.Show()
            ' Opening, the window asks the licence server for the expiry date this unlicensed
            ' machine's licence store lacks; the stand-in refuses and the user is told.
            Dim Msgs As List(Of String) = Run(Sub() F.AdvancedSettingBtn.PerformClick(),
                Press("MessageBoxForm", "OK"),
                Answer("frmAdvSett", Sub(D)
                                         Dim A As frmAdvSett = D
                                         A.chkAdminPassword.Checked = True : A.AdminPwd.Text = "ad"
                                         A.CloseBtn.PerformClick()
                                         A.AdminPwd.Text = "adm1"
                                         A.chkSubmissionPassword.Checked = True : A.SubPwd.Text = "sub1"
                                         A.chkMTDTest.Checked = True
                                         A.CloseBtn.PerformClick()
                                     End Sub),
                Press("MessageBoxForm", "OK"))
            Assert.Equal({LicenceGateTests.ExpiryRefused,
                          "   Invalid Password: Please enter an [Administrator Password] with a minimum length of 3 characters."}, Msgs)
            Dim AS1 As AdvSettings = Global.VATPro.My.MyProject.Application.AdvSetting
            Assert.Equal({"adm1", "sub1", "1"}, {AS1.AdminPassword, AS1.SubmissionPassword, Properties.SERVSTAT})
            F.Close()

            Dim M As mainMenu = Global.VATPro.My.MyProject.Forms.mainMenu
            M.Show()
            Msgs = Run(Sub() M.VATRegBtn.PerformClick(),
                Answer("CapPwd", Sub(D)
                                     Dim P As CapPwd = D
                                     P.txtPwd.Text = "wrong" : Click(P, "Ok")
                                     P.txtPwd.Text = "adm1" : Click(P, "Ok")
                                 End Sub),
                Press("MessageBoxForm", "OK"), Answer("frmVATRegs", Sub(D) D.Close()))
            Assert.Equal({"   Invalid Password: The password is not correct."}, Msgs)
            M.Close()
        End Using
    End Sub

    ''' <summary>Answers the folder selector by going into Folder and pressing Ok.</summary>
    Private Shared Function PickFolder(Folder As String) As Tuple(Of String, Action(Of Form))
        Return Answer("frmFoldSel", Sub(D)
                                        Dim S As frmFoldSel = D
                                        S.Dir1.Path = Folder
                                        Click(S, "Ok")
                                    End Sub)
    End Function

End Class
