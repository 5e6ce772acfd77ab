' Builds the web-service URLs, proxy settings and fraud-prevention header values that cVATSub
' sends with its requests. The constructor stores device, licence, window and product details and
' then calls SetVars, which computes most Gov-Client and Gov-Vendor values once and caches them in
' protected fields. AddFraudHeaders later copies those cached values onto each HttpWebRequest,
' recomputing only the local IP list and its timestamp per call. Every endpoint property starts
' from URL, which picks the sandbox or live host from m_IsTest, so the test flag must be set
' before any URL is built. Header values pass through PercentEncode, and the address helpers at
' the end decide which local IPs are reported.
Imports System.Security.Cryptography
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Management
Imports System.Net.NetworkInformation

Imports DotNetOpenAuth.OAuth2
Imports DotNetOpenAuth.Messaging
Imports System.Net


Imports System.Net.Sockets
Imports LandaVio
Imports VATProTypes
Imports Newtonsoft.Json

Partial Public Class cVATSub
    Public Last_SubID As Long = 0
    Public UseAltLVOrder As Boolean = False
#Region "Private Vars"

    Protected m_IsAPI As Boolean = False
    Protected DevicePath As String = ""
    Protected SerNo As String = ""
    Protected PinNo As String = ""
    Protected LicenseNo As String = ""
    Protected WindowWidth As Integer = 0
    Protected WindowHeight As Integer = 0
    Protected ProdName As String = ""
    Protected ProdVers As String = ""
    ''' <summary>
    ''' Sent as Gov-Client-Connection-Method; SetVars never changes it, so every request carries
    ''' this default.
    ''' </summary>
    Protected m_GovClientConnectionMethod As String = "DESKTOP_APP_DIRECT"
    ''' <summary>
    ''' The m_Gov* fields are filled once by SetVars during construction and sent unchanged by
    ''' AddFraudHeaders; local IPs have no cached field here.
    ''' </summary>
    Protected m_GovClientDeviceID As String = ""
    Protected m_GovClientUserIDs As String = ""
    Protected m_GovClientTimezone As String = ""
    Protected m_GovClientScreens As String = ""
    Protected m_GovClientWindowSize As String = ""
    Protected m_GovClientUserAgent As String = ""
    Protected m_GovClientMultiFactor As String = ""
    Protected m_GovVendorVersion As String = ""
    Protected m_GovVendorLicenseIDs As String = ""
    Protected m_GovClientMACAddresses As String = ""

#End Region

#Region "Public Vars"

#End Region

#Region "Events"

    Public Delegate Sub FinishEventHandler(API As cVATSub, Proc As cVATSub.Process, RV As Boolean)
    Public Delegate Sub FinishWithErrorEventHandler(API As cVATSub, Proc As cVATSub.Process, RV As Boolean, ErrMsg As String)
    Public Delegate Sub SubmitStatsEventHandler(ByVal VRN As String, ByVal Success As Boolean, ByVal IsTest As Boolean, ByVal ErrMsg As String, ByVal Hdr As String)

    ''' <summary>
    ''' Explicit values starting at 1 keep each operation's number fixed whatever the member order;
    ''' the finish delegates above receive one of these.
    ''' </summary>
    Public Enum Process As Integer
        SubRtn = 1
        ListObl = 2
        GetRet = 3
        ListLiab = 4
        ListPyts = 5
        ListAuthReq = 6
        SubAuthReq = 7
        GetInvitations = 8
        DeleteInvitations = 9
        CheckRelationships = 10
        GetPenaties = 11
        GetFinancialDets = 12
    End Enum
#End Region

#Region "Constructor"
    ''' <summary>
    ''' Every argument is stored before SetVars runs, because SetVars reads DevicePath, LicenseNo,
    ''' the window size and the product fields; calling it earlier would cache empty header values.
    ''' </summary>
    Public Sub New(ByVal f_Con As DataConnection, ByVal f_IsTest As Boolean, ByVal f_vrID() As Long, ByVal f_Verbose As Boolean, ByVal f_USF As String, ByVal f_DevicePath As String, ByVal f_SerNo As String, ByVal f_PinNo As String, ByVal f_LicenseNo As String, ByVal f_WindowWidth As Integer, ByVal f_WindowHeight As Integer, ByVal f_ProdName As String, ByVal f_ProdVers As String, ByVal fIsAPI As Boolean)
        m_Con = f_Con
        m_IsTest = f_IsTest
        m_VRIDS = f_vrID
        m_Verbose = f_Verbose
        m_USF = f_USF
        DevicePath = f_DevicePath
        SerNo = f_SerNo
        PinNo = f_PinNo
        LicenseNo = f_LicenseNo
        WindowWidth = f_WindowWidth
        WindowHeight = f_WindowHeight
        ProdName = f_ProdName
        ProdVers = f_ProdVers
        HasStartDt = True
        HasEndDt = True
        m_IsAPI = fIsAPI
        SetVars()
    End Sub


#End Region


#Region "End Points"


    ''' <summary>
    ''' OAuth scopes requested, covering VAT read/write plus the agent invitation and relationship
    ''' operations whose endpoints follow.
    ''' </summary>
    Protected ReadOnly Property Scopes As String()
        Get
            Return {"write:vat", "read:vat", "read:sent-invitations", "write:sent-invitations", "write:cancel-invitations", "read:check-relationship"}
        End Get
    End Property

    ''' <summary>
    ''' Client credentials are chosen by the same m_IsTest flag as URL, so the sandbox identity is
    ''' always paired with the sandbox host.
    ''' </summary>
    Protected ReadOnly Property Identity As String
        Get
            If m_IsTest Then
                Return "YOUR_SANDBOX_CLIENT_ID"
            Else
                Return "YOUR_PRODUCTION_CLIENT_ID"
            End If
        End Get
    End Property

    Protected ReadOnly Property Secret As String
        Get
            If m_IsTest Then
                Return "YOUR_SANDBOX_CLIENT_SECRET"
            Else
                Return "YOUR_PRODUCTION_CLIENT_SECRET"
            End If
        End Get
    End Property

    Protected ReadOnly Property callbackURL As String
        Get
            ' Out-of-band redirect URN for OAuth, so the authorization code is returned without a
            ' redirect to a local web server.
            Return "urn:ietf:wg:oauth:2.0:oob:auto"
        End Get
    End Property

    Protected ReadOnly Property URL As String
        Get
            If m_IsTest Then
                ' The user setting VATPRO/TestSettings/SandboxURL can point the sandbox elsewhere.
                Dim XD As New System.Xml.XmlDocument
                ' Dir returns "" for a missing settings file; XD then stays empty,
                ' SelectSingleNode returns Nothing and the default sandbox host is used. The file
                ' is re-read on every URL access.
                If Dir(m_USF) <> "" Then XD.Load(m_USF)
                Dim N As System.Xml.XmlNode = XD.SelectSingleNode("VATPRO/TestSettings/SandboxURL")
                If N IsNot Nothing AndAlso N.InnerText <> "" Then Return N.InnerText
                Return "https://test-api.service.hmrc.gov.uk"
            Else
                Return "https://api.service.hmrc.gov.uk"
            End If
        End Get
    End Property

    ''' <summary>
    ''' The token and authorize endpoints are built from URL, so they follow any sandbox override
    ''' too.
    ''' </summary>
    Protected ReadOnly Property TokenEndpoint As String
        Get
            Return URL & "/oauth/token"
        End Get
    End Property

    Protected ReadOnly Property AuthorizationEndpoint As String
        Get
            Return URL & "/oauth/authorize"
        End Get
    End Property

    Protected ReadOnly Property obligations(ByVal VRN As String) As String
        Get
            Return URL & "/organisations/vat/" & VRN & "/obligations"
        End Get
    End Property

    Protected ReadOnly Property ViewReturns(ByVal VRN As String, ByVal PeriodKey As String) As String
        Get
            ' UrlEncode escapes reserved characters in the period key (for example '#' or '/') so
            ' they cannot split the path; a space becomes '+'. VRN is inserted as given.
            Dim EncodedPK As String = System.Web.HttpUtility.UrlEncode(PeriodKey)

            Return URL & "/organisations/vat/" & VRN & "/returns/" & EncodedPK
        End Get
    End Property

    Protected ReadOnly Property Liabilities(ByVal VRN As String) As String
        Get
            Return URL & "/organisations/vat/" & VRN & "/liabilities"
        End Get
    End Property

    Protected ReadOnly Property Payments(ByVal VRN As String) As String
        Get
            Return URL & "/organisations/vat/" & VRN & "/payments"
        End Get
    End Property

    Protected ReadOnly Property TestUserOrganisations As String
        Get
            Return URL & "/create-test-user/organisations"
        End Get
    End Property

    ''' <summary>
    ''' With RVRN empty the result ends ".../lookup/123"; with VRN "123" and RVRN "456" it ends
    ''' ".../lookup/123/456".
    ''' </summary>
    Protected ReadOnly Property ValidVRN(ByVal VRN As String, ByVal RVRN As String) As String
        Get
            Dim Tmp As String = VRN
            If RVRN <> "" Then Tmp = VRN & "/" & RVRN
            Return URL & "/organisations/vat/check-vat-number/lookup/" & Tmp
        End Get
    End Property


    Protected ReadOnly Property TestUseragents As String
        Get
            Return URL & "/create-test-user/agents"
        End Get
    End Property
    'https://test-api.service.hmrc.gov.uk/create-test-user/agents
    Protected ReadOnly Property Subreturns(ByVal VRN As String) As String
        Get
            Return URL & "/organisations/vat/" & VRN & "/returns"
        End Get
    End Property

    ''' <summary>
    ''' An empty API name gives ".../fraud-prevention-headers/validate"; otherwise the API name
    ''' followed by the validation-feedback path is appended.
    ''' </summary>
    Protected ReadOnly Property ValidateFraudPrevHdrs(ByVal API As String) As String
        Get
            Dim Tmp As String = "validate"
            If API <> "" Then Tmp = API & "/validation-feedback "
            Return URL & "/test/fraud-prevention-headers/" & Tmp
        End Get
    End Property

    Protected ReadOnly Property Invitations(ByVal ARN As String) As String
        Get
            Return URL & "/agents/" & ARN & "/invitations"
        End Get
    End Property

    Protected ReadOnly Property InvitationsONID(ByVal ARN As String, ByVal InvID As String) As String
        Get
            Return URL & "/agents/" & ARN & "/invitations/" & InvID
        End Get
    End Property

    '/agents/{arn}/relationships
    Protected ReadOnly Property Relationships(ByVal ARN As String) As String
        Get
            Return URL & "/agents/" & ARN & "/relationships"
        End Get
    End Property

    Protected ReadOnly Property AuthoriseInitation(ByVal invID As String) As String
        Get
            Return URL & "/agent-authorisation-test-support/invitations/" & invID
        End Get
    End Property

    Protected ReadOnly Property penalties(ByVal VRN As String) As String
        Get
            Return URL & "/organisations/vat/" & VRN & "/penalties"
        End Get
    End Property

    Protected ReadOnly Property FinancialDets(ByVal VRN As String, ByVal PCR As String) As String
        Get
            Return URL & "/organisations/vat/" & VRN & "/financial-details/" & PCR
        End Get
    End Property
#End Region

#Region "Proxy Settings"

    ''' <summary>
    ''' Proxy settings are read from the user settings file m_USF on each access, so a change to
    ''' that file takes effect on the next request.
    ''' </summary>
    Protected ReadOnly Property ProxyOpt As VELROLIXProxySet.Settings.ProxyOptions
        Get
            Return VELROLIXProxySet.Settings.ProxyOption(m_USF)
        End Get
    End Property


    Protected ReadOnly Property ProxyServer As String
        Get
            Return VELROLIXProxySet.Settings.ProxyServer(m_USF)
        End Get
    End Property


    Protected ReadOnly Property ProxyServerPort As Integer
        Get
            ' Val turns the stored port text into a number; text that does not start with digits
            ' gives 0.
            Return Val(VELROLIXProxySet.Settings.ProxyPort(m_USF))
        End Get
    End Property

    Protected ReadOnly Property WebProxyName As String
        Get
            ' Used only by the UserWebProxy option, where the name and port come from the system
            ' default proxy instead of the settings file.
            Return VELROLIXProxySet.DefaultProxys.GetProxyServerName()
        End Get
    End Property


    Protected ReadOnly Property WebProxyPort As Integer
        Get
            Return Val(VELROLIXProxySet.DefaultProxys.GetProxyServerPort())
        End Get
    End Property


    Protected ReadOnly Property Proxy As WebProxy
        Get
            Dim RV As WebProxy = Nothing
            ' Any option other than the two proxy choices leaves RV as Nothing, which is the same
            ' result as DisableProxy.
            Select Case ProxyOpt

                Case VELROLIXProxySet.Settings.ProxyOptions.DisableProxy
                    RV = Nothing

                Case VELROLIXProxySet.Settings.ProxyOptions.UserWebProxy
                    RV = New WebProxy(WebProxyName, WebProxyPort)

                Case VELROLIXProxySet.Settings.ProxyOptions.UserOtherProxy
                    RV = New WebProxy(ProxyServer, ProxyServerPort)

            End Select

            Return RV

        End Get
    End Property


    ''' <summary>
    ''' Installs the configured proxy as the process-wide default and returns the previous one, so a
    ''' caller can restore it by passing that value back to SetProxy.
    ''' </summary>
    Protected Function SetWebProxy() As IWebProxy
        Return SetProxy(Proxy)
    End Function


    Protected Function SetProxy(ByVal P As IWebProxy) As IWebProxy
        ' Set proxy object and return address of previous proxy listing
        ' This is not entirely safe because of multiple threads
        ServicePointManager.Expect100Continue = False
        ' Capturing the old default before replacing it is what makes restoring possible; until
        ' then the change applies to every WebRequest in the process.
        Dim Old As IWebProxy = System.Net.WebRequest.DefaultWebProxy
        System.Net.WebRequest.DefaultWebProxy = P
        Return Old
    End Function

#End Region

    ''' <summary>
    ''' Caches the header values that stay fixed for the session; DeviceID may create or overwrite a
    ''' file on disk, so construction can fail on file errors. Local IPs are left to
    ''' AddFraudHeaders.
    ''' </summary>
    Protected Sub SetVars()
        m_GovClientDeviceID = DeviceID
        m_GovClientUserIDs = WindowsLogon
        m_GovClientTimezone = TimeZone
        'm_GovClientLocalIPs        NOT SET HERE 
        m_GovClientScreens = Resolution
        m_GovClientWindowSize = WindowRes
        m_GovClientUserAgent = UserAgent
        ' No multi-factor data is gathered, so Gov-Client-Multi-Factor is always sent empty.
        m_GovClientMultiFactor = ""
        m_GovVendorVersion = VendorVers
        m_GovVendorLicenseIDs = VendorLicHash
        m_GovClientMACAddresses = LocalMacs
    End Sub

    ''' <summary>
    ''' Reads the Device2 file in DevicePath, decrypts it and keeps the value only when it is a GUID
    ''' in 8-4-4-4-12 hex form. A missing or empty file, a decryption exception or any other text
    ''' leaves Save True, so a new upper-case GUID is generated, encrypted and written back, and
    ''' later runs report the same ID.
    ''' </summary>
    Protected ReadOnly Property DeviceID As String
        Get
            Dim RV As String = ""
            Dim S As String = DevicePath
            If Not S.EndsWith("\") Then S = S & "\"
            S = S & "Device2"
            Dim Encrypt As New Encryptor("DEVICE_ID_KEY_PLACEHOLDER")
            Dim Save As Boolean = True
            'Read the file
            If My.Computer.FileSystem.FileExists(S) Then
                Dim Tmp As String = My.Computer.FileSystem.ReadAllText(S)
                If Tmp <> "" Then
                    Try
                        RV = Encrypt.DecryptString(Tmp)

                        ' UCase lets a stored lower-case GUID still match the upper-case hex
                        ' pattern.
                        If Regex.IsMatch(UCase(RV), "^[0-9A-F]{8}-[0-9A-F]{4}-[0-9A-F]{4}-[0-9A-F]{4}-[0-9A-F]{12}$") Then
                            Save = False
                        Else
                            RV = ""
                        End If

                    Catch ex As Exception

                    End Try
                End If
            End If

            If Save Then
                RV = UCase(Guid.NewGuid.ToString)
                Dim FCrypt As String = Encrypt.EncryptString(RV)
                ' Append False replaces the whole file; a write failure is not caught here and
                ' escapes through SetVars to the constructor.
                My.Computer.FileSystem.WriteAllText(S, FCrypt, False)
            End If
            Encrypt = Nothing
            Return RV

        End Get

    End Property

    Protected ReadOnly Property WindowsLogon As String
        Get
            Dim RV As String = My.User.Name
            If RV.Contains("\") Then RV = Mid(RV, RV.IndexOf("\") + 2)
            Return "os=" & PercentEncode(RV)

        End Get
    End Property

    Protected ReadOnly Property TimeZone As String
        Get
            ' In the custom format U, T and C are copied literally and zzz gives the local offset,
            ' e.g. "UTC+01:00". SetVars computes it once, so an offset change during the session
            ' is not reflected.
            Return Format(Now, "UTCzzz")

        End Get
    End Property

    ''' <summary>
    ''' Collects every non-loopback private IPv4 address (per IsLocal) and local IPv6 address (per
    ''' IsLocalV6), comma-separated. IPv4 text needs no encoding, since digits and dots are
    ''' unreserved, but IPv6 colons become %3A.
    ''' </summary>
    Protected ReadOnly Property LocalIPS As String
        Get
            Dim SB As New StringBuilder
            Dim CommSep As Boolean = False
            ' Loop through all available network adapters.
            For Each N In NetworkInterface.GetAllNetworkInterfaces()

                ' Get the IP properties of this adapter.
                Dim ipInterfaceProperties As IPInterfaceProperties = N.GetIPProperties()

                ' Loop through the Unicast addresses assigned to this interface.

                For Each ipAdd As System.Net.NetworkInformation.UnicastIPAddressInformation In ipInterfaceProperties.UnicastAddresses

                    ' Get the address.
                    Dim addressV = ipAdd.Address
                    Dim Tmp As String = addressV.ToString

                    ' Exclude loopback (127.0.0.1 or ::1) addresses.
                    If Not IPAddress.IsLoopback(addressV) Then
                        If addressV.AddressFamily = System.Net.Sockets.AddressFamily.InterNetwork Then
                            ' "Internetwork version 4 (IPv4) address.":
                            If IsLocal(Tmp) Then

                                ' The first item goes in without a leading comma and every later
                                ' one gets one; LocalMacs and Resolution use the same pattern.
                                If CommSep Then
                                    SB.Append("," & Tmp)
                                Else
                                    SB.Append(Tmp)
                                    CommSep = True
                                End If

                            End If
                        ElseIf addressV.AddressFamily = System.Net.Sockets.AddressFamily.InterNetworkV6 Then
                            ' "Internetwork version 6 (IPv6) address.":
                            If Tmp.Contains("%") Then Tmp = Split(Tmp, "%", 2)(0)

                            ' The zone suffix has already been stripped, so "fe80::1%12" is tested
                            ' as "fe80::1" and emitted as "fe80%3A%3A1".
                            If IsLocalV6(Tmp) Then
                                Dim Tmp1 As String = PercentEncode(Tmp)

                                If CommSep Then
                                    SB.Append("," & Tmp1)
                                Else
                                    SB.Append(Tmp1)
                                    CommSep = True
                                End If

                            End If
                        Else
                            ' Neither IPv4 nor IPv6
                        End If
                    End If
                Next
            Next


            Return SB.ToString

        End Get
    End Property

    ''' <summary>
    ''' One entry per attached screen, joined by commas, with a single scaling factor applied to all
    ''' screens. The "0.##" format gives "1.25" for 1.25 and "1" for 1.0.
    ''' </summary>
    Protected ReadOnly Property Resolution As String
        Get
            'This returns the multipliaction factor to get from 
            Dim R As String = Format(Scaling.GetScreenScaling, "0.##")
            If R.EndsWith(".") Then
                Dim Trimmed As Decimal = CType(Mid(R, 1, Len(R) - 1), Decimal)
            End If
            Dim SB As New StringBuilder
            Dim CommSep As Boolean = False
            For Each screen In System.Windows.Forms.Screen.AllScreens
                Dim rect As Drawing.Rectangle = screen.Bounds
                Dim Tmp As String = "width=" & rect.Width & "&height=" & CStr(rect.Height) & "&colour-depth=" & screen.BitsPerPixel & "&scaling-factor=" & CStr(R)

                If CommSep Then
                    SB.Append("," & Tmp)
                Else
                    SB.Append(Tmp)
                    CommSep = True
                End If
            Next

            Return SB.ToString

        End Get
    End Property

    ''' <summary>
    ''' Built from the window size passed to the constructor, e.g. 1024 and 768 give
    ''' "width=1024&amp;height=768"; unset sizes report 0.
    ''' </summary>
    Protected ReadOnly Property WindowRes As String
        Get
            'WIDTH & HEIGHT In PIXELS
            Dim RV As String = "width=" & CStr(WindowWidth) & "&" & "height=" & CStr(WindowHeight)

            Return RV

        End Get
    End Property

    ''' <summary>
    ''' OSFamAndVersion and DeviceManAndModel both return non-empty strings, so the result is both
    ''' joined by '&amp;', e.g.
    ''' "os-family=windows&amp;os-version=10&amp;device-manufacturer=...&amp;device-model=...".
    ''' </summary>
    Protected ReadOnly Property UserAgent As String
        Get
            'We have tested for UserAgents & Only a subset of our tests where successful
            'We then made a decision about what to submit, Which is what is submitted here
            Dim OSFam As String = ""
            Dim MAN As String = ""
            OSFam = OSFamAndVersion()
            MAN = DeviceManAndModel()

            Dim RV As String = ""
            If OSFam <> "" Then RV = OSFam
            If MAN <> "" Then
                If RV = "" Then
                Else
                    RV = RV & "&"
                End If
                RV = RV & MAN

            End If

            Return RV

        End Get
    End Property

    Protected ReadOnly Property VendorVers As String
        Get
            Dim S1 As New StringBuilder
            ' Both sides are encoded separately so the '=' separator stays literal; "My App" and
            ' "1.2" give "My%20App=1.2".
            S1.AppendFormat("{0}={1}", PercentEncode(ProdName), PercentEncode(ProdVers))
            Return S1.ToString
        End Get
    End Property

    ''' <summary>
    ''' Hashes the licence number with SHA-256, Base64-encodes the 32-byte digest into 44
    ''' characters, then percent-encodes it so '+', '/' and '=' become %2B, %2F and %3D, giving
    ''' "ProductName=hash".
    ''' </summary>
    Protected ReadOnly Property VendorLicHash As String
        Get
            Dim B64 As String
            ' The reported hash depends on these UTF-7 bytes, so changing the encoding would
            ' change the licence ID sent for the same licence.
            Dim bytes As Byte() = System.Text.Encoding.UTF7.GetBytes(LicenseNo)
            Using SHA As SHA256 = SHA256.Create()
                Dim hash As Byte() = SHA.ComputeHash(bytes)
                B64 = Convert.ToBase64String(hash)
            End Using

            Dim S1 As New StringBuilder
            S1.AppendFormat("{0}={1}", PercentEncode(ProdName), PercentEncode(B64))
            Return S1.ToString

        End Get
    End Property

    ''' <summary>
    ''' Cuts s into chunks of p characters and joins them with c; Mid returns the shorter remainder
    ''' for the last chunk. "AABBCCDDEEFF" with ':' and 2 gives "AA:BB:CC:DD:EE:FF"; an empty string
    ''' returns "".
    ''' </summary>
    Protected Function InsertChar(ByVal s As String, ByVal c As Char, ByVal p As Integer)
        Dim Len As Integer = s.Length
        Dim Tst As String = ""
        For I As Integer = 1 To Len Step p
            If Tst <> "" Then Tst = Tst & c
            Tst = Tst & Mid(s, I, p)

        Next

        Return Tst

    End Function

    ''' <summary>
    ''' Lists adapter MAC addresses except tunnel, loopback and PPP interfaces.
    ''' PhysicalAddress.ToString gives bare hex, so colons are inserted and then encoded:
    ''' "AA%3ABB%3ACC%3ADD%3AEE%3AFF". Adapters with no physical address yield "" and are skipped.
    ''' </summary>
    Protected ReadOnly Property LocalMacs As String
        Get

            Dim SB As New StringBuilder
            Dim CommSep As Boolean = False
            Dim niArray() As NetworkInterface = NetworkInterface.GetAllNetworkInterfaces()

            For Each NI In niArray
                Select Case NI.NetworkInterfaceType
                    Case NetworkInterfaceType.Tunnel, NetworkInterfaceType.Loopback, NetworkInterfaceType.Ppp
                    'Ignore these

                    Case Else
                        Dim MAC As String = NI.GetPhysicalAddress.ToString

                        If MAC <> "" Then
                            MAC = InsertChar(MAC, ":", 2)
                            MAC = PercentEncode(MAC)
                            If CommSep Then
                                SB.Append("," & MAC)
                            Else
                                SB.Append(MAC)
                                CommSep = True
                            End If

                        End If

                End Select

            Next

            Return SB.ToString
        End Get

    End Property

    Private Function IsMacAddress(ByVal tmp As String) As Boolean

    End Function

    ''' <summary>
    ''' The family is always "windows"; on non-Windows platforms, or on an unlisted version, the
    ''' version is left empty. Version 6.1 gives "os-family=windows&amp;os-version=7", and 6.3 is
    ''' reported as "10".
    ''' </summary>
    Protected Function OSFamAndVersion() As String
        Dim OSver As OperatingSystem = Environment.OSVersion
        Dim Fam As String = "windows"
        Dim Ver As String = ""

        With OSver
            Select Case .Platform
                Case PlatformID.Win32S, PlatformID.WinCE,
                PlatformID.Xbox, PlatformID.MacOSX,
                PlatformID.Unix
                    'do nothing

                Case PlatformID.Win32Windows
                    'Win95 
                    Select Case .Version.Minor
                        Case 0 : Ver = "95"
                        Case 10 : Ver = "98"
                        Case 90 : Ver = "Me"
                    End Select

                Case PlatformID.Win32NT
                    Select Case .Version.Major
                        Case 3 : Ver = "NT3.51"
                        Case 4 : Ver = "NT4"
                        Case 5
                            Select Case .Version.Minor
                                Case 0 : Ver = "2000"
                                Case 1 : Ver = "XP"
                                Case 2 : Ver = "2003"
                            End Select
                        Case 6
                            Select Case .Version.Minor
                                Case 0 : Ver = "Vista"
                                Case 1 : Ver = "7"
                                Case 2 : Ver = "8"
                                Case 3 : Ver = "10"
                            End Select
                    End Select
            End Select
        End With

        Return "os-family=" & PercentEncode(Fam) & "&" & "os-version=" & PercentEncode(Ver)

    End Function

    ''' <summary>
    ''' Queries WMI for the computer system; if several rows come back, the last one's values win.
    ''' Each value is percent-encoded and then passed to CheckVal, which falls back to getDefSetting
    ''' when the text does not match the allowed characters.
    ''' </summary>
    Protected Function DeviceManAndModel() As String
        Dim Man As String = ""
        Dim Mod1 As String = ""
        Using Searcher = New ManagementObjectSearcher("SELECT * FROM Win32_ComputerSystem")
            Using Results As ManagementObjectCollection = Searcher.Get()

                For Each Q As ManagementBaseObject In Results
                    Man = PercentEncode(Q("manufacturer").ToString)
                    Mod1 = PercentEncode(Q("model").ToString)
                Next
            End Using
        End Using

        Man = "device-manufacturer=" & CheckVal(Man, "Manufacturer")
        Mod1 = "device-model=" & CheckVal(Mod1, "Model")

        Return Man & "&" & Mod1

    End Function

    ''' <summary>
    ''' The values arriving here are already percent-encoded, so they hold only unreserved
    ''' characters and %XX escapes. This pattern accepts those, including ".", "_" and "~", so
    ''' such a value is returned as it is. An empty value matches the pattern and is
    ''' returned empty rather than replaced.
    ''' </summary>
    Private Function CheckVal(ByVal s As String, ByVal Typ As String) As String
        Dim RV As String = ""
        If Regex.IsMatch(s, "^[0-9A-Za-z\-%._~]*$") Then
            'Return string if it fits inot characher class 
            RV = s
        Else
            RV = getDefSetting(Typ)
        End If
        Return RV
    End Function

    ''' <summary>
    ''' Keeps only RFC 3986 unreserved characters (A-Z, a-z, 0-9, '-', '.', '_', '~') and writes
    ''' every other character as '%' plus two upper-case hex digits of its Asc code; "a b/c" becomes
    ''' "a%20b%2Fc".
    ''' </summary>
    Public Function PercentEncode(ByVal s As String) As String
        Dim sb As New StringBuilder

        For Each c As Char In s
            Dim B As Byte = Asc(c)

            If (B >= &H30 And B <= &H39) Or
            (B >= &H41 And B <= &H5A) Or
            (B >= &H61 And B <= &H7A) Or
            B = &H2D Or
            B = &H2E Or
            B = &H5F Or
            B = &H7E Then
                sb.Append(c)
            Else
                sb.AppendFormat("%{0:X2}", B)
            End If
        Next

        Return sb.ToString()
    End Function

    ''' <summary>
    ''' Sets each fraud-prevention header on Req and returns a log string of "[Name]=Value;" pairs
    ''' in the same order. Only the local IPs and their timestamp are computed per call; the rest
    ''' come from SetVars.
    ''' </summary>
    Protected Function AddFraudHeaders(ByRef Req As Net.HttpWebRequest) As String
        Dim SB As New StringBuilder
        AddHdr(Req, "Gov-Client-Connection-Method", m_GovClientConnectionMethod, SB)
        AddHdr(Req, "Gov-Client-Device-ID", m_GovClientDeviceID, SB)
        AddHdr(Req, "Gov-Client-User-IDs", m_GovClientUserIDs, SB)
        AddHdr(Req, "Gov-Client-Timezone", m_GovClientTimezone, SB)
        AddHdr(Req, "Gov-Client-Local-IPs", LocalIPS, SB)
        ' UTC time with milliseconds and a trailing 'Z', recording when the IP list sent alongside
        ' was read.
        AddHdr(Req, "Gov-Client-Local-IPs-Timestamp", Now.ToUniversalTime.ToString("yyyy-MM-ddTHH:mm:ss.fffZ"), SB)
        AddHdr(Req, "Gov-Client-Screens", m_GovClientScreens, SB)
        AddHdr(Req, "Gov-Client-Window-Size", m_GovClientWindowSize, SB)
        'Adding Product Name separately 26/02/2022
        AddHdr(Req, "Gov-Vendor-Product-Name", "VAT%20Pro%20MTD", SB)
        AddHdr(Req, "Gov-Client-User-Agent", m_GovClientUserAgent, SB)
        AddHdr(Req, "Gov-Client-Multi-Factor", m_GovClientMultiFactor, SB)
        AddHdr(Req, "Gov-Vendor-Version", m_GovVendorVersion, SB)
        AddHdr(Req, "Gov-Vendor-License-IDs", m_GovVendorLicenseIDs, SB)
        AddHdr(Req, "Gov-Client-MAC-Addresses", m_GovClientMACAddresses, SB)
        Return SB.ToString
    End Function

    ''' <summary>
    ''' Assigning through the Headers indexer replaces any earlier value for the same name, so the
    ''' last value set wins.
    ''' </summary>
    Private Sub AddHdr(ByRef Req As HttpWebRequest, ByVal Nm As String, ByVal Vl As String, ByRef RV As StringBuilder)
        Req.Headers(Nm) = Vl
        RV.AppendFormat("[{0}]={1};", Nm, Vl)
    End Sub


    ''' <summary>
    ''' Writes every request header as "name&gt;value", one per line, to a file in DevicePath named
    ''' with the time to the second; two calls within one second overwrite the same file.
    ''' </summary>
    Private Sub SaveTest(ByVal REq As HttpWebRequest)
        Dim NF As String = DevicePath
        If Not NF.EndsWith("\") Then NF = NF & "\"
        NF = NF & "SubsHdrs " & Format(Now, "yyyyMMdd HHmmss") & ".txt"

        Dim SB As New System.Text.StringBuilder
        For Each s As String In REq.Headers.AllKeys
            SB.AppendFormat("{0}>{1}", s, REq.Headers(s))
            SB.AppendLine()
        Next
        My.Computer.FileSystem.WriteAllText(NF, SB.ToString, False)
    End Sub

    ''' <summary>
    ''' ORs TLS 1.2 into the process-wide SecurityProtocol flags, keeping any protocols already
    ''' enabled; any exception is swallowed.
    ''' </summary>
    Protected Sub SetSPEndP()
        Try
            ' This checks the IsAPI property, which the constructor's fIsAPI also sets.
            If IsAPI Then
                System.Net.ServicePointManager.SecurityProtocol = System.Net.ServicePointManager.SecurityProtocol Or
                SecurityProtocolType.Tls12


            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Tries three sources in order, each result percent-encoded and checked against the unreserved
    ''' pattern: the OEMInformation registry value in the 64-bit view, then
    ''' VATPRO/Defaults/&lt;nm&gt; in the shared settings.xml, then fixed defaults for Manufacturer
    ''' and Model. Any other name can come back as "".
    ''' </summary>
    Protected Function getDefSetting(ByVal nm As String) As String
        Dim RV As String = ""
        Dim RK As Microsoft.Win32.RegistryKey = Microsoft.Win32.RegistryKey.OpenBaseKey(Microsoft.Win32.RegistryHive.LocalMachine, Microsoft.Win32.RegistryView.Registry64)
        Dim BRK As Microsoft.Win32.RegistryKey
        BRK = RK.OpenSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\OEMInformation", False)
        If Not BRK Is Nothing Then
            RV = PercentEncode(BRK.GetValue(nm, ""))
            BRK.Close()
        End If

        If RV = "" OrElse Not Regex.IsMatch(RV, "^[0-9A-Za-z\-%._~]*$") Then
            Dim FName As String = System.Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)
            If Not FName.EndsWith("\") Then FName = FName & "\"
            FName = FName & "Valvatec Software\VAT Pro\settings\xml\settings.xml"
            Dim XD As New System.Xml.XmlDocument
            ' With no resolver, DTDs and external entities are not fetched while loading; Load
            ' still throws when the file is absent, and nothing here catches it.
            XD.XmlResolver = Nothing
            XD.Load(FName)
            Dim N As System.Xml.XmlNode = XD.SelectSingleNode("VATPRO/Defaults/" & nm)
            If Not N Is Nothing Then
                RV = PercentEncode(N.InnerText)
            End If
        End If

        If RV = "" OrElse Not Regex.IsMatch(RV, "^[0-9A-Za-z\-%._~]*$") Then
            Select Case UCase(nm)

                Case "MANUFACTURER"
                    ' Encodes to "None%20Specified", which passes the same pattern that CheckVal
                    ' applies.
                    RV = PercentEncode("None Specified")

                Case "MODEL"
                    RV = PercentEncode("All Series")

            End Select
        End If
        Return RV

    End Function


    ''' <summary>
    ''' Treats as local a unique-local address whose first group is four characters starting with
    ''' FD, or a link-local address whose first group is FE80 and whose second group is empty or all
    ''' zeros. "fe80::1" splits to "FE80", "", "1" and passes; "fc00::1" does not.
    ''' </summary>
    Public Function IsLocalV6(ByVal IP As String) As Boolean
        Dim RV As Boolean = False
        If IsIPv6(IP) Then
            Dim Ar1 As String() = Split(UCase(IP), ":")
            If Ar1(0).StartsWith("FD") AndAlso Len(Ar1(0)) = 4 Then
                RV = True
            ElseIf Ar1(0) = "FE80" AndAlso (Ar1(1) = "" Or Regex.IsMatch(Ar1(1), "^0{0,4}$")) Then
                RV = True
            End If
        End If
        Return RV
    End Function



    Public Function IsLocal(ByVal IP As String) As Boolean
        Dim RV As Boolean = False
        If IsIP(IP) Then
            Dim Ar1 As String() = Split(IP, ".")

            Select Case Val(Ar1(0))
                Case 10
                    RV = True
                Case 192
                    RV = Val(Ar1(1)) = 168
                Case 172
                    RV = Val(Ar1(1)) >= 16 And Val(Ar1(1)) <= 31
            End Select
        End If
        Return RV
    End Function

    Public Function IsIPv6(ByVal s As String) As Boolean
        Dim RV As Boolean = False
        If s <> "" Then
            Dim Ar1 As String() = Split(s, ":")
            Dim U As Integer = UBound(Ar1)
            If U < 8 Then
                RV = True
                For I As Integer = 0 To U
                    If Ar1(I) <> "" Then
                        If I < U Then
                            If Regex.IsMatch(UCase(Ar1(I)), "^[0-9A-F]{0,4}$") Then
                                'OK
                            Else
                                RV = False
                                Exit For
                            End If
                        Else
                            'Check ## is ok IPv4
                            If Not IsIP(Ar1(I)) AndAlso Not Regex.IsMatch(UCase(Ar1(I)), "^[0-9A-F]{0,4}$") Then
                                RV = False
                                Exit For
                            End If
                        End If
                    End If
                Next
            End If
        End If

        Return RV
    End Function
    Public Function IsIP(ByVal s As String) As Boolean
        Dim RV As Boolean = False
        If s <> "" Then
            Dim Ar1 As String() = Split(s, ".")
            If UBound(Ar1) = 3 Then
                RV = True
                For I As Integer = 0 To 3
                    If Not Regex.IsMatch(Ar1(I), "^(([0-9]{1,2})|([01][0-9]{2})|(2[0-4][0-9])|(25[0-5]))$") Then
                        RV = False
                        Exit For
                    End If
                Next
            End If
        End If
        Return RV
    End Function
End Class
