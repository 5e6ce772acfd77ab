Imports VATPro

''' <summary>
''' VAT Pro's API class as a host holds it once Initialise's licence check has passed: the rest of
''' Initialise is done here (the data file upgraded, the sandbox in test mode, the data file
''' opened) and the object marked licensed, usable and initialised, as Initialise marks it. The data
''' file is the program's (VATProApp); the user settings point HMRC at the sandbox stand-in.
''' </summary>
Friend Class ApiHost
    Inherits cVELROLIXVatPro

    Public Sub New()
        VATRetSubmitTests.UseSandbox()
        If Not UpgradeDB(True) Then Throw New Exception(DESC_UPG)
        If TestMode Then SERVSTAT = "1"
        DataCon = New LandaVio.DataConnection(PayrollsFile, "DATA_PASSWORD_PLACEHOLDER")
        DataCon.TestMode = TestMode
        DataCon.Open()
        m_IsLicencsed = True : m_IsUseable = True : m_IsInit = True
    End Sub

    ''' <summary>The API's own data connection (what it saved is read back through it).</summary>
    Public ReadOnly Property Con As LandaVio.DataConnection
        Get
            Return DataCon
        End Get
    End Property

    ''' <summary>
    ''' Runs a call of the API that signs a sender in at HMRC, closing the sign-in window once
    ''' HMRC's page has answered, and asserts it returned True.
    ''' </summary>
    Public Sub SignIn(ByVal Authorise As Func(Of Boolean))
        Call New HmrcTests(Global.VATPro.My.MyProject.Application.DataCon).SignIn(0, Authorise)
    End Sub

    ''' <summary>
    ''' A new sandbox organisation's VAT registration number, with a sender of this reference made
    ''' and signed in through CreateSender.
    ''' </summary>
    Public Function SignedInSender(ByVal Ref As String) As String
        Dim VRN As String = New EvtaNor.cVATSub(DataCon, True, Nothing, False, UserSettingsFile, xmlPath, SerNo, PinNo, LicNo, 0, 0, ProductName, VersionNo, True).CreateTestUSer().VRN
        SignIn(Function() CreateSender("", "", "Agent " & Ref, Ref))
        Return VRN
    End Function
End Class
