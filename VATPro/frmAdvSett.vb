Imports System.IO
Imports System.Net
Imports System.Xml
Imports LandaVio
Imports HSDProxySet = VELROLIXProxySet

Friend Class frmAdvSett
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' When empty, GetCTServer, SetExpires, GetLicDets and SetExpireDate all skip their license
    ''' work.
    ''' </summary>
    Public AppKey As String
    ''' <summary>
    ''' Set by GetExpDatFromRegistry to the short-date form of the current expiry plus one year. It
    ''' feeds the request button text and the confirmation prompt.
    ''' </summary>
    Public NextTaxYear As String
    Public Delegate Sub RefreshExpiryDate()
    ''' <summary>
    ''' Invoked by SetExpires and RequestCurrentExpDate to refresh the stored expiry, so the caller
    ''' must assign it before the form loads when AppKey is set.
    ''' </summary>
    Public RefreshExpDate As RefreshExpiryDate
    ''' <summary>
    ''' Set once a test user has been created and saved, so the caller can tell that sender and VAT
    ''' records were added.
    ''' </summary>
    Public AddedTest As Boolean

    Private Sub chkAdminPassword_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAdminPassword.CheckedChanged
        ' Clearing the text when the box is unticked means an unticked password is never carried
        ' into FormClosing.
        SetAP()

        If chkAdminPassword.Checked = False Then
            AdminPwd.Text = ""
        End If

    End Sub

    Private Sub chkSubmissionPassword_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSubmissionPassword.CheckedChanged
        SetSP()

        If chkSubmissionPassword.Checked = False Then
            SubPwd.Text = ""
        End If
    End Sub

    Private Sub SetSP()
        ' An unticked password box is read-only, so no password can be typed without ticking the
        ' box first.
        SubPwd.ReadOnly = (chkSubmissionPassword.Checked = False)

    End Sub
    Private Sub SetAP()
        AdminPwd.ReadOnly = (chkAdminPassword.Checked = False)

    End Sub
    Private Sub frmAdvSett_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' The admin password is checked before the submission password, so only the first failing
        ' field is reported and focused.
        Dim IsOK As Boolean = False
        If chkAdminPassword.Checked = True AndAlso AdminPwd.TextLength < 3 Then
            MsgBox("Please enter an [Administrator Password] with a minimum length of 3 characters.", MsgBoxStyle.OkOnly Or MsgBoxStyle.Information, "   Invalid Password")
            AdminPwd.Focus()
        ElseIf chkSubmissionPassword.Checked = True AndAlso SubPwd.TextLength < 3 Then
            MsgBox("Please enter a [Submission Password] with a minimum length of 3 characters.", MsgBoxStyle.OkOnly Or MsgBoxStyle.Information, "   Invalid Password")
            SubPwd.Focus()
        Else
            IsOK = True
        End If

        If IsOK = True Then
            ' Unticked passwords are stored as empty strings rather than keeping the typed text.
            My.Application.AdvSetting.AdminPassword = CStr(IIf(chkAdminPassword.Checked = True, AdminPwd.Text, ""))
            My.Application.AdvSetting.SubmissionPassword = CStr(IIf(chkSubmissionPassword.Checked = True, SubPwd.Text, ""))
            ' The test switch is stored as "1" or "0"; Load reads it back through SToB.
            SERVSTAT = CStr(IIf(chkMTDTest.Checked, 1, 0))

        Else
            ' Cancelling keeps the dialog open, so the Close button cannot dismiss it while a
            ' password is invalid.
            e.Cancel = True
        End If
    End Sub
    Private Sub frmAdvSett_Load(sender As Object, e As EventArgs) Handles Me.Load
        chkMTDTest.Checked = SToB(SERVSTAT)
        SetExpires()
        ' The texts are filled before the boxes are ticked, because unticking fires the handlers
        ' that clear them.
        AdminPwd.Text = My.Application.AdvSetting.AdminPassword
        SubPwd.Text = My.Application.AdvSetting.SubmissionPassword
        chkAdminPassword.Checked = My.Application.AdvSetting.RequireAdminPassword
        chkSubmissionPassword.Checked = My.Application.AdvSetting.RequireSubmissionPassword
        ' Called directly because CheckedChanged does not fire when the loaded value equals the
        ' current one, which would leave ReadOnly unset.
        SetAP()
        SetSP()
        ' Called directly for the same reason, so the test buttons match the loaded switch even
        ' when it did not change.
        chkMTDTest_CheckedChanged(Nothing, Nothing)
        chkMTDTest.Enabled = Not TestMode

    End Sub

    Private Sub CloseBtn_Click(sender As Object, e As EventArgs) Handles CloseBtn.Click
        Me.Close()
    End Sub

    Private Sub chkMTDTest_CheckedChanged(sender As Object, e As EventArgs) Handles chkMTDTest.CheckedChanged
        CreateTestUserBtn.Enabled = chkMTDTest.Checked
        CreateTestAgentBtn.Enabled = chkMTDTest.Checked
    End Sub

    Private Sub CreateTestUserBtn_Click(sender As Object, e As EventArgs) Handles CreateTestUserBtn.Click
        Try
            ' The test flag passed here is the checkbox state, so the user is created against
            ' whichever server the switch selects.
            Dim VatSub As New EvtaNor.cVATSub(My.Application.DataCon, chkMTDTest.Checked, Nothing, True, UserSettingsFile, xmlPath, SerNo, PinNo, LicNo, Me.Width, Me.Height, My.Application.Info.ProductName, My.Application.Info.Version.ToString, False)
            Dim NU As EvtaNor.NewUser = VatSub.CreateTestUSer

            If NU IsNot Nothing Then
                Dim SR As New SenderRec
                SR.InitNew()
                SR.SenderName = "test - " & NU.VRN
                ' The sender is saved first because the VAT registration below links to it through
                ' SR.sndrID.
                My.Application.DataCon.SaveSenderRec(SR)

                Dim VR As New VATReg
                VR.InitNew()
                VR.sndrID = CStr(SR.sndrID)
                VR.VRN = NU.VRN
                VR.CompanyName = "test - " & NU.VRN
                VR.VatRegDate = NU.FirstRegDate
                My.Application.DataCon.SaveVATReg(VR)
                Dim I As String = CStr(SR.sndrID)
                Dim F As New frmNewUser()
                F.SetText(NU.userID, NU.userPwd, NU.VRN)
                F.ShowDialog()
                AddedTest = True
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "   Error Occurred")
        End Try
    End Sub

    Public Function GetCTServer() As String
        ' Returns an empty string when AppKey is empty or reading LicTestServer throws, and GetLic
        ' then sends nothing.
        GetCTServer = ""

        If AppKey <> "" Then
            Try
                GetCTServer = LicTestServer
            Catch ex As Exception

            End Try
        End If
    End Function
    ''' <summary>
    ''' Returns whether a valid expiry date was found, and shows the expiry box only in that case.
    ''' The request button is hidden once the expiry is more than 100 days away. For example, an
    ''' expiry 10 days off triggers a refresh and a re-read, while one 150 days off hides the
    ''' button. Any exception, including a failed CDate on an empty date, leaves SE False.
    ''' </summary>
    Public Function SetExpires() As Boolean

        Dim NTD As Date, TD As String = "", SE As Boolean = False, SN As Boolean = True
        NextTaxYear = ""

        If AppKey <> "" Then
            Try
                SE = GetExpDatFromRegistry(NTD, TD)
                If SE = True Then
                    Dim Td2 As Date
                    Td2 = CDate(TD)
                    ' An expiry inside the coming month is refreshed first, so a renewal made
                    ' elsewhere is picked up before deciding on the button.
                    If Td2 >= Now.Date And Td2 <= Now.Date.AddMonths(1) Then
                        RefreshExpDate()
                        SE = GetExpDatFromRegistry(NTD, TD)
                    End If
                    Td2 = CDate(TD)
                    If Td2 > Now.Date.AddDays(100) Then
                        SN = False
                    End If
                    ReqLicBtn.Text = "Request license for year ending " & NextTaxYear
                Else
                    ' With no stored expiry, a refresh is tried before the re-read.
                    RefreshExpDate()
                    SE = GetExpDatFromRegistry(NTD, TD)
                    If CDate(TD) > Now.Date.AddDays(100) Then
                        SN = False
                    End If
                    If SE = True Then
                        ReqLicBtn.Text = "Request license for year ending " & NextTaxYear
                    End If
                End If
            Catch ex As Exception
                SE = False

            End Try
        End If

        ReqLicBtn.Visible = SN
        gbExp.Visible = SE
        SetExpires = SE

    End Function
    ''' <summary>
    ''' Each call builds a new FileLicense with the same AppRef and path, so reads and writes in
    ''' different methods reach the same license values.
    ''' </summary>
    Private Function GetFileLic() As IxneTo.FileLicense
        Dim FL As New IxneTo.FileLicense
        FL.AppRef = "VATPRO1"
        FL.SerialRegPath = APP_REF
        GetFileLic = FL
    End Function

    Private Function GetExpDatFromRegistry(ByRef NTD As Date, ByRef TD As String) As Boolean

        Dim FL As IxneTo.FileLicense = GetFileLic()

        Dim SE As Boolean = False
        ' License(key, default) returns the default when the key is absent, so a missing flag
        ' counts as "1" and the date is still looked for.
        If SToB(FL.License("HasGotExpDate", "1")) = True Then
            TD = FL.License("CurrExpDate", "")
            If IsDate(TD) = True Then
                ' The absolute day gap is shown, so 10 days before or after expiry both display
                ' 10.
                Dim DD As Integer = CInt(Math.Abs(DateDiff(DateInterval.Day, Now.Date, CDate(TD), FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1)))

                tbDiff.Text = CStr(DD)
                ' The next year end is one year after the current expiry, for example an expiry on
                ' the 31st of a month gives the 31st of that month a year later.
                NTD = CDate(TD).AddYears(1)
                NextTaxYear = Format(NTD, "d")
                SE = True

            Else
                ' A stored value that is not a date is cleared, so callers never receive an
                ' unparsable TD.
                TD = ""
            End If
        End If
        GetExpDatFromRegistry = SE
    End Function
    ''' <summary>
    ''' Fills the four outputs with stored license details regrouped with dashes. They start empty,
    ''' and any exception is swallowed, which can leave them blank or partly filled.
    ''' </summary>
    Public Sub GetLicDets(ByRef Pin As String, ByRef LicenseKey As String, ByRef serialNo As String, ByRef FullLicenseKey As String)

        Pin = ""
        LicenseKey = ""
        serialNo = ""
        FullLicenseKey = ""
        If AppKey <> "" Then
            Try
                Dim FL As IxneTo.FileLicense = GetFileLic()
                serialNo = Replace(FL.License("serialNo", ""), "-", "")
                LicenseKey = Replace(FL.License("LicenseKey", ""), "-", "")
                FullLicenseKey = Replace(FL.License("FullLicenseKey", ""), "-", "")
                Dim I As Integer = Len(serialNo) - 20
                Dim X As Short = CShort(Len(serialNo) - 25 - I)
                Pin = Trim(FL.License("PinNo", ""))
                If Pin = "" Then
                    ' With no stored PinNo, the pin falls back to characters 11 to 15 of the
                    ' dash-free license key.
                    Pin = Mid(LicenseKey, 11, 5)
                End If
                ' The serial is regrouped as four blocks of 5 and then blocks of 7, so a
                ' 27-character serial becomes 5-5-5-5-7.
                serialNo = ResetDashes(serialNo, 20, 5, 7)
                LicenseKey = ResetDashes(LicenseKey, 5)
                FullLicenseKey = ResetDashes(FullLicenseKey, 25, 5, X, 7)

            Catch ex As Exception

            End Try
        End If
    End Sub

    ''' <summary>
    ''' Ignores any value that is not a date, so an empty NewExpDate from the server leaves the
    ''' license unchanged. The date is saved in yyyy-MM-dd form with the flag that
    ''' GetExpDatFromRegistry checks.
    ''' </summary>
    Public Sub SetExpireDate(Dt As String)

        If AppKey <> "" AndAlso IsDate(Dt) Then
            Try
                Dim FL As IxneTo.FileLicense = GetFileLic()
                FL.License("HasGotExpDate", "") = "1"
                FL.License("CurrExpDate", "") = Format(CDate(Dt), "yyyy-MM-dd")

            Catch ex As Exception
            End Try
        End If

    End Sub
    ''' <summary>
    ''' Splits the dash-free text into blocks of C1 joined by dashes, so "ABCDEFGHIJKL" with 5
    ''' becomes "ABCDE-FGHIJ-KL".
    ''' </summary>
    Private Function ResetDashes(S As String, C1 As Integer) As String

        Dim NS As String = S.Replace("-", "")
        Dim ReturnVal As String = ""
        For N = 1 To Len(S) Step C1
            If ReturnVal <> "" Then
                ReturnVal = ReturnVal & "-"
            End If
            ReturnVal = ReturnVal & Mid(NS, N, C1)
        Next
        ResetDashes = ReturnVal
    End Function
    ''' <summary>
    ''' The first L1 characters are grouped in blocks of C1 and the rest in blocks of C2, so a
    ''' 27-character value with (20, 5, 7) gives 5-5-5-5-7.
    ''' </summary>
    Private Function ResetDashes(S As String, L1 As Integer, C1 As Integer, C2 As Integer) As String

        Dim NS As String = S.Replace("-", "")
        Dim ReturnVal As String = ""
        For N = 1 To L1 Step C1
            If ReturnVal <> "" Then
                ReturnVal = ReturnVal & "-"
            End If
            ReturnVal = ReturnVal & Mid(NS, N, C1)
        Next
        For N = L1 + 1 To Len(S) Step C2
            If ReturnVal <> "" Then
                ReturnVal = ReturnVal & "-"
            End If
            ReturnVal = ReturnVal & Mid(NS, N, C2)
        Next
        ResetDashes = ReturnVal
    End Function

    ''' <summary>
    ''' The first L1 characters are grouped in blocks of C1, followed by a single block of C2, and
    ''' then the rest in blocks of C3.
    ''' </summary>
    Private Function ResetDashes(S As String, L1 As Integer, C1 As Integer, C2 As Integer, C3 As Integer) As String

        Dim NS As String = S.Replace("-", "")
        Dim ReturnVal As String = ""
        For N = 1 To L1 Step C1
            If ReturnVal <> "" Then
                ReturnVal = ReturnVal & "-"
            End If
            ReturnVal = ReturnVal & Mid(NS, N, C1)
        Next
        If ReturnVal <> "" Then
            ReturnVal = ReturnVal & "-"
        End If
        ReturnVal = ReturnVal & Mid(NS, L1 + 1, C2)

        For N = L1 + 1 + C2 To Len(S) Step C3
            If ReturnVal <> "" Then
                ReturnVal = ReturnVal & "-"
            End If
            ReturnVal = ReturnVal & Mid(NS, N, C3)
        Next

        ResetDashes = ReturnVal

    End Function
    Private Sub GetLic()
        'Get/Request License
        Dim Server As String = GetCTServer()
        If Server <> "" Then
            Dim Pin As String = ""
            Dim LicenseKey As String = ""
            Dim serialNo As String = ""
            Dim FullLicenseKey As String = ""
            Dim VerNum As String = My.Application.Info.Version.ToString
            Dim xmldoc As New XmlDocument
            GetLicDets(Pin, LicenseKey, serialNo, FullLicenseKey)
            ' Builds Root/App with one child per value. An empty value gives an empty element,
            ' because CreateNode skips InnerText for "".
            Dim Root As XmlNode = CreateNode(xmldoc, "Root")
            Dim App As XmlNode = CreateNode(Root, "App")
            CreateNode(App, "Vers", VerNum)
            CreateNode(App, "Pin", Pin)
            CreateNode(App, "Ref", "VATPRO1")
            CreateNode(App, "Serial", serialNo)
            CreateNode(App, "Licence", LicenseKey)
            CreateNode(App, "FullLicence", FullLicenseKey)
            CreateNode(App, "Option", "REQLIC")
            Dim S As String = xmldoc.OuterXml
            ' subXML returns "" after showing its own error, so a failed post just ends the
            ' request silently here.
            Dim RS As String = subXML(Server, S)
            If RS <> "" Then
                xmldoc.LoadXml(RS)
                ' An Error element in the reply takes priority, and no expiry is stored in that
                ' case.
                Dim Errr As String = GetNode(xmldoc, "Root/App/Error")
                If Errr <> "" Then
                    MsgBox(Errr, MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, "Error Occurred")
                Else
                    Dim Dt As String = GetNode(xmldoc, "Root/App/NewExpDate")
                    SetExpireDate(Dt)
                    ' Re-reads the newly stored expiry so that the labels and button visibility
                    ' match it.
                    SetExpires()
                End If
            End If
        End If
    End Sub

    Private Function GetNode(doc As XmlDocument, Nm As String) As String
        ' The path is an XPath from the document root, and a missing node gives "" instead of
        ' throwing.
        Dim N As XmlNode = doc.SelectSingleNode(Nm)
        If N IsNot Nothing Then
            GetNode = N.InnerText
        Else
            GetNode = ""
        End If
    End Function
    Private Function CreateNode(doc As XmlDocument, Nm As String, Optional V As String = "") As XmlNode

        Dim N As XmlNode = doc.CreateElement(Nm)
        If V <> "" Then
            N.InnerText = V
        End If
        ' Appending to the document makes the element its root, so this overload suits only the
        ' first node.
        doc.AppendChild(N)
        CreateNode = N
    End Function
    Private Function CreateNode(Parent As XmlNode, Nm As String, Optional V As String = "") As XmlNode
        ' New elements must come from the parent's owning document before they can be appended to
        ' it.
        Dim doc As XmlDocument = Parent.OwnerDocument
        Dim N As XmlNode = doc.CreateElement(Nm)
        If V <> "" Then
            N.InnerText = V
        End If
        Parent.AppendChild(N)
        CreateNode = N
    End Function
    Private Sub ReqLicBtn_Click(sender As Object, e As EventArgs) Handles ReqLicBtn.Click
        ' The expiry is refreshed and checked before asking, so the prompt shows the up-to-date
        ' NextTaxYear and nothing is asked when renewal is not due.
        If RequestCurrentExpDate() = True Then
            If MsgBox("Are you sure that you wish to request a license for the year ending " & NextTaxYear, MsgBoxStyle.Question Or MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2, "Request License") = MsgBoxResult.Yes Then

                GetLic()
            End If
        End If
    End Sub
    Private Function subXML(Server As String, xml As String) As String
        Dim ReturnVal As String = ""
        Try
            ' Any failure, including the WebException that GetResponse throws for an error status,
            ' is shown to the user, and "" is returned.
            Dim req As HttpWebRequest = InitWebReq(Server, xml)


            Dim resp As HttpWebResponse = CType(req.GetResponse(), HttpWebResponse)


            ReturnVal = GetResponseBody(resp)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Error Occurred")
        End Try
        subXML = ReturnVal
    End Function
    Protected Function InitWebReq(ByVal addr As String, ByVal Body As String) As HttpWebRequest

        Dim req As HttpWebRequest
        ' Stops the 100-Continue handshake for every request in the process, so the body is sent
        ' straight away.
        System.Net.ServicePointManager.Expect100Continue = False

        req = CType(WebRequest.Create(addr), HttpWebRequest)

        req.Method = "POST"

        ' Proxy option values not listed below keep the request's default proxy.
        Select Case HSDProxySet.Settings.ProxyOption(UserSettingsFile)
            Case HSDProxySet.Settings.ProxyOptions.None
                req.Proxy = Nothing
            Case HSDProxySet.Settings.ProxyOptions.Specific
                ' Val turns a non-numeric port into 0 instead of throwing.
                req.Proxy = New WebProxy(HSDProxySet.DefaultProxys.GetProxyServerName, CInt(Val(HSDProxySet.DefaultProxys.GetProxyServerPort)))
            Case HSDProxySet.Settings.ProxyOptions.User
                req.Proxy = New WebProxy(HSDProxySet.Settings.ProxyServer(UserSettingsFile), CInt(Val(HSDProxySet.Settings.ProxyPort(UserSettingsFile))))
        End Select

        If Body <> "" Then
            req.Method = "POST"
            req.ContentType = "application/xml"
        Else
            req.Method = "GET"
        End If
        ' The body is written only after the method and content type are set, because opening the
        ' request stream fixes the headers.
        If Body <> "" Then
            Dim Writer As New StreamWriter(req.GetRequestStream)
            Writer.Write(Body)
            Writer.Close()
        End If
        InitWebReq = req

    End Function
    Private Function GetResponseBody(ByVal Resp As HttpWebResponse) As String
        Dim ReturnVal As String = ""
        ' The reader detects the encoding and defaults to UTF-8, and the whole body is read as one
        ' string.
        Dim reader As StreamReader = New StreamReader(Resp.GetResponseStream())

        ReturnVal = reader.ReadToEnd()
        reader.Close()

        GetResponseBody = ReturnVal
    End Function
    ''' <summary>
    ''' Returns False, and hides the request button, when the refreshed expiry is more than 100 days
    ''' away.
    ''' </summary>
    Private Function RequestCurrentExpDate() As Boolean

        Dim Ok As Boolean = True
        Dim SE As Boolean = True
        Dim NTD As Date, TD As String = ""

        RefreshExpDate()

        Ok = GetExpDatFromRegistry(NTD, TD)
        If CDate(TD) > Now.Date.AddDays(100) Then
            Ok = False

        End If
        If Ok = True Then
            ReqLicBtn.Text = "Request license for year ending " & NextTaxYear
        End If
        ReqLicBtn.Visible = Ok
        RequestCurrentExpDate = Ok
    End Function

    Private Sub ReqLicBtn_Click_1(sender As Object, e As EventArgs)

    End Sub

    Private Sub CreateTestAgentBtn_Click(sender As Object, e As EventArgs) Handles CreateTestAgentBtn.Click
        Try
            Dim VatSub As New EvtaNor.cVATSub(My.Application.DataCon, chkMTDTest.Checked, Nothing, True, UserSettingsFile, xmlPath, SerNo, PinNo, LicNo, Me.Width, Me.Height, My.Application.Info.ProductName, My.Application.Info.Version.ToString, False)
            ' The agent path saves only a sender record of type Agent keyed by the ARN. It adds no
            ' VAT registration and leaves AddedTest unchanged.
            Dim NU As EvtaNor.NewAUser = VatSub.CreateATestUSer

            If NU IsNot Nothing Then
                Dim F As New frmNewUser()
                F.Text = "New Test Agent Created"

                Dim SR As New SenderRec
                SR.InitNew()
                SR.SenderName = "test - " & NU.ARN
                SR.SenderType = "Agent"
                SR.ARN = NU.ARN
                My.Application.DataCon.SaveSenderRec(SR)
                F.SetTextAA(NU.userID, NU.userPwd, NU.userFullNamen, NU.emailAddress, NU.ARN, NU.groupID)
                F.ShowDialog()
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "   Error Occurred")
        End Try

    End Sub
End Class
