' Stands in for HMRC's Making Tax Digital sandbox (test-api.service.hmrc.gov.uk) and its sign-in:
' the OAuth 2 endpoints, sandbox test users, the VAT API, the agent authorisation API and the
' fraud-prevention header checks, as the program's EvtaNor.cVATSub calls them. It keeps real state
' in memory: organisations and agents made through create-test-user, codes and tokens, returns
' submitted (checked as HMRC checks them) and the obligations, liabilities, payments, penalties
' and financial details that follow from a registration and its returns, invitations and
' relationships. The sign-in page grants at once: it answers with the success page and a fresh
' code. The registered client is the program's sandbox client id and secret.
' This file: state, routing, sign-in and tokens, test users, VAT number check, fraud headers.
Imports System.Text.RegularExpressions
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Partial Public Class HmrcSandbox
    Implements IStandIn

    Private Const ClientID As String = "YOUR_SANDBOX_CLIENT_ID"
    Private Const ClientSecret As String = "YOUR_SANDBOX_CLIENT_SECRET"
    Private Const TokenLife As Integer = 14400
    Private ReadOnly Scopes As String() = {"write:vat", "read:vat", "read:sent-invitations", "write:sent-invitations", "write:cancel-invitations", "read:check-relationship"}

    Private Class Org
        Public VRN, UserID, Password, Name As String
        Public RegDate As Date
        Public Returns As New Dictionary(Of String, VatRet)
    End Class

    Private Class Agent
        Public ARN, UserID, Password, GroupID As String
    End Class

    Private Class Grant
        Public Expires As DateTime
        Public IsUser As Boolean
        Public Scope As String
    End Class

    Private ReadOnly Orgs As New Dictionary(Of String, Org)
    Private ReadOnly Agents As New Dictionary(Of String, Agent)
    Private ReadOnly Codes As New Dictionary(Of String, Grant)
    Private ReadOnly AccessTokens As New Dictionary(Of String, Grant)
    Private ReadOnly RefreshTokens As New Dictionary(Of String, Grant)
    ''' <summary>
    ''' The fraud-prevention headers of the latest request to each API, for its validation feedback.
    ''' </summary>
    Private ReadOnly LastHeaders As New Dictionary(Of String, Collections.Specialized.NameValueCollection)
    Private ReadOnly Rnd As New Random

    Public Function TryHandle(Ctx As HttpListenerContext) As Boolean Implements IStandIn.TryHandle
        Dim P As String = Ctx.Request.Url.AbsolutePath
        Dim M As String = Ctx.Request.HttpMethod
        Dim G As Match
        If P = "/oauth/authorize" AndAlso M = "GET" Then
            Authorize(Ctx)
        ElseIf P = "/oauth/token" AndAlso M = "POST" Then
            Token(Ctx)
        ElseIf P.StartsWith("/agent-authorisation-test-support/invitations/") AndAlso (M = "PUT" OrElse M = "DELETE") Then
            If Not AcceptOK(Ctx) Then Return True
            ClientResponds(Ctx, P.Substring(P.LastIndexOf("/"c) + 1), M = "PUT")
        ElseIf P.StartsWith("/create-test-user/") OrElse P.StartsWith("/test/fraud-prevention-headers/") OrElse
               P.StartsWith("/organisations/vat/check-vat-number/lookup/") Then
            If Not AcceptOK(Ctx) OrElse Not Authorised(Ctx, False) Then Return True
            If P = "/create-test-user/organisations" AndAlso M = "POST" Then
                CreateOrg(Ctx)
            ElseIf P = "/create-test-user/agents" AndAlso M = "POST" Then
                CreateAgent(Ctx)
            ElseIf P = "/test/fraud-prevention-headers/validate" AndAlso M = "GET" Then
                Json(Ctx, 200, ValidateHeaders(Ctx.Request.Headers))
            ElseIf Regex.IsMatch(P, "^/test/fraud-prevention-headers/[^/]+/validation-feedback\s*$") AndAlso M = "GET" Then
                Dim Api As String = P.Split("/"c)(3)
                If LastHeaders.ContainsKey(Api) Then
                    Json(Ctx, 200, ValidateHeaders(LastHeaders(Api)))
                Else
                    Fail(Ctx, 404, "NO_DATA_FOUND", "No requests to " & Api & " have been received")
                End If
            ElseIf M = "GET" AndAlso P.StartsWith("/organisations/vat/check-vat-number/lookup/") Then
                CheckVRN(Ctx, P.Substring("/organisations/vat/check-vat-number/lookup/".Length).Split("/"c))
            Else
                Fail(Ctx, 404, "MATCHING_RESOURCE_NOT_FOUND", "A resource with the name in the request can not be found in the API")
            End If
        ElseIf P.StartsWith("/organisations/vat/") OrElse P.StartsWith("/agents/") Then
            If Not AcceptOK(Ctx) OrElse Not Authorised(Ctx, True) Then Return True
            LastHeaders(If(P.StartsWith("/agents/"), "agent-authorisation-api", "vat-mtd")) = Ctx.Request.Headers
            G = Regex.Match(P, "^/organisations/vat/([^/]+)/(obligations|returns|liabilities|payments|penalties|financial-details)(?:/(.+))?$")
            If G.Success Then
                VatApi(Ctx, M, G.Groups(1).Value, G.Groups(2).Value, Uri.UnescapeDataString(G.Groups(3).Value.Replace("+", " ")))
                Return True
            End If
            G = Regex.Match(P, "^/agents/([^/]+)/(invitations|relationships)(?:/([^/]+))?$")
            If G.Success Then
                AgentApi(Ctx, M, G.Groups(1).Value, G.Groups(2).Value, G.Groups(3).Value)
            Else
                Fail(Ctx, 404, "MATCHING_RESOURCE_NOT_FOUND", "A resource with the name in the request can not be found in the API")
            End If
        Else
            Return False
        End If
        Return True
    End Function

#Region "Answers"

    Private Sub Json(Ctx As HttpListenerContext, Status As Integer, Body As JToken)
        Reply(Ctx, Status, "application/json", Body.ToString(Formatting.None))
    End Sub

    ''' <summary>
    ''' HMRC's error answer: {"code", "message"}, with "errors" when there are several.
    ''' </summary>
    Private Sub Fail(Ctx As HttpListenerContext, Status As Integer, Code As String, Message As String, Optional Errors As JArray = Nothing)
        Dim J As New JObject From {{"code", Code}, {"message", Message}}
        If Errors IsNot Nothing Then J("errors") = Errors
        Json(Ctx, Status, J)
    End Sub

    Private Function ReadJson(Ctx As HttpListenerContext) As JObject
        Try
            Return JsonConvert.DeserializeObject(Of JObject)(ReadBody(Ctx), New JsonSerializerSettings With {.DateParseHandling = DateParseHandling.None})
        Catch ex As JsonException
            Return Nothing
        End Try
    End Function

    Private Function NewID(Chars As String, Len As Integer) As String
        Return New String(Enumerable.Range(0, Len).Select(Function(I) Chars(Rnd.Next(Chars.Length))).ToArray)
    End Function

    Private Function IsoDate(D As Date) As String
        Return D.ToString("yyyy-MM-dd", Globalization.CultureInfo.InvariantCulture)
    End Function

    Private Function IsoStamp(D As DateTime) As String
        Return D.ToUniversalTime.ToString("yyyy-MM-dd'T'HH:mm:ss.fff'Z'", Globalization.CultureInfo.InvariantCulture)
    End Function

    Private Function AcceptOK(Ctx As HttpListenerContext) As Boolean
        If Ctx.Request.Headers("Accept") = "application/vnd.hmrc.1.0+json" Then Return True
        Fail(Ctx, 406, "ACCEPT_HEADER_INVALID", "The accept header is missing or invalid")
        Return False
    End Function

    ''' <summary>
    ''' The bearer token must be live; a user-restricted endpoint needs a user's token, an
    ''' application-restricted one takes either.
    ''' </summary>
    Private Function Authorised(Ctx As HttpListenerContext, UserOnly As Boolean) As Boolean
        Dim H As String = If(Ctx.Request.Headers("Authorization"), "")
        Dim T As Grant = Nothing
        ' Neither the grant's scope nor its user is looked at, so any live user token reaches
        ' every VRN, ARN and endpoint here, while HMRC refuses a token whose scope lacks the
        ' endpoint's or whose user has no right to that VRN or ARN.
        If H.StartsWith("Bearer ") AndAlso AccessTokens.TryGetValue(H.Substring(7), T) AndAlso T.Expires > DateTime.UtcNow AndAlso (T.IsUser OrElse Not UserOnly) Then Return True
        Fail(Ctx, 401, "INVALID_CREDENTIALS", "Invalid Authentication information provided")
        Return False
    End Function

#End Region

#Region "Sign-in and tokens"

    ''' <summary>
    ''' The sign-in: the request is checked as HMRC checks it, and the user is taken to grant at
    ''' once, so the answer is the success page whose title carries a fresh code.
    ''' </summary>
    Private Sub Authorize(Ctx As HttpListenerContext)
        Dim Q = Ctx.Request.QueryString
        Dim Err As String = ""
        If Q("client_id") <> ClientID Then
            Err = "invalid_client"
        ElseIf Q("response_type") <> "code" OrElse If(Q("redirect_uri"), "") = "" Then
            ' Any non-empty redirect_uri passes here, while HMRC accepts only a URI registered for
            ' the application.
            Err = "invalid_request"
        ElseIf If(Q("scope"), "").Split(" "c).Any(Function(S) Not Scopes.Contains(S)) Then
            Err = "invalid_scope"
        End If
        If Err <> "" Then
            Reply(Ctx, 400, "text/html", "<html><head><title>Denied error=" & Err & "</title></head><body><p>The sign-in request is not valid (" & Err & ").</p></body></html>")
            Return
        End If
        Dim Code As String = NewID("0123456789abcdef", 32)
        Codes(Code) = New Grant With {.Expires = DateTime.UtcNow.AddMinutes(10), .IsUser = True, .Scope = Q("scope")}
        Reply(Ctx, 200, "text/html", "<html><head><title>Success Code=" & Code & "</title></head><body><p>Authority granted. Return to the application.</p></body></html>")
    End Sub

    ''' <summary>
    ''' The token endpoint: authorization_code, refresh_token (the old one is spent) and
    ''' client_credentials, for the registered client.
    ''' </summary>
    Private Sub Token(Ctx As HttpListenerContext)
        Dim F = Web.HttpUtility.ParseQueryString(ReadBody(Ctx))
        If F("client_id") <> ClientID OrElse F("client_secret") <> ClientSecret Then
            Json(Ctx, 401, New JObject From {{"error", "invalid_client"}, {"error_description", "invalid client id or secret"}})
            Return
        End If
        Dim G As Grant = Nothing
        Select Case F("grant_type")
            Case "authorization_code"
                If Not Codes.TryGetValue(If(F("code"), ""), G) OrElse G.Expires < DateTime.UtcNow Then G = Nothing
                Codes.Remove(If(F("code"), ""))
            Case "refresh_token"
                If Not RefreshTokens.TryGetValue(If(F("refresh_token"), ""), G) Then G = Nothing
                RefreshTokens.Remove(If(F("refresh_token"), ""))
            Case "client_credentials"
                Dim AppToken As String = NewID("0123456789abcdef", 32)
                AccessTokens(AppToken) = New Grant With {.Expires = DateTime.UtcNow.AddSeconds(TokenLife), .IsUser = False, .Scope = ""}
                Json(Ctx, 200, New JObject From {{"access_token", AppToken}, {"token_type", "bearer"}, {"expires_in", TokenLife}, {"scope", ""}})
                Return
            Case Else
                Json(Ctx, 400, New JObject From {{"error", "unsupported_grant_type"}, {"error_description", "unsupported grant type"}})
                Return
        End Select
        If G Is Nothing Then
            Json(Ctx, 400, New JObject From {{"error", "invalid_grant"}, {"error_description", If(F("grant_type") = "refresh_token", "refresh_token is invalid", "code is invalid")}})
            Return
        End If
        Dim Access As String = NewID("0123456789abcdef", 32)
        Dim Refresh As String = NewID("0123456789abcdef", 32)
        AccessTokens(Access) = New Grant With {.Expires = DateTime.UtcNow.AddSeconds(TokenLife), .IsUser = True, .Scope = G.Scope}
        ' The refresh grant gets no Expires, and the refresh_token case checks none, so a refresh
        ' token here lasts until it is spent, unlike HMRC's, which expire.
        RefreshTokens(Refresh) = New Grant With {.IsUser = True, .Scope = G.Scope}
        Json(Ctx, 200, New JObject From {{"access_token", Access}, {"refresh_token", Refresh}, {"token_type", "bearer"}, {"expires_in", TokenLife}, {"scope", G.Scope}})
    End Sub

#End Region

#Region "Test users"

    ''' <summary>
    ''' A new VAT-registered organisation, registered a year ago to the day, with a VRN that
    ''' passes HMRC's check digits.
    ''' </summary>
    Private Sub CreateOrg(Ctx As HttpListenerContext)
        Dim B As JObject = ReadJson(Ctx)
        If B Is Nothing OrElse Not B("serviceNames")?.Any(Function(S) CStr(S) = "mtd-vat") Then
            Fail(Ctx, 400, "INVALID_SERVICE_NAME", "Service names must include mtd-vat")
            Return
        End If
        Dim D As String = NewID("0123456789", 7)
        Dim Sum As Integer = Enumerable.Range(0, 7).Sum(Function(I) (8 - I) * (AscW(D(I)) - 48))
        Dim O As New Org With {.VRN = D & ((97 - Sum Mod 97) Mod 97).ToString("00"), .UserID = NewID("0123456789", 12), .Password = NewID("abcdefghijkmnpqrstuvwxyz", 12),
            .RegDate = Today.AddYears(-1)}
        O.Name = "Company " & O.UserID.Substring(8)
        Orgs(O.VRN) = O
        Json(Ctx, 201, New JObject From {{"userId", O.UserID}, {"password", O.Password}, {"userFullName", "Test User " & O.UserID.Substring(8)},
            {"emailAddress", "user" & O.UserID & "@example.com"}, {"organisationDetails", New JObject From {{"name", O.Name},
            {"address", New JObject From {{"line1", "1 High Street"}, {"line2", "Leeds"}, {"postcode", "LS1 1AA"}}}}},
            {"vrn", O.VRN}, {"vatRegistrationDate", IsoDate(O.RegDate)}})
    End Sub

    Private Sub CreateAgent(Ctx As HttpListenerContext)
        Dim B As JObject = ReadJson(Ctx)
        If B Is Nothing OrElse Not B("serviceNames")?.Any(Function(S) CStr(S) = "agent-services") Then
            Fail(Ctx, 400, "INVALID_SERVICE_NAME", "Service names must include agent-services")
            Return
        End If
        Dim A As New Agent With {.ARN = NewID("ABCDEFGHIJKLMNOPQRSTUVWXYZ", 1) & "ARN" & NewID("0123456789", 7), .UserID = NewID("0123456789", 12),
            .Password = NewID("abcdefghijkmnpqrstuvwxyz", 12), .GroupID = NewID("0123456789ABCDEF", 8) & "-" & NewID("0123456789ABCDEF", 4)}
        Agents(A.ARN) = A
        Json(Ctx, 201, New JObject From {{"userId", A.UserID}, {"password", A.Password}, {"userFullName", "Agent " & A.UserID.Substring(8)},
            {"emailAddress", "agent" & A.UserID & "@example.com"}, {"agentServicesAccountNumber", A.ARN}, {"groupIdentifier", A.GroupID}})
    End Sub

#End Region

#Region "VAT number check"

    Private Sub CheckVRN(Ctx As HttpListenerContext, VRNs As String())
        For I As Integer = 0 To VRNs.Length - 1
            If Not Regex.IsMatch(VRNs(I), "^(\d{9}|\d{12})$") Then
                Fail(Ctx, 400, "INVALID_REQUEST", "Invalid " & If(I = 0, "targetVrn", "requesterVrn") & " - Vrn parameters should be 9 or 12 digits")
                Return
            End If
        Next
        Dim O As Org = Nothing
        If Not Orgs.TryGetValue(VRNs(0), O) Then
            Fail(Ctx, 404, "NOT_FOUND", "targetVrn does not match a registered company")
            Return
        End If
        If VRNs.Length > 1 AndAlso Not Orgs.ContainsKey(VRNs(1)) Then
            Fail(Ctx, 403, "INVALID_REQUEST", "requesterVrn does not match a registered company")
            Return
        End If
        Dim J As New JObject From {{"target", New JObject From {{"name", O.Name}, {"vatNumber", O.VRN},
            {"address", New JObject From {{"line1", "1 High Street"}, {"line2", "Leeds"}, {"postcode", "LS1 1AA"}, {"countryCode", "GB"}}}}},
            {"processingDate", IsoStamp(DateTime.UtcNow)}}
        If VRNs.Length > 1 Then
            J("requester") = VRNs(1)
            J("consultationNumber") = NewID("ABCDEFGHJKLMNPQRSTUVWXYZ", 3) & "-" & NewID("ABCDEFGHJKLMNPQRSTUVWXYZ", 3) & "-" & NewID("ABCDEFGHJKLMNPQRSTUVWXYZ", 3)
        End If
        Json(Ctx, 200, J)
    End Sub

#End Region

#Region "Fraud-prevention headers"

    ''' <summary>
    ''' Each header a desktop program connecting directly must send, with the form of its value.
    ''' An empty value where one may be empty is a warning; a missing or ill-formed one an error.
    ''' </summary>
    Private ReadOnly HeaderRules As (Name As String, Pattern As String, MayBeEmpty As Boolean)() = {
        ("Gov-Client-Connection-Method", "^DESKTOP_APP_DIRECT$", False),
        ("Gov-Client-Device-ID", "^[0-9A-Fa-f]{8}-[0-9A-Fa-f]{4}-[0-9A-Fa-f]{4}-[0-9A-Fa-f]{4}-[0-9A-Fa-f]{12}$", False),
        ("Gov-Client-User-IDs", "^[^=&]+=[^=&]+(&[^=&]+=[^=&]+)*$", False),
        ("Gov-Client-Timezone", "^UTC[+-]\d{2}:\d{2}$", False),
        ("Gov-Client-Local-IPs", "^[0-9A-Fa-f.%]+(,[0-9A-Fa-f.%]+)*$", True),
        ("Gov-Client-Local-IPs-Timestamp", "^\d{4}-\d{2}-\d{2}T\d{2}:\d{2}:\d{2}\.\d{3}Z$", False),
        ("Gov-Client-Screens", "^width=\d+&height=\d+&colour-depth=\d+&scaling-factor=[\d.]+(,width=\d+&height=\d+&colour-depth=\d+&scaling-factor=[\d.]+)*$", False),
        ("Gov-Client-Window-Size", "^width=\d+&height=\d+$", False),
        ("Gov-Client-User-Agent", "^os-family=[^&]*&os-version=[^&]*&device-manufacturer=[^&]*&device-model=[^&]*$", False),
        ("Gov-Client-Multi-Factor", "^type=[A-Z_]+&timestamp=[^&]+&unique-reference=[^&]+(,type=[A-Z_]+&timestamp=[^&]+&unique-reference=[^&]+)*$", True),
        ("Gov-Vendor-Version", "^[^=&]+=[^=&]+(&[^=&]+=[^=&]+)*$", False),
        ("Gov-Vendor-License-IDs", "^[^=&]+=[^=&]+(&[^=&]+=[^=&]+)*$", False),
        ("Gov-Client-MAC-Addresses", "^([0-9A-Fa-f]{2}%3A){5}[0-9A-Fa-f]{2}(,([0-9A-Fa-f]{2}%3A){5}[0-9A-Fa-f]{2})*$", True),
        ("Gov-Vendor-Product-Name", "^[A-Za-z0-9%._~-]+$", False)}

    Private Function ValidateHeaders(H As Collections.Specialized.NameValueCollection) As JObject
        Dim Errors As New JArray
        Dim Warnings As New JArray
        For Each R In HeaderRules
            Dim V As String = H(R.Name)
            If V Is Nothing Then
                Errors.Add(New JObject From {{"code", "MISSING_HEADER"}, {"message", "Header required"}, {"headers", New JArray(R.Name)}})
            ElseIf V = "" Then
                If R.MayBeEmpty Then
                    Warnings.Add(New JObject From {{"code", "EMPTY_HEADER"}, {"message", "Value is empty"}, {"headers", New JArray(R.Name)}})
                Else
                    Errors.Add(New JObject From {{"code", "EMPTY_HEADER"}, {"message", "Value must not be empty"}, {"headers", New JArray(R.Name)}})
                End If
            ElseIf Not Regex.IsMatch(V, R.Pattern) Then
                Errors.Add(New JObject From {{"code", "INVALID_HEADER"}, {"message", "Value is not in the expected format"}, {"headers", New JArray(R.Name)}})
            End If
        Next
        Dim Code As String = If(Errors.Count > 0, "INVALID_HEADERS", If(Warnings.Count > 0, "POTENTIALLY_INVALID_HEADERS", "VALID_HEADERS"))
        Dim Msg As String = If(Errors.Count > 0, "At least 1 header is invalid", If(Warnings.Count > 0, "At least 1 header is potentially invalid", "All headers appear to be valid"))
        Dim J As New JObject From {{"specVersion", "3.1"}, {"code", Code}, {"message", Msg}}
        If Errors.Count > 0 Then J("errors") = Errors
        If Warnings.Count > 0 Then J("warnings") = Warnings
        Return J
    End Function

#End Region

End Class
