Imports System.IO
Imports System.Reflection
Imports IxneTo
Imports Microsoft.Win32

''' <summary>
''' The licence gate through IxneTo and LanraRex as the program calls them, on a computer with no
''' licence. Each test has its own application reference: its licence store is a registry key of its
''' own, its settings file (pointing at the licence-server stand-in on STANDIN_PORT) a data folder of
''' its own, and its program folder a temporary one.
''' </summary>
Public Class LicenceTests
    Implements IDisposable

    ''' <summary>
    ''' GetRandomFileName with its dot removed gives each test instance a reference of its own, so
    ''' the registry key and data folder it leads to never collide with another test's.
    ''' </summary>
    Private ReadOnly Ref As String = "LICTEST" & Path.GetRandomFileName().Replace(".", "")
    ''' <summary>
    ''' Store shares the test's reference and is used apart from the cLicence under test: it
    ''' supplies the registry path and settings-file path, and reads or writes stored licence values
    ''' directly so that tests can set up or check state.
    ''' </summary>
    Private ReadOnly Store As New FileLicense With {.AppRef = Ref}
    ''' <summary>
    ''' Holds the text of each message box that Drive answered, in the order the boxes were seen;
    ''' tests check it with Single, so exactly one box is expected where they do.
    ''' </summary>
    Private ReadOnly Messages As New List(Of String)
    ''' <summary>
    ''' The third group of this key is the same as the PIN typed in the first test and given to the
    ''' revoke test; Numbers_GetTheirDashes shows that PinNo is read from that group.
    ''' </summary>
    Private Const MadeUpKey As String = "ABCDE-12345-95300-67890-KLMNO"

    Public Sub New()
        ' When STANDIN_PORT is unset, 8790 is used.
        Dim Port As String = If(Environment.GetEnvironmentVariable("STANDIN_PORT"), "8790")
        Dim Url As String = "http://127.0.0.1:" & Port & "/licence/"
        ' The data folder has to exist before WriteAllText, which does not create folders.
        Directory.CreateDirectory(Path.GetDirectoryName(Store.URL_SettingsFile(Ref)))
        ' LicTest is left empty on purpose: the expiry-refresh test checks that it is filled in
        ' from the License address and written back.
        File.WriteAllText(Store.URL_SettingsFile(Ref), "<VATPRO><Servers><License>" & Url & "license.aspx</License><LicTest />" &
                          "<Revoke>" & Url & "revoke.aspx</Revoke></Servers></VATPRO>")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' False stops an exception when the key was never created, as happens in tests that never
        ' store anything.
        Registry.CurrentUser.DeleteSubKeyTree(Store.SerialRegPath, False)
        ' Removes, with all its contents, the folder three levels above the settings file, so each
        ' test's data folder goes with it.
        Directory.Delete(Path.GetDirectoryName(Path.GetDirectoryName(Path.GetDirectoryName(Store.URL_SettingsFile(Ref)))), True)
    End Sub

    ' As Licensing.GetLic makes it, with this test's application reference.
    Private Function NewLic() As cLicence
        Dim L As New cLicence(False, "VAT Pro")
        L.SerialRegPath = Store.SerialRegPath
        ' A new empty folder under the temp path serves as the program folder, so no two licences
        ' share one.
        L.AppPath = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(L.AppPath)
        L.PinName = "VAT Pro"
        L.AppRef = Ref
        L.AppName = "VAT Pro"
        L.Version = "1"
        L.FullVersion = "1.0.0.0"
        L.IsUserNoReq = False
        Return L
    End Function

    ' While the code under test runs, acts once on the form of that name when it shows, and
    ' answers message boxes Yes keeping their text in Messages (timers tick in the modal loops).
    Private Function Drive(FormName As String, Act As Action(Of Form)) As IDisposable
        ' Seen makes sure each message box is recorded and answered only once, even though the
        ' timer ticks every 50 ms while the box is still closing; Done makes sure Act runs on only
        ' the first matching form.
        Dim Seen As New HashSet(Of Form)
        Dim Done As Boolean = False
        Return New Timers(
            Sub()
                For Each F As Form In Open("MessageBoxForm")
                    If Seen.Add(F) Then
                        ' The text comes by reflection from a non-public instance field of the
                        ' message-box form; setting DialogResult on a modally shown form closes
                        ' it.
                        Messages.Add(CStr(F.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(F)))
                        F.DialogResult = DialogResult.Yes
                    End If
                Next
            End Sub,
            Sub()
                For Each F As Form In Open(FormName)
                    ' Done is set before Act runs, so a tick that fires in a modal loop opened by
                    ' Act (a message box after a button click, say) cannot run Act a second time.
                    If Act IsNot Nothing AndAlso Not Done Then Done = True : Act(F)
                Next
            End Sub)
    End Function

    ' The visible forms of this thread whose type or name is given.
    Private Shared Function Open(Name As String) As List(Of Form)
        ' InvokeRequired being False limits the match to forms created on the test's thread, and
        ' matching either Name or type name lets callers pass either one.
        Return Application.OpenForms.Cast(Of Form).Where(Function(F) Not F.InvokeRequired AndAlso F.Visible AndAlso
                                                             (F.Name = Name OrElse F.GetType().Name = Name)).ToList()
    End Function

    ''' <summary>
    ''' These timers raise Tick through the thread's message loop, so they keep firing while the
    ''' code under test sits in ShowDialog or a message box.
    ''' </summary>
    Private Class Timers
        Implements IDisposable
        Private ReadOnly Tms As New List(Of Timer)
        Public Sub New(ParamArray Ticks() As Action)
            For Each T As Action In Ticks
                Dim Tm As New Timer With {.Interval = 50}
                AddHandler Tm.Tick, Sub() T()
                Tm.Start()
                Tms.Add(Tm)
            Next
        End Sub
        Public Sub Dispose() Implements IDisposable.Dispose
            Tms.ForEach(Sub(Tm) Tm.Dispose())
        End Sub
    End Class

    Private Shared Function Ctl(F As Form, Name As String) As Control
        ' Searches nested containers too and takes the first match; a missing name throws rather
        ' than returning Nothing.
        Return F.Controls.Find(Name, True)(0)
    End Function

    <Fact>
    Public Sub Start_WithNoLicence_DialogRefusesMadeUpKeyAndServerRefusesOnlineRequest()
        Dim Lic As cLicence = NewLic()
        Dim Serial As String = "", KeyAnswer As String = "", OnlineAnswer As String = ""
        ' CheckLicence shows the licence form modally; this action works it the way a user would
        ' and closes it, which lets CheckLicence return.
        Using Drive("license", Sub(F)
                                   Serial = Ctl(F, "serNo").Text
                                   Ctl(F, "txtLicNo").Text = MadeUpKey
                                   CType(Ctl(F, "RegBtn"), Button).PerformClick()
                                   KeyAnswer = Ctl(F, "lblMsg").Text
                                   Ctl(F, "txtPin").Text = "95300"
                                   CType(Ctl(F, "OnlineBtn"), Button).PerformClick()
                                   OnlineAnswer = Ctl(F, "lblMsg").Text
                                   CType(Ctl(F, "CloseBtn"), Button).PerformClick()
                               End Sub)
            ' The first run is inside the seven-day window, which VAT Pro ignores: it reads ProgramLicensed.
            Assert.True(Lic.CheckLicence())
        End Using
        ' Four groups of five word characters, then a final group of any length.
        Assert.Matches("^(\w{5}-){4}\w+$", Serial)
        Dim idt As String = "", sDt As String = ""
        Lic.GetDatesFromSerial(Serial, idt, sDt)
        ' The date part read from the serial is today's date as ddyyMM, so the serial records the
        ' day it was first shown.
        Assert.Equal(Format(Now.Date, "ddyyMM"), sDt)
        Assert.Equal("The license number is not valid for this serial number.", KeyAnswer)
        Assert.Equal("License request refused by the license server (TEST)", OnlineAnswer)
        Assert.False(Lic.ProgramLicensed)
        Assert.Equal("Unlicensed Product " & vbCr & "(7 Days Remaining)", Lic.LicenseNumber)
        ' Neither refusal stored a key.
        Assert.Equal("", Store.License("LicenseKey"))
    End Sub

    <Fact>
    Public Sub FirstRunWindow_IsSevenDaysFromTheFirstRun_AndClearingTheLicenceKeepsIt()
        ' This value is written as the first-run date three days back; from the seven-day window
        ' that leaves 7 − 3 = 4 days.
        Store.Setting("", False) = Format(Now.Date.AddDays(-3), "yyyyMMdd")
        Dim Lic As cLicence = NewLic()
        ' Closing the form at once makes CheckLicence decide from the stored dates alone.
        Using Drive("license", Sub(F) F.Close())
            Assert.True(Lic.CheckLicence())
        End Using
        Assert.EndsWith("(4 Days Remaining)", Lic.LicenseNumber)

        Store.License("LicenseKey") = MadeUpKey
        ' Eight days back is past the seven-day window, so once the key is cleared the check has
        ' to fail.
        Store.Setting("", False) = Format(Now.Date.AddDays(-8), "yyyyMMdd")
        Lic.KillLicenceFile()
        Assert.Equal("", Store.License("LicenseKey"))
        Using Drive("license", Sub(F) F.Close())
            Assert.False(Lic.CheckLicence())
        End Using
        ' After the window has passed, the days-remaining suffix is no longer shown.
        Assert.Equal("Unlicensed Product", Lic.LicenseNumber)
    End Sub

    <Fact>
    Public Sub LicenceFile_ForATamperedSerial_IsRejected()
        Dim Lic As cLicence = NewLic()
        Dim Fits As Boolean, Tampered As Boolean
        Using Drive("license", Sub(F)
                                   Dim Ser As String = Ctl(F, "serNo").Text
                                   ' Flips the third character, to 1 if it was 0 and to 0
                                   ' otherwise, so Bad always differs from Ser by exactly one
                                   ' character.
                                   Dim Bad As String = Ser.Substring(0, 2) & If(Ser(2) = "0"c, "1", "0") & Ser.Substring(3)
                                   ' AppPath has no trailing separator, so this file sits next to
                                   ' the program folder, not inside it.
                                   Dim FN As String = Lic.AppPath & "reply.lic"
                                   Dim S As String = "", L As String = "", U As String = "", idt As String = "", sDt As String = ""
                                   ' The reply file holds the serial on its first line and the key
                                   ' on its second; the same ByRef outputs are reused for both
                                   ' loads.
                                   File.WriteAllLines(FN, {Ser, MadeUpKey})
                                   Fits = Lic.LoadLicenceFileV2(CType(F, license), FN, S, L, U, idt, sDt)
                                   File.WriteAllLines(FN, {Bad, MadeUpKey})
                                   Tampered = Lic.LoadLicenceFileV2(CType(F, license), FN, S, L, U, idt, sDt)
                                   F.Close()
                               End Sub)
            ' The result is ignored here; the call is only made to bring up the form the action
            ' works on.
            Lic.CheckLicence()
        End Using
        Assert.True(Fits)
        Assert.False(Tampered)
    End Sub

    <Fact>
    Public Sub Numbers_GetTheirDashes()
        Store.License("LicenseKey") = "ABCDE12345FGHIJ67890KLMNO"
        Dim Lic As cLicence = NewLic()
        ' A key stored without dashes gets one after every five characters when read:
        ' ABCDE12345FGHIJ67890KLMNO becomes ABCDE-12345-FGHIJ-67890-KLMNO.
        Assert.Equal("ABCDE-12345-FGHIJ-67890-KLMNO", Lic.ReadLicenceFile())
        Assert.Equal("FGHIJ", Lic.PinNo)
        ' The revoke code has five groups of six word characters joined by dashes.
        Assert.Matches("^(\w{6}-){4}\w{6}$", Lic.GenerateRevokeCode("0A1B2-C3D4E-5F6G7-H8K9J-PC", "95300"))
    End Sub

    <Fact>
    Public Sub Revoke_OfALicenceTheServerDoesNotHold_ShowsItsRefusal()
        Dim Rvk As New LanraRex.RevokeAppClass With {.CL = NewLic(), .PinNo = "95300", .LicNo = MadeUpKey, .SerNo = "0A1B2-C3D4E-5F6G7-H8K9J-PC"}
        Dim Answer As String = ""
        Dim Revoked As Boolean
        Using Drive("frmUnLic", Sub(F)
                                    CType(Ctl(F, "OnlineBtn"), Button).PerformClick()
                                    Answer = Ctl(F, "Label6").Text
                                    F.Close()
                                End Sub)
            ' RevokeLicense first asks for confirmation, which Drive answers Yes, and only then
            ' shows frmUnLic; the action asks the server online, reads its answer and closes the
            ' form.
            Revoked = Rvk.RevokeLicense()
        End Using
        Assert.False(Revoked)
        Assert.Equal("Are you sure that you wish to revoke this license?", Messages.Single())
        Assert.Equal("License request refused by the license server (REVOKE)", Answer)
    End Sub

    <Fact>
    Public Sub ExpiryRefresh_IsRefused_TheUserIsTold_AndNoDateIsKept()
        Dim Lic As cLicence = NewLic()
        ' No form name and no action: only message boxes are answered.
        Using Drive("", Nothing)
            Lic.RefreshExpiryDate()
        End Using
        Assert.Equal("The license could not be validated." & vbCrLf & "License request refused by the license server (EXPDATE)", Messages.Single())
        ' After the refusal no expiry date is stored.
        Assert.Equal("", Store.License("CurrExpDate"))
        ' The test address, blank in the settings file, is made from the licence address and written back.
        Dim X As New Xml.XmlDocument
        X.Load(Store.URL_SettingsFile(Ref))
        Assert.EndsWith("/licence/lictest.aspx", X.SelectSingleNode("VATPRO/Servers/LicTest").InnerText)
    End Sub

End Class
