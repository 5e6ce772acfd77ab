Imports System.Xml

''' <summary>
''' The local licence store behind cLicence: the licence values (License), the install, first-run
''' and licence dates (Setting) and the settings file naming the licence server (URL_SettingsFile).
''' FileLicense keeps them for this computer; DatabaseLicense also shares them in a database.
''' </summary>
Public MustInherit Class LicenseObject

    Public Delegate Function LicTestCall(ByRef Pin As String, ByRef serNo As String, ByRef LicNo As String,
                                         ByRef FullLicNo As String, ByRef ExpDate As String) As Boolean

    ' The licence values in the order WriteLicenseDetails takes them.
    Protected Shared ReadOnly LicKeys() As String = {"FullLicenseKey", "LicenseKey", "serialNo", "usrNo",
                                                     "CurrExpDate", "HasGotExpDate", "HasCopied", "PinNo"}

    Private m_SerialRegPath As String = ""

    Public Property AppRef As String = ""
    Public Property IsAddIn As Boolean
    Public Property IsAPI As Boolean
    ''' <summary>The online test PerformCheckTestForAll runs for each licence held.</summary>
    Public Property LicTest As LicTestCall

    ''' <summary>The registry key of the licence; by default the company's key named after AppRef.</summary>
    Public Property SerialRegPath As String
        Get
            Return If(m_SerialRegPath = "", "SOFTWARE\Valvatec Software\" & AppRef, m_SerialRegPath)
        End Get
        Set(value As String)
            m_SerialRegPath = value
        End Set
    End Property

    Public MustOverride Property License(ByVal Key As String, Optional ByVal DefVal As String = "") As String

    ''' <summary>The install ("ID"), first-run ("") and licence ("LD") dates of the application or add-in.</summary>
    Public MustOverride Property Setting(ByVal Name As String, ByVal AddIn As Boolean) As String

    ''' <summary>The application's Settings.xml in its data folder, which names the licence server.</summary>
    Public Function URL_SettingsFile(ByVal Ref As String) As String
        Dim Pth As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)
        If Not Pth.EndsWith("\") Then Pth &= "\"
        Return Pth & "Valvatec Software\" & If(UCase(Ref) = "VATPRO1", "VAT Pro", Ref) & "\Settings\xml\Settings.xml"
    End Function

    ''' <summary>The root element of the settings file, under which its Servers are.</summary>
    Public ReadOnly Property RtName As String
        Get
            Dim xd As New XmlDocument
            xd.Load(URL_SettingsFile(AppRef))
            Return xd.DocumentElement.Name
        End Get
    End Property

    Public Overridable Sub OpenCon()
    End Sub

    Public Overridable Sub CloseCon()
    End Sub

    ''' <summary>Nothing is kept apart from the store this class reads, so there is nothing to bring up to date.</summary>
    Public Overridable Sub UpdateLic()
    End Sub

    Public Sub ReadLocalLicense(ByRef LicNo As String, ByRef SerNo As String, ByRef FullLicNo As String, ByRef PinNo As String,
                                ByRef usrNo As String, ByRef expDate As String, ByRef HasExpDate As String)
        LicNo = Trim(License("LicenseKey"))
        SerNo = Trim(License("serialNo"))
        FullLicNo = Trim(License("FullLicenseKey"))
        PinNo = Trim(License("PinNo"))
        usrNo = Trim(License("usrNo"))
        expDate = Trim(License("CurrExpDate"))
        HasExpDate = Trim(License("HasGotExpDate"))
    End Sub

    ''' <summary>The last licence written; for the file store that is the one it holds.</summary>
    Public Overridable Sub DownLoadLastLicense(ByRef LicNo As String, ByRef SerNo As String, ByRef FullLicNo As String, ByRef PinNo As String,
                                               ByRef usrNo As String, ByRef expDate As String, ByRef HasExpDate As String)
        ReadLocalLicense(LicNo, SerNo, FullLicNo, PinNo, usrNo, expDate, HasExpDate)
    End Sub

    ''' <summary>Writes the values given; an empty one leaves the stored value as it is.</summary>
    Public Overridable Sub WriteLicenseDetails(ByVal FullLicNo As String, ByVal LicNo As String, ByVal SerNo As String, ByVal usrNo As String,
                                               ByVal ExpDate As String, ByVal HasExpDate As String, ByVal HasCopied As String, ByVal PinNo As String)
        Dim Vals() As String = {FullLicNo, LicNo, SerNo, usrNo, ExpDate, HasExpDate, HasCopied, PinNo}
        For i As Integer = 0 To LicKeys.Length - 1
            If Vals(i) <> "" Then License(LicKeys(i)) = Vals(i)
        Next
    End Sub

    ''' <summary>Clears the licence values; the install, first-run and licence dates stay.</summary>
    Public Overridable Sub ClearLicenseDetails()
        For Each K As String In LicKeys
            License(K) = ""
        Next
    End Sub

    ''' <summary>Runs the online test for the licence held and keeps what the server sends back.</summary>
    Public Overridable Sub PerformCheckTestForAll()
        Dim LicNo, SerNo, FullLicNo, PinNo, usrNo, ExpDate, HasExpDate As String
        ReadLocalLicense(LicNo, SerNo, FullLicNo, PinNo, usrNo, ExpDate, HasExpDate)
        If LicNo <> "" AndAlso LicTest IsNot Nothing AndAlso LicTest(PinNo, SerNo, LicNo, FullLicNo, ExpDate) Then
            WriteLicenseDetails(FullLicNo, "", "", "", ExpDate, If(ExpDate = "", "", "1"), "", "")
        End If
    End Sub

End Class
