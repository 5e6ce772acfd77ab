' Connects the VAT class to HMRC's web services. It gets OAuth tokens, keeps them current and
' sends the VAT API requests. Tokens live in the API_Base record: GetState rebuilds an
' authorisation state from it, and SetKeys and SaveKeys write new tokens back after each grant or
' refresh. The first grant uses an interactive browser dialog, then an exchange of the code for a
' token. Later calls refresh the token once it has expired. Every request method builds a URL and
' a type tag, then sends through SendData to _3_SendRequest. That method picks the HTTP verb from
' the tag and the body and wraps the result, or the HTTP error, in a ResponseStat.
Imports System.IO
Imports System.IO.File
Imports System.Net

Imports System.Runtime.InteropServices
Imports DotNetOpenAuth.OAuth2
Imports System.Security.Cryptography
Imports System.Web
Imports System.Windows.Forms
Imports LandaVio
Imports VELROLIXProxySet
Imports Newtonsoft.Json.Linq
Imports System.Net.Security
Imports System.Security.Cryptography.X509Certificates
Imports VATProTypes.VATProStruct
Imports Newtonsoft.Json


Partial Public Class cVATSub

    ''' <summary>
    ''' Runs the interactive authorisation for one sender. State is always Nothing when it is passed
    ''' on, so GetAccessTokenIncAuth always takes the full browser flow rather than a refresh. The
    ''' result is True only when that flow completes without an exception.
    ''' </summary>
    Public Function Authorise(sndrID As Long, Optional VerBose As Boolean = True) As Boolean

        Authorise = False

        Try

            Dim State As IAuthorizationState = Nothing
            Dim R As API_Base = New API_Base
            R.sndrID = CStr(sndrID)

            Authorise = GetAccessTokenIncAuth(State, R)

        Catch ex As Exception
            ' When VerBose is set, every failure becomes a message box and the result stays False.
            ' When it is not set, only the user-cancelled message is swallowed and all other
            ' errors go to the caller.
            If (VerBose = True) Then
                MsgBox(ex.Message, MsgBoxStyle.Exclamation, "   Error Occurred")
            Else
                ' This text must match the message GetAccessTokenIncAuth throws when ExitExc is
                ' caught. If either string changes, cancellations would start surfacing as errors.
                If (ex.Message = "Authorisation was not granted!") Then
                    'Do nowt
                Else
                    Throw ex
                End If
            End If
        End Try

    End Function

    ''' <summary>
    ''' Makes sure a usable access token exists and may prompt the user to get it. A missing state
    ''' starts the browser flow. An expired state is refreshed first, and a ReAuth result falls back
    ''' to the browser flow. All errors come back out as plain Exceptions with the response text
    ''' added.
    ''' </summary>
    Protected Function GetAccessTokenIncAuth(ByRef State As IAuthorizationState, ByRef R As API_Base) As String

        ' SetSPEndP runs before the client is built, so the endpoint settings it applies are in
        ' force for this call.
        SetSPEndP()
        GetAccessTokenIncAuth = False

        Dim NeedToReAuth As Boolean

        NeedToReAuth = False

        Try

            Const AccessTokenKey As String = "AccessToken"
            Dim prov As UserAgentClient

            prov = New UserAgentClient(GetServiceDescription(), Me.Identity, Me.Secret)
            ' The client secret is sent as a form parameter in token requests, not as an HTTP
            ' authentication header.
            prov.ClientCredentialApplicator = ClientCredentialApplicator.PostParameter(Me.Secret)

            If (State Is Nothing) Then
                GetAuthCode(prov, R, State)
            Else
                ' The expiry comes from the stored ExpDateUTC. An unparsable value there becomes
                ' DateTime.MinValue in GetState, which always counts as expired and forces a
                ' refresh.
                If State.AccessTokenExpirationUtc < DateTime.UtcNow Then
                    '   Get Refresh Token
                    Select Case _4_RefreshAccToken(prov, State, R, True)
                        Case RefTokenType.Errored
                            ' Errored also covers a refresh that returned False without an
                            ' exception. That case ends in the "not granted" message.
                            Throw New ExitExc
                        Case RefTokenType.Success
                            ' False is passed because this is a refresh, not a fresh grant.
                            SaveKeys(R, False)
                        Case RefTokenType.ReAuth
                            NeedToReAuth = True
                    End Select

                    If (NeedToReAuth = True) Then
                        GetAuthCode(prov, R, State)
                    End If

                End If
            End If

            GetAccessTokenIncAuth = True

        Catch ex As WebExcWithReadResponse

            Dim S As String = ex.Message

            ' The body is appended only when the exception carries one, so the message keeps the
            ' server's error detail.
            If (ex.Body <> "") Then
                S = S & vbNewLine & ex.Body
            End If

            Throw New Exception(S)

        Catch wex As WebException

            ' Uses DotNetOpenAuth's descriptive formatting. The raw response body is then added
            ' when the server sent one.
            Dim S As String = DotNetOpenAuth.Messaging.MessagingUtilities.ToStringDescriptive(wex)

            If (wex.Response IsNot Nothing) Then
                Dim body As String = GetResponseBody(wex.Response)
                S = S & vbNewLine & body
            End If

            Throw New Exception(S)

        Catch exex As ExitExc
            ' ExitExc is turned into the fixed text that Authorise checks for.
            Throw New Exception("Authorisation was not granted!")
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Checks or refreshes the token without ever opening the browser. This is for background calls
    ''' on a sender that is already authorised.
    ''' </summary>
    Protected Function GetAccessTokenExcAuth(ByRef State As IAuthorizationState, ByRef R As API_Base) As String

        GetAccessTokenExcAuth = False

        SetSPEndP()
        Try


            Const AccessTokenKey As String = "AccessToken"
            Dim prov As UserAgentClient

            prov = New UserAgentClient(GetServiceDescription(), Me.Identity, Me.Secret)
            prov.ClientCredentialApplicator = ClientCredentialApplicator.PostParameter(Me.Secret)

            ' Rejects a record with no sender, or a sender ID that converts to zero or a negative
            ' number, before any network call.
            If (cLongS(R.sndrID) <= 0) Then
                Throw New Exception("No sender is linked to this VAT registration")
            End If

            ' Needs both the authorised flag on the record and a rebuilt state. A record with no
            ' stored access token makes GetState return Nothing and ends here.
            If Not SToB(R.HMRCAuth) OrElse (State Is Nothing) Then
                Throw New Exception("Sender record needs to be authorised to interact with HMRC")
            End If

            If State.AccessTokenExpirationUtc < DateTime.UtcNow Then

                Dim RT As RefTokenType

                ' Passes False, so a 400 from the refresh is examined for its error code.
                RT = _4_RefreshAccToken(prov, State, R, False)

                ' A ReAuth result matches no case. No keys are saved, and the method goes on to
                ' its success value.
                Select Case RT
                    Case RefTokenType.Errored
                        ' There is no ExitExc handler in this method, so it reaches the general
                        ' handler and is rewrapped with its own message.
                        Throw New ExitExc
                    Case RefTokenType.Success
                        SaveKeys(R, False)
                End Select

            End If

            GetAccessTokenExcAuth = True

        Catch ex As WebExcWithReadResponse

            Dim S As String = ex.Message

            If (ex.Body <> "") Then
                S = S & vbNewLine & ex.Body
            End If

            Throw New Exception(S)

        Catch wex As WebException

            Dim S As String = DotNetOpenAuth.Messaging.MessagingUtilities.ToStringDescriptive(wex)

            If (wex.Response IsNot Nothing) Then
                Dim body As String = GetResponseBody(wex.Response)
                S = S & vbNewLine & body
            End If

            Throw New Exception(S)

        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Refreshes the token whatever its expiry. Unlike the other token methods, it does not call
    ''' SetSPEndP first.
    ''' </summary>
    Protected Function ForceRefresh(ByRef State As IAuthorizationState, ByRef R As API_Base) As String

        ForceRefresh = False

        Try


            Const AccessTokenKey As String = "AccessToken"
            Dim prov As UserAgentClient

            prov = New UserAgentClient(GetServiceDescription(), Me.Identity, Me.Secret)
            prov.ClientCredentialApplicator = ClientCredentialApplicator.PostParameter(Me.Secret)

            Dim RT As RefTokenType

            ' When State is Nothing, no request is made and the result is Errored, which ends in
            ' an exception.
            RT = _4_RefreshAccToken(prov, State, R, False)

            Select Case RT
                Case RefTokenType.Errored
                    Throw New ExitExc
                Case RefTokenType.Success
                    SaveKeys(R, False)
            End Select

            ForceRefresh = True

        Catch ex As WebExcWithReadResponse

            Dim S As String = ex.Message

            If (ex.Body <> "") Then
                S = S & vbNewLine & ex.Body
            End If

            Throw New Exception(S)

        Catch wex As WebException

            Dim S As String = DotNetOpenAuth.Messaging.MessagingUtilities.ToStringDescriptive(wex)

            If (wex.Response IsNot Nothing) Then
                Dim body As String = GetResponseBody(wex.Response)
                S = S & vbNewLine & body
            End If

            Throw New Exception(S)

        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Rebuilds a DotNetOpenAuth state from the tokens stored on the record. It returns Nothing
    ''' when no access token has been saved, and callers treat that as "not authorised".
    ''' </summary>
    Protected Function GetState(R As API_Base) As IAuthorizationState

        GetState = Nothing

        If Not (R.AccessToken = "") Then
            Dim EXD As DateTime
            ' The parse result is ignored. A missing or bad value leaves EXD at DateTime.MinValue,
            ' which marks the token as expired.
            DateTime.TryParse(R.ExpDateUTC, EXD)
            GetState = New AuthorizationState(Scopes)
            GetState.AccessToken = R.AccessToken
            GetState.RefreshToken = R.RefreshToken
            GetState.AccessTokenExpirationUtc = EXD
            ' The callback must match the one used when the code was first requested, because
            ' refreshes and exchanges check it.
            GetState.Callback = New Uri(Me.callbackURL)
            GetState.SaveChanges()
        End If

    End Function

    ''' <summary>
    ''' Describes both the authorisation page and the token endpoint. The UserAgentClient needs both
    ''' for the browser flow and for refresh.
    ''' </summary>
    Protected Function GetServiceDescription() As AuthorizationServerDescription
        Dim description As New AuthorizationServerDescription
        description.TokenEndpoint = New Uri(Me.TokenEndpoint)
        description.AuthorizationEndpoint = New Uri(Me.AuthorizationEndpoint)
        Return description
    End Function

    ''' <summary>
    ''' Sets only the token endpoint, which is enough for flows that never send the user to an
    ''' authorisation page.
    ''' </summary>
    Protected Function GetServiceDescriptionApp() As AuthorizationServerDescription
        Dim description As New AuthorizationServerDescription
        description.TokenEndpoint = New Uri(Me.TokenEndpoint)
        Return description
    End Function

    ''' <summary>
    ''' Full grant sequence: the browser gives a code, the code is exchanged for tokens, and the
    ''' tokens are persisted. True is passed to SaveKeys so that the authorisation date is recorded.
    ''' </summary>
    Protected Sub GetAuthCode(ByRef prov As UserAgentClient, ByRef R As API_Base, ByRef State As IAuthorizationState)

        SetSPEndP()
        Dim Auth As String

        Auth = _1_RequestOAuthAuthCode(prov, Me.callbackURL, R, State)
        _2_ExchangeCodeForToken(prov, Me.TokenEndpoint, Auth, State, R)
        SaveKeys(R, True)


    End Sub

    ''' <summary>
    ''' Acts only when no state exists yet. With an existing state it returns an empty string and
    ''' changes nothing.
    ''' </summary>
    Protected Function _1_RequestOAuthAuthCode(ByRef prov As UserAgentClient,
                                               CallBackURL As String, ByRef R As API_Base,
                                               ByRef State As IAuthorizationState) As String

        _1_RequestOAuthAuthCode = ""

        If State Is Nothing Then


            State = New AuthorizationState(Scopes)
            State.Callback = New Uri(CallBackURL)

            ' Builds the authorisation page address from the state's scopes and callback.
            Dim authorizationUrl = prov.RequestUserAuthorization(State, , Nothing)

            ' The dialog hosts a browser control. Its AuthToken holds the code captured from the
            ' redirect, or is empty if the user closed it without granting.
            Dim f As New Form1

            ' set address of web browser control
            Dim Proxy As IWebProxy = SetWebProxy()
            f.Text = authorizationUrl.ToString
            f.WebBrowser1.Url = authorizationUrl

            ' show the form modally on top of the current form
            f.ShowDialog()

            ' Puts back the proxy value that SetWebProxy returned, once the dialog has closed.
            SetProxy(Proxy)

            Dim S As String = f.AuthToken
            f.Dispose()

            ' An empty code is treated as a refusal. ExitExc later becomes the "Authorisation was
            ' not granted!" message.
            If f.AuthToken = "" Then
                Throw New ExitExc
            End If

            _1_RequestOAuthAuthCode = f.AuthToken

        End If

    End Function

    ''' <summary>
    ''' Exchanges the browser code for tokens. It builds a URI with the code in its query so that
    ''' ProcessUserAuthorization can read it, and replaces State with the returned tokens.
    ''' </summary>
    Protected Sub _2_ExchangeCodeForToken(ByRef prov As UserAgentClient,
                                          URL As String,
                                          Code As String,
                                          ByRef State As IAuthorizationState,
                                          ByRef R As API_Base)

        If Not (State Is Nothing) Then

            Dim Uri As New Uri(URL & "?code=" & Code)

            ' process the code and get the state, including the access token
            Dim AppConnection As IWebProxy = SetWebProxy()
            ' The proxy is swapped only for the length of the token request.
            State = prov.ProcessUserAuthorization(Uri, State)
            SetProxy(AppConnection)

            SetKeys(R, State)

        End If

    End Sub

    ''' <summary>
    ''' Copies the state's tokens onto the record. The expiry is written in the sortable universal
    ''' "u" pattern, which GetState later parses back.
    ''' </summary>
    Protected Sub SetKeys(ByRef R As API_Base, ByRef State As IAuthorizationState)

        R.AccessToken = State.AccessToken
        R.RefreshToken = State.RefreshToken
        R.ExpDateUTC = Format(State.AccessTokenExpirationUtc, "u")

    End Sub

    ''' <summary>
    ''' Refreshes the access token from the refresh token and copies the new tokens onto the record.
    ''' The result defaults to Errored, so a False from RefreshAuthorization, or a null state, gives
    ''' Errored.
    ''' </summary>
    Protected Function _4_RefreshAccToken(ByRef prov As UserAgentClient,
                                          ByRef State As IAuthorizationState,
                                          ByRef R As API_Base,
                                          DoNotAuth As Boolean) As RefTokenType

        _4_RefreshAccToken = RefTokenType.Errored

        ' refresh the access token is necessary

        Dim AppConnection As IWebProxy = Nothing
        ' Tracks whether the proxy was swapped. Every exit path then restores it exactly once, and
        ' the flag is cleared after each restore.
        Dim SetPrxy As Boolean = False

        Try

            If Not (State Is Nothing) Then

                AppConnection = SetWebProxy()
                SetPrxy = True

                If prov.RefreshAuthorization(State) Then

                    SetKeys(R, State)
                    _4_RefreshAccToken = RefTokenType.Success

                End If

                If (SetPrxy = True) Then SetProxy(AppConnection) : SetPrxy = False

            End If


        Catch wex As WebException
            If (SetPrxy = True) Then SetProxy(AppConnection) : SetPrxy = False

            Dim DoExc As Boolean = True
            ' Only when DoNotAuth is False does the code look at the server's reply to a failed
            ' refresh.
            If Not (DoNotAuth) Then

                If wex.Status = WebExceptionStatus.ProtocolError Then

                    If Not (wex.Response Is Nothing) Then

                        Dim R2 As HttpWebResponse = wex.Response

                        Select Case R2.StatusCode

                            Case HttpStatusCode.BadRequest

                                Dim BodyBack As String = GetResponseBody(R2)
                                ' The error code is compared in upper case, so "invalid_grant" in
                                ' the body matches INVALID_GRANT.
                                Dim ErrCode As String = UCase(GetErrorCodeFromString(BodyBack))

                                If (ErrCode = "INVALID_REQUEST") OrElse (ErrCode = "INVALID_GRANT") Then
                                    '   Refresh Token invalid. Need top clear and ask for AccessToken
                                    _4_RefreshAccToken = RefTokenType.ReAuth
                                Else
                                    ' Other 400 codes are rethrown with the body attached.
                                    ' GetAccessToken* callers add that body to their message.
                                    Throw New WebExcWithReadResponse(DotNetOpenAuth.Messaging.MessagingUtilities.ToStringDescriptive(wex), BodyBack)
                                End If

                            Case Else
                                DoExc = True

                        End Select

                    End If

                End If

            End If

            ' DoExc starts as True, so the original WebException is rethrown unless an earlier
            ' branch already threw.
            If (DoExc = True) Then
                Throw wex
            End If

        Catch ex As Exception
            If (SetPrxy = True) Then SetProxy(AppConnection) : SetPrxy = False
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Delegates storage of the record's tokens to the connection object. The flag is True only
    ''' after a fresh browser grant.
    ''' </summary>
    Protected Sub SaveKeys(ByRef R As API_Base, SetAuhtDate As Boolean)

        m_Con.API_SaveKeys(R, SetAuhtDate)

    End Sub

    ''' <summary>
    ''' Turns text dates into Date values. An empty string switches off the matching query
    ''' parameter. For example, StartDate "" with a valid EndDate sends only to=.
    ''' </summary>
    Protected Function ObbligationsForString(R As API_Base, StartDate As String, EndDate As String, Status As String) As ResponseStat

        ' A non-empty string that fails to parse still switches its parameter on, with
        ' DateTime.MinValue, and so is sent as 0001-01-01.
        Dim SD As Date : Date.TryParse(StartDate, SD)
        Dim ED As Date : Date.TryParse(EndDate, ED)

        ObbligationsForString = ObbligationsForDate(R, CDate(SD), StartDate <> "", CDate(ED), EndDate <> "", Status)

    End Function

    ''' <summary>
    ''' Builds the obligations query. Each of from=, to= and status= is added only when asked for,
    ''' and dates are written as yyyy-MM-dd.
    ''' </summary>
    Protected Function ObbligationsForDate(R As API_Base, StartDate As Date, VELROLIX As Boolean, EndDate As Date, HED As Boolean, Status As String) As ResponseStat

        Dim URL As String

        URL = Obligations(R.VRN)

        Dim QS As String : QS = ""

        ' VELROLIX controls the from= parameter and HED controls the to= parameter.
        If VELROLIX Then
            AddToQS(QS, "from=" & Format(StartDate, "yyyy-MM-dd"))
        End If
        If HED Then
            AddToQS(QS, "to=" & Format(EndDate, "yyyy-MM-dd"))
        End If
        If (Status <> "") Then
            ' The status is upper-cased, so "o" is sent as status=O.
            AddToQS(QS, "status=" & UCase(Status))
        End If

        URL = URL + QS

        ' An empty data string makes _3_SendRequest use GET.
        ObbligationsForDate = SendData(R.AccessToken,
                              "",
                              URL,
                              "",
                              "RETOBLIGS")

    End Function

    ''' <summary>
    ''' Same endpoint as ObbligationsForDate, with only the open-status filter.
    ''' </summary>
    Protected Function OpenObligations(R As API_Base) As ResponseStat

        Dim URL As String

        URL = Obligations(R.VRN)

        Dim QS As String : QS = ""

        AddToQS(QS, "status=O")

        URL = URL + QS

        OpenObligations = SendData(R.AccessToken,
                              "",
                              URL,
                              "",
                              "RETOBLIGS")

    End Function

    ''' <summary>
    ''' Both dates are always sent. An empty or unparsable string becomes DateTime.MinValue and is
    ''' sent as 0001-01-01.
    ''' </summary>
    Protected Function LiablilitiesForString(R As API_Base, StartDate As String, EndDate As String) As ResponseStat

        Dim SD As Date : Date.TryParse(StartDate, SD)
        Dim ED As Date : Date.TryParse(EndDate, ED)

        LiablilitiesForString = LiablilitiesForDate(R, CDate(SD), CDate(ED))

    End Function

    Protected Function LiablilitiesForDate(R As API_Base,
                                           StartDate As Date,
                                           EndDate As Date) As ResponseStat

        Dim URL As String

        URL = Liabilities(R.VRN)

        Dim QS As String : QS = ""

        AddToQS(QS, "from=" & Format(StartDate, "yyyy-MM-dd"))
        AddToQS(QS, "to=" & Format(EndDate, "yyyy-MM-dd"))

        URL = URL + QS

        Dim testScen As String : testScen = ""
        ' In test mode, the sandbox is asked for a scenario that returns several liabilities.
        If (m_IsTest = True) Then testScen = "MULTIPLE_LIABILITIES"

        LiablilitiesForDate = SendData(R.AccessToken,
                              "",
                              URL,
                              testScen,
                              "RETLIABS")

    End Function

    ''' <summary>
    ''' A plain GET of the penalties for the record's VRN.
    ''' </summary>
    Protected Function PenaltiesForVRN(R As API_Base) As ResponseStat

        Dim URL As String

        URL = penalties(R.VRN)

        PenaltiesForVRN = SendData(R.AccessToken,
                              "",
                              URL,
                              "",
                              "PENALTIES")

    End Function

    ''' <summary>
    ''' A GET of the financial details for one charge reference under the record's VRN.
    ''' </summary>
    Protected Function FinancialDetsForVRNAndPCR(R As API_Base, PCR As String) As ResponseStat

        Dim URL As String

        URL = FinancialDets(R.VRN, PCR)

        FinancialDetsForVRNAndPCR = SendData(R.AccessToken,
                              "",
                              URL,
                              "",
                              "FINANCIALDETS")

    End Function

    Protected Function PaymentsForString(R As API_Base, StartDate As String, EndDate As String) As ResponseStat

        Dim SD As Date : Date.TryParse(StartDate, SD)
        Dim ED As Date : Date.TryParse(EndDate, ED)

        PaymentsForString = PaymentsForDate(R, CDate(SD), CDate(ED))

    End Function

    ''' <summary>
    ''' Always sends both from= and to=. In test mode it asks the sandbox for several payments.
    ''' </summary>
    Protected Function PaymentsForDate(R As API_Base, StartDate As Date, EndDate As Date) As ResponseStat

        Dim URL As String

        URL = Payments(R.VRN)

        Dim QS As String : QS = ""

        AddToQS(QS, "from=" & Format(StartDate, "yyyy-MM-dd"))
        AddToQS(QS, "to=" & Format(EndDate, "yyyy-MM-dd"))

        URL = URL + QS

        Dim testScen As String : testScen = ""
        If (m_IsTest = True) Then testScen = "MULTIPLE_PAYMENTS"

        PaymentsForDate = SendData(R.AccessToken,
                              "",
                              URL,
                              testScen,
                              "RETPAYTS")

    End Function

    ''' <summary>
    ''' Lists the agent's invitations, keyed by the agent reference on the record.
    ''' </summary>
    Protected Function AuthRequests(R As API_Base) As ResponseStat

        Dim URL As String

        URL = Invitations(R.ARN)

        AuthRequests = SendData(R.AccessToken,
                              "",
                              URL,
                              "",
                              "RETAUTHREQ")

    End Function

    ''' <summary>
    ''' Fetches a single invitation by its ID.
    ''' </summary>
    Protected Function Invitation(R As API_Invitation) As ResponseStat

        Dim URL As String

        URL = InvitationsONID(R.ARN, R.InvitationID)

        Invitation = SendData(R.AccessToken,
                              "",
                              URL,
                              "",
                              "RETINVITATION")


    End Function

    Protected Function RetrieveReturn(R As API_Base, PKey As String) As ResponseStat

        Dim URL As String

        URL = ViewReturns(R.VRN, PKey)

        RetrieveReturn = SendData(R.AccessToken,
                              "",
                              URL,
                              "",
                              "RETVATRET")

    End Function

    ''' <summary>
    ''' The DELINVITATION tag makes _3_SendRequest use DELETE even though no body is sent.
    ''' </summary>
    Protected Function DeleteInvitationReq(R As API_Invitation) As ResponseStat

        Dim URL As String

        URL = InvitationsONID(R.ARN, R.InvitationID)

        DeleteInvitationReq = SendData(R.AccessToken,
                                       "",
                                       URL,
                                       "",
                                       "DELINVITATION")

    End Function

    ''' <summary>
    ''' Same delete as the overload above, with the invitation ID supplied apart from the record.
    ''' </summary>
    Protected Function DeleteInvitationReq(R As API_Base, InvID As String) As ResponseStat

        Dim URL As String

        URL = InvitationsONID(R.ARN, InvID)

        DeleteInvitationReq = SendData(R.AccessToken,
                                       "",
                                       URL,
                                       "",
                                       "DELINVITATION")

    End Function

    ''' <summary>
    ''' The JSON body makes this a POST to the agent's relationships endpoint. It is built the same
    ''' way as an invitation request.
    ''' </summary>
    Protected Function CheckRelationshipsReq(R As API_AuthAgent) As ResponseStat

        Dim URL As String
        Dim Data As String

        URL = Relationships(R.ARN)
        Data = BuildJSONForAgentAut(R)

        CheckRelationshipsReq = SendData(R.AccessToken, Data, URL, "", "CHKREL")

    End Function

    ''' <summary>
    ''' Posts only the VRN and VRD pair as the relationship check body.
    ''' </summary>
    Protected Function CheckRelationshipsReq(R As API_Base, VRN As String, VRD As String) As ResponseStat

        Dim URL As String
        Dim Data As String

        URL = Relationships(R.ARN)
        Data = BuildJSONForCheckRel(VRN, VRD)

        CheckRelationshipsReq = SendData(R.AccessToken, Data, URL, "", "CHKREL")

    End Function

    ''' <summary>
    ''' Posts the return JSON. The SUBVATRET tag makes the response's receipt headers get captured.
    ''' </summary>
    Protected Function SubmitVR(R As API_VATRetData) As ResponseStat

        Dim URL As String
        Dim Data As String

        URL = Subreturns(R.VRN)
        Data = BuildJSONForVatRet(R)

        SubmitVR = SendData(R.AccessToken, Data, URL, "", "SUBVATRET")

    End Function

    ''' <summary>
    ''' Posts an invitation. The SUBAUTHREQ tag makes the Location header of the new invitation get
    ''' captured.
    ''' </summary>
    Protected Function SubmitAuthReq(R As API_AuthAgent) As ResponseStat

        Dim URL As String
        Dim Data As String

        URL = Invitations(R.ARN)
        Data = BuildJSONForAgentAut(R)

        SubmitAuthReq = SendData(R.AccessToken, Data, URL, "", "SUBAUTHREQ")

    End Function

    ''' <summary>
    ''' Pass-through kept for callers. Note that data and URL swap positions between this signature
    ''' and _3_SendRequest.
    ''' </summary>
    Protected Function SendData(AccToken As String, Dta As String, URL As String, Test As String, Typ As String) As ResponseStat

        SendData = _3_SendRequest(AccToken, URL, Dta, Test, Typ)

    End Function

    ''' <summary>
    ''' Sends one authorised API request and always returns a ResponseStat for HTTP-level outcomes.
    ''' Success has the error flag False. An HTTP error status has it True with the body kept. A
    ''' failure with no response has status 0.
    ''' </summary>
    Protected Function _3_SendRequest(AccToken As String, url As String, data As String, Test As String, Typ As String) As ResponseStat

        SetSPEndP()

        Dim request As HttpWebRequest = WebRequest.Create(url)
        Dim FraudMsg As String

        ' set the Accept header to the HMRC VAT Returns Service-specific media type V1
        request.Accept = "application/vnd.hmrc.1.0+json"
        request.ContentType = "application/json"

        ' The sandbox scenario header is sent only when a scenario name is given.
        If (Test <> "") Then
            request.Headers.Add("Gov-Test-Scenario", Test)
        End If

        request.Headers("Authorization") = "Bearer " & AccToken

        'Add Fraud Headers
        FraudMsg = AddFraudHeaders(request)

        request.Proxy = Me.Proxy


        ' The verb is chosen in this order: DELINVITATION means DELETE, a non-empty body means
        ' POST with that body written, and anything else means GET.
        If (Typ = "DELINVITATION") Then
            request.Method = "DELETE"
        ElseIf (data <> "") Then
            request.Method = "POST"
            ' The body must be written and the stream closed before GetResponse is called.
            Using requestStream As Stream = request.GetRequestStream()
                Using writer As StreamWriter = New StreamWriter(requestStream)
                    writer.Write(data)
                    writer.Close()
                End Using
                requestStream.Close()
            End Using
        Else
            request.Method = "GET"
        End If

        ' get the response from HMRC, and obtain the JSON feed
        Try

            Dim response As HttpWebResponse = request.GetResponse()

            _3_SendRequest = New ResponseStat(GetResponseBody(response), response.StatusCode, "", response.StatusCode, False, FraudMsg)

            ' Receipt headers are read only for return submissions. Each one falls back to what
            ' the ResponseStat already holds when the header is missing.
            If (Typ = "SUBVATRET") Then

                If (response IsNot Nothing) Then

                    _3_SendRequest.CorrID = GetValue(response, "X-CorrelationId", _3_SendRequest.CorrID)
                    _3_SendRequest.RecID = GetValue(response, "Receipt-ID", _3_SendRequest.RecID)
                    _3_SendRequest.TimeStamp = GetValue(response, "Receipt-Timestamp", _3_SendRequest.TimeStamp)
                    _3_SendRequest.Signature = GetValue(response, "Receipt-Signature", _3_SendRequest.Signature)

                End If

            ElseIf (Typ = "SUBAUTHREQ") Then

                If (response IsNot Nothing) Then

                    _3_SendRequest.Location = GetValue(response, "Location", _3_SendRequest.Location)

                End If
            End If

        Catch wex2 As WebException

            ' WebException carries the error response for HTTP error statuses. It is Nothing for
            ' failures such as connection or DNS errors.
            Dim response As HttpWebResponse = wex2.Response

            If (response Is Nothing) Then
                _3_SendRequest = New ResponseStat("", 0, wex2.Message, "", True, FraudMsg)
            Else

                _3_SendRequest = New ResponseStat(GetResponseBody(response), response.StatusCode, wex2.Message, response.StatusCode, True, FraudMsg)

                ' Receipt and Location headers are also read from error responses, so a rejected
                ' submission still keeps its correlation ID.
                If (Typ = "SUBVATRET") Then

                    _3_SendRequest.CorrID = GetValue(response, "X-CorrelationId", _3_SendRequest.CorrID)
                    _3_SendRequest.RecID = GetValue(response, "Receipt-ID", _3_SendRequest.RecID)
                    _3_SendRequest.TimeStamp = GetValue(response, "Receipt-Timestamp", _3_SendRequest.TimeStamp)
                    _3_SendRequest.Signature = GetValue(response, "Receipt-Signature", _3_SendRequest.Signature)

                ElseIf (Typ = "SUBAUTHREQ") Then

                    _3_SendRequest.Location = GetValue(response, "Location", _3_SendRequest.Location)

                End If
            End If

        Catch ex2 As Exception
            ' Non-web exceptions are not turned into a ResponseStat and go to the caller.
            Throw ex2

        End Try

    End Function

    ''' <summary>
    ''' Returns the named response header, or Def when the header is absent or empty. A blank header
    ''' never overwrites an existing value.
    ''' </summary>
    Private Function GetValue(Resp As HttpWebResponse, Nm As String, Def As String) As String
        GetValue = Def
        Dim V As String
        V = Resp.Headers.Item(Nm)
        If (V IsNot Nothing) Then
            If (V <> "") Then
                GetValue = V
            End If
        End If

    End Function

    ''' <summary>
    ''' Appends one parameter to a query string, starting it with "?" and then joining with "&amp;".
    ''' For example, "" plus "from=A" gives "?from=A", and then "to=B" gives "?from=A&amp;to=B". An
    ''' empty S leaves QS unchanged.
    ''' </summary>
    Protected Sub AddToQS(ByRef QS As String, S As String)

        If (S <> "") Then
            If (QS = "") Then
                QS = "?"
            Else
                QS = QS & "&"
            End If
            QS = QS & S
        End If

    End Sub

    ''' <summary>
    ''' Gets an application-level token with the client-credentials grant. The form is posted
    ''' directly rather than through DotNetOpenAuth, and the token is taken from the JSON reply.
    ''' </summary>
    Protected Function GetAppAccToken() As String

        GetAppAccToken = ""

        Dim request As WebRequest = WebRequest.Create(Me.TokenEndpoint)

        request.Proxy = Me.Proxy
        request.Method = "POST"

        request.ContentType = "application/x-www-form-urlencoded"
        Dim data As String = "client_secret=" & Me.Secret & "&client_id=" & Me.Identity & "&grant_type=client_credentials"

        Using requestStream As Stream = request.GetRequestStream()
            Using writer As New StreamWriter(requestStream)

                writer.Write(data)
                writer.Close()
            End Using
        End Using

        Try
            ' The answer is closed once read, which frees its connection for the next request.
            GetAppAccToken = GetAccessTokenFromString(GetResponseBody(request.GetResponse()))

        Catch ex2 As WebException
            ' The WebException status value is put in front of the message, so connection-level
            ' failures can be told apart.
            Throw New Exception(ex2.Status & ":" & ex2.Message)
        Catch ex1 As Exception
            Throw New Exception(ex1.Message)
        End Try

    End Function

    ''' <summary>
    ''' Sends a request with no bearer token and no body, as PUT or DELETE only. An error response
    ''' keeps its status code but not its body.
    ''' </summary>
    Protected Function SendDataNoAuth(url As String, Put As Boolean) As ResponseStat

        ' build the HTTP request

        SetSPEndP()

        Dim request As HttpWebRequest = WebRequest.Create(url)
        Dim FraudMsg As String

        ' A zero length is set explicitly because no body is written for PUT or DELETE.
        request.ContentLength = 0
        ' set the Accept header to the HMRC VAT Returns Service-specific media type V1
        request.Accept = "application/vnd.hmrc.1.0+json"

        'Add Fraud Headers
        FraudMsg = AddFraudHeaders(request)

        request.Proxy = Me.Proxy

        If (Put = True) Then
            request.Method = "PUT"
        Else
            request.Method = "DELETE"
        End If

        ' get the response from HMRC, and obtain the JSON feed
        Try
            Dim response As HttpWebResponse = request.GetResponse()

            SendDataNoAuth = New ResponseStat(GetResponseBody(response), response.StatusCode, "", response.StatusCode, False, FraudMsg)

        Catch wex2 As WebException

            Dim response As HttpWebResponse = wex2.Response

            If (response Is Nothing) Then
                SendDataNoAuth = New ResponseStat("", 0, wex2.Message, "", True, FraudMsg)
            Else
                SendDataNoAuth = New ResponseStat("", response.StatusCode, wex2.Message, response.StatusCode, True, FraudMsg)
            End If

        Catch ex2 As Exception
            Throw ex2
        End Try

    End Function

#Region "LOOKUPS"

    ''' <summary>
    ''' Lenient conversions from JSON values. Text that cannot be parsed gives DateTime.MinValue or
    ''' 0 rather than an error.
    ''' </summary>
    Private Function ToDate(t As JToken) As Date
        Dim D As Date
        Date.TryParse(CStr(t), D)
        Return D
    End Function

    Private Function ToInt(t As JToken) As Integer
        Dim i As Integer
        Integer.TryParse(CStr(t), i)
        Return i
    End Function

    Private Function ToDec(t As JToken) As Decimal
        Dim D As Decimal
        Decimal.TryParse(CStr(t), D)
        Return D
    End Function

#End Region

    ''' <summary>
    ''' Swaps known library error texts for user-facing ones. A generic DotNetOpenAuth messaging
    ''' failure becomes a prompt to reauthorise, and a failed request to either token endpoint
    ''' becomes a connection message. The matching ignores case, and any other message is returned
    ''' as it is.
    ''' </summary>
    Protected Function TestExcMsg(ex As Exception) As String
        TestExcMsg = ex.Message
        If StrComp(TestExcMsg, "Error occurred while sending a direct message or getting the response.", CompareMethod.Text) = 0 Then
            TestExcMsg = "Authentication Issue: Please reauthorise sender"
        ElseIf StrComp(TestExcMsg, "Web request to 'https://test-api.service.hmrc.gov.uk/oauth/token' failed.", CompareMethod.Text) = 0 Then
            TestExcMsg = "Unable to connect to the remote server"
        ElseIf StrComp(TestExcMsg, "Web request to 'https://api.service.hmrc.gov.uk/oauth/token' failed.", CompareMethod.Text) = 0 Then
            TestExcMsg = "Unable to connect to the remote server"
        End If
    End Function

    ''' <summary>
    ''' Read-only views of the last error, correlation ID and receipt values. These fields are set
    ''' elsewhere in the class.
    ''' </summary>
    Public ReadOnly Property LastErrCode As String
        Get
            Return m_LastErrCode
        End Get
    End Property

    Public ReadOnly Property LastErrDesc As String
        Get
            Return m_LastErrDesc
        End Get
    End Property

    Public ReadOnly Property CorrID As String
        Get
            Return m_CorrID
        End Get
    End Property

    Public ReadOnly Property RecID As String
        Get
            Return m_RecID
        End Get
    End Property
    Public ReadOnly Property RecTimeStamp As String
        Get
            Return m_RecTimeStamp
        End Get
    End Property

    ''' <summary>
    ''' The only property here that callers can set. It is stored in m_IsAPI.
    ''' </summary>
    Public Property IsAPI As Boolean
        Get
            Return m_IsAPI
        End Get
        Set(value As Boolean)
            m_IsAPI = value
        End Set
    End Property


End Class
