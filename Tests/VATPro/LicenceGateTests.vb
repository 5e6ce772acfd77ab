Imports System.Reflection
Imports Microsoft.Win32
Imports VATPro

''' <summary>
''' VAT Pro's licence gate and licence jobs on a computer with no licence. The program's licence
''' store (the current user's key Licensing.APP_REF) is emptied first and put back afterwards, as
''' is the installed Settings.xml, whose Servers point the online requests at the licence-server
''' stand-in.
''' </summary>
Public Class LicenceGateTests
    Implements IDisposable

    Private Const MadeUpKey As String = "ABCDE-12345-95300-67890-KLMNO"
    ' The message that tells the user the licence server refused the expiry date.
    Friend Const ExpiryRefused As String = "   License Validation: The license could not be validated." & vbCrLf & "License request refused by the license server (EXPDATE)"
    Private ReadOnly Store As New IxneTo.FileLicense With {.AppRef = "VATPRO1", .SerialRegPath = Licensing.APP_REF}
    Private ReadOnly SavedKeys As New List(Of Tuple(Of String, String, Object))
    Private ReadOnly SettingsFile As String = Store.URL_SettingsFile("VATPRO1")
    Private ReadOnly SavedSettings As Byte() = IO.File.ReadAllBytes(SettingsFile)

    Public Sub New()
        Save(Licensing.APP_REF)
        Registry.CurrentUser.DeleteSubKeyTree(Licensing.APP_REF, False)
    End Sub

    Private Sub Save(Pth As String)
        Using K As RegistryKey = Registry.CurrentUser.OpenSubKey(Pth)
            If K Is Nothing Then Exit Sub
            SavedKeys.AddRange(K.GetValueNames().Select(Function(N) Tuple.Create(Pth, N, K.GetValue(N))))
            For Each S As String In K.GetSubKeyNames()
                Save(Pth & "\" & S)
            Next
        End Using
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Registry.CurrentUser.DeleteSubKeyTree(Licensing.APP_REF, False)
        For Each V In SavedKeys
            Using K As RegistryKey = Registry.CurrentUser.CreateSubKey(V.Item1)
                K.SetValue(V.Item2, V.Item3)
            End Using
        Next
        IO.File.WriteAllBytes(SettingsFile, SavedSettings)
        Licensing.PinNo = "" : Licensing.LicNo = "" : Licensing.SerNo = ""
    End Sub

    Private Shared Sub Raise(C As Control, Handler As String)
        GetType(Control).GetMethod(Handler, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(C, {EventArgs.Empty})
    End Sub

    Private Shared Function Ctl(F As Form, Name As String) As Control
        Return F.Controls.Find(Name, True)(0)
    End Function

    ' The start shows the licence dialog (a made-up key refused, the online request refused
    ' by the server), then the About box, and is cancelled, so no main menu is made.
    <Fact>
    Public Sub Start_WithNoLicence_ShowsTheLicenceDialogThenTheAboutBoxAndEnds()
        Dim E As New ApplicationServices.StartupEventArgs(New ObjectModel.ReadOnlyCollection(Of String)({}))
        Dim KeyAnswer As String = "", OnlineAnswer As String = "", Shown As String = ""
        Dim Msgs As List(Of String) = Run(
            Sub() GetType(Global.VATPro.My.MyApplication).GetMethod("MyApplication_Startup", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Global.VATPro.My.MyProject.Application, {Nothing, E}),
            Answer("license", Sub(F)
                                  Ctl(F, "txtLicNo").Text = MadeUpKey
                                  Click(F, "Register License")
                                  KeyAnswer = Ctl(F, "lblMsg").Text
                                  Ctl(F, "txtPin").Text = "95300"
                                  Click(F, "Register Online")
                                  OnlineAnswer = Ctl(F, "lblMsg").Text
                                  Click(F, "Close")
                              End Sub),
            Answer("aboutVELROLIX", Sub(F)
                                        Shown = CType(F, aboutVELROLIX).licensedToLbl.Text
                                        F.Close()
                                    End Sub))
        Assert.Empty(Msgs)
        Assert.Equal("The license number is not valid for this serial number.", KeyAnswer)
        Assert.Equal("License request refused by the license server (TEST)", OnlineAnswer)
        Assert.Equal("Unlicensed Product", Shown)
        Assert.True(E.Cancel)
        Assert.False(Licensing.ProgramLicensed)
    End Sub

    ' The version and support link; clicking the copyright deletes the local
    ' licence, double-clicking the logo resets it and asks for a licence again. The edition is read
    ' from the same store.
    <Fact>
    Public Sub AboutBox_ShowsVersionAndSupportLink_AndItsGesturesClearTheLocalLicence()
        Store.License("LicenseKey") = MadeUpKey
        Assert.Equal("STD", Constants.LicAppTyp)
        Using F As New aboutVELROLIX
            F.Show()
            Assert.Equal("Version " & GetType(aboutVELROLIX).Assembly.GetName().Version.ToString(), F.Label1.Text)
            Assert.Equal("mailto:support@vendor.example", F.LinkLabel1.Links.Cast(Of LinkLabel.Link).Single().LinkData)
            Assert.Equal("Unlicensed Product", F.licensedToLbl.Text)

            Raise(F.Label5, "OnClick")
            Assert.Equal("", Store.License("LicenseKey"))
            Assert.Equal("", Constants.LicAppTyp)

            Store.License("LicenseKey") = MadeUpKey
            Run(Sub() Raise(F.Picture2, "OnDoubleClick"), Answer("license", Sub(L) L.Close()))
            Assert.Equal("", Store.License("LicenseKey"))
        End Using
    End Sub

    ' Tools → Revoke License of numbers the licence server doesn't hold (the local licence
    ' gone meanwhile): the revoke form shows the program's numbers and reports the server's refusal,
    ' and the program keeps running.
    <Fact>
    Public Sub RevokeLicence_WithNoLicence_ReportsTheServersRefusal()
        Using App As New VATProApp
            Licensing.PinNo = "95300" : Licensing.LicNo = MadeUpKey : Licensing.SerNo = "0A1B2-C3D4E-5F6G7-H8K9J-PC"
            Dim M As mainMenu = Global.VATPro.My.MyProject.Forms.mainMenu
            M.Show()
            Dim Shown As String = "", Answer6 As String = ""
            Dim Msgs As List(Of String) = Run(Sub() M.RevokeLicenseToolStripMenuItem.PerformClick(),
                Answer("frmUnLic", Sub(F)
                                       Shown = Ctl(F, "txtPinNo").Text & " " & Ctl(F, "txtLicNo").Text & " " & Ctl(F, "txtSerNo").Text
                                       Click(F, "Revoke License Online")
                                       Answer6 = Ctl(F, "Label6").Text
                                       F.Close()
                                   End Sub),
                Press("MessageBoxForm", "Yes"))
            Assert.Equal("95300 " & MadeUpKey & " 0A1B2-C3D4E-5F6G7-H8K9J-PC", Shown)
            Assert.Equal({"   Revoke License: Are you sure that you wish to revoke this license?"}, Msgs)
            Assert.Equal("License request refused by the license server (REVOKE)", Answer6)
            Assert.True(M.Visible)
            M.Close()
        End Using
    End Sub

    ' Advanced Settings refreshes an expiry date due within a month and offers the licence
    ' for the next year; the server refuses both and the user is told each time.
    <Fact>
    Public Sub AdvancedSettings_ExpiryRefreshAndLicenceRequest_AreRefusedAndTheUserIsTold()
        Dim Expires As Date = Now.Date.AddDays(20)
        Store.License("CurrExpDate") = Format(Expires, "yyyy-MM-dd")
        Using App As New VATProApp
            Dim M As mainMenu = Global.VATPro.My.MyProject.Forms.mainMenu
            M.Show()
            Dim Days As String = "", Offer As String = ""
            Dim Msgs As List(Of String) = Run(Sub() M.AdvancedSettingsToolStripMenuItem.PerformClick(),
                Press("MessageBoxForm", "OK"),
                Answer("frmAdvSett", Sub(F)
                                         Days = CType(F, frmAdvSett).tbDiff.Text
                                         Offer = CType(F, frmAdvSett).ReqLicBtn.Text
                                         CType(F, frmAdvSett).ReqLicBtn.PerformClick()
                                         F.Close()
                                     End Sub),
                Press("MessageBoxForm", "OK"), Press("MessageBoxForm", "Yes"), Press("MessageBoxForm", "OK"))
            Dim NextYear As String = Format(Expires.AddYears(1), "d")
            Assert.Equal({ExpiryRefused, ExpiryRefused, "Request License: Are you sure that you wish to request a license for the year ending " & NextYear,
                          "Error Occurred: License request refused by the license server (REQLIC)"}, Msgs)
            Assert.Equal("20", Days)
            Assert.Equal("Request license for year ending " & NextYear, Offer)
            Assert.Equal(Format(Expires, "yyyy-MM-dd"), Store.License("CurrExpDate"))
            M.Close()
        End Using
    End Sub

    ' The API's Initialise runs the same gate and answers NON_LICENSED.
    <Fact>
    Public Sub ApiInitialise_WithNoLicence_AnswersNonLicensed()
        Dim Api As New cVELROLIXVatPro
        Dim Code As String = "", Desc As String = "", Ok As Boolean = True
        Run(Sub() Ok = Api.Initialise(Code, Desc), Answer("license", Sub(F) F.Close()), Answer("aboutVELROLIX", Sub(F) F.Close()))
        Assert.False(Ok)
        Assert.Equal("NON_LICENSED", Code)
    End Sub

End Class
