' Stands in for DotNetOpenAuth's OAuth 2 client (the library is not served here): the members
' EvtaNor's cVATSub calls, doing the real requests to the authorization server's token endpoint
' over HTTP (authorization code, refresh token), with the client's id and secret posted in the
' form. Requests go through WebRequest.DefaultWebProxy, which the caller sets. A failed token
' request raises ProtocolException with the library's own messages, which the caller matches.
Imports System.IO
Imports System.Web
Imports Newtonsoft.Json.Linq

Namespace DotNetOpenAuth.OAuth2

    ''' <summary>
    ''' The tokens granted to a client and when the access token expires.
    ''' </summary>
    Public Interface IAuthorizationState
        Property AccessToken As String
        Property RefreshToken As String
        Property AccessTokenExpirationUtc As DateTime?
        Property AccessTokenIssueDateUtc As DateTime?
        Property Callback As Uri
        ReadOnly Property Scope As HashSet(Of String)
        Sub SaveChanges()
        Sub Delete()
    End Interface

    ''' <summary>
    ''' An authorization state kept in memory only; SaveChanges and Delete have nothing to store.
    ''' </summary>
    Public Class AuthorizationState
        Implements IAuthorizationState

        Public Sub New(Optional ByVal scopes As IEnumerable(Of String) = Nothing)
            If scopes IsNot Nothing Then Scope.UnionWith(scopes)
        End Sub

        Public Property AccessToken As String Implements IAuthorizationState.AccessToken
        Public Property RefreshToken As String Implements IAuthorizationState.RefreshToken
        Public Property AccessTokenExpirationUtc As DateTime? Implements IAuthorizationState.AccessTokenExpirationUtc
        Public Property AccessTokenIssueDateUtc As DateTime? Implements IAuthorizationState.AccessTokenIssueDateUtc
        Public Property Callback As Uri Implements IAuthorizationState.Callback
        Public ReadOnly Property Scope As New HashSet(Of String) Implements IAuthorizationState.Scope

        Public Overridable Sub SaveChanges() Implements IAuthorizationState.SaveChanges
        End Sub

        Public Overridable Sub Delete() Implements IAuthorizationState.Delete
        End Sub
    End Class

    Public Class AuthorizationServerDescription
        Public Property TokenEndpoint As Uri
        Public Property AuthorizationEndpoint As Uri
    End Class

    ''' <summary>
    ''' How the client proves itself to the token endpoint: here its secret posted with its id.
    ''' </summary>
    Public Class ClientCredentialApplicator
        Friend ReadOnly Secret As String

        Private Sub New(ByVal fSecret As String)
            Secret = fSecret
        End Sub

        Public Shared Function PostParameter(ByVal secret As String) As ClientCredentialApplicator
            Return New ClientCredentialApplicator(secret)
        End Function
    End Class

    ''' <summary>
    ''' An installed program's OAuth 2 client.
    ''' </summary>
    Public Class UserAgentClient
        Protected ReadOnly m_Server As AuthorizationServerDescription
        Protected ReadOnly m_ClientID As String

        Public Sub New(ByVal authorizationServer As AuthorizationServerDescription, ByVal clientIdentifier As String, ByVal clientSecret As String)
            m_Server = authorizationServer
            m_ClientID = clientIdentifier
            ClientCredentialApplicator = ClientCredentialApplicator.PostParameter(clientSecret)
        End Sub

        Public Property ClientCredentialApplicator As ClientCredentialApplicator

        ''' <summary>
        ''' The address of the sign-in page that asks the user to grant the state's scopes.
        ''' </summary>
        Public Function RequestUserAuthorization(ByVal authorization As IAuthorizationState, Optional ByVal implicitResponseType As Boolean = False, Optional ByVal state As String = Nothing) As Uri
            Dim Q As New List(Of String) From {"response_type=" & If(implicitResponseType, "token", "code"), "client_id=" & HttpUtility.UrlEncode(m_ClientID)}
            If authorization.Callback IsNot Nothing Then Q.Add("redirect_uri=" & HttpUtility.UrlEncode(authorization.Callback.AbsoluteUri))
            If authorization.Scope.Count > 0 Then Q.Add("scope=" & HttpUtility.UrlEncode(String.Join(" ", authorization.Scope)))
            If state IsNot Nothing Then Q.Add("state=" & HttpUtility.UrlEncode(state))
            Dim B As New UriBuilder(m_Server.AuthorizationEndpoint)
            B.Query = If(B.Query.Length > 1, B.Query.Substring(1) & "&", "") & String.Join("&", Q)
            Return B.Uri
        End Function

        ''' <summary>
        ''' Exchanges the code the sign-in returned (the "code" of actualRedirectUrl's query) for
        ''' tokens. Nothing when the address carries neither a code nor an error.
        ''' </summary>
        Public Function ProcessUserAuthorization(ByVal actualRedirectUrl As Uri, Optional ByVal authorizationState As IAuthorizationState = Nothing) As IAuthorizationState
            Dim Q = HttpUtility.ParseQueryString(actualRedirectUrl.Query)
            If Q("error") IsNot Nothing Then
                If authorizationState IsNot Nothing Then authorizationState.Delete()
                Return Nothing
            End If
            If Q("code") Is Nothing Then Return Nothing
            If authorizationState Is Nothing Then authorizationState = New AuthorizationState
            RequestToken(authorizationState, "grant_type=authorization_code&code=" & HttpUtility.UrlEncode(Q("code")) &
                         If(authorizationState.Callback Is Nothing, "", "&redirect_uri=" & HttpUtility.UrlEncode(authorizationState.Callback.AbsoluteUri)))
            Return authorizationState
        End Function

        ''' <summary>
        ''' Gets a new access token with the refresh token; False when the current one still has
        ''' more than skipIfUsefulLifeExceeds to run.
        ''' </summary>
        Public Function RefreshAuthorization(ByVal authorization As IAuthorizationState, Optional ByVal skipIfUsefulLifeExceeds As TimeSpan? = Nothing) As Boolean
            If skipIfUsefulLifeExceeds.HasValue AndAlso authorization.AccessTokenExpirationUtc.HasValue AndAlso
               authorization.AccessTokenExpirationUtc.Value - DateTime.UtcNow > skipIfUsefulLifeExceeds.Value Then Return False
            RequestToken(authorization, "grant_type=refresh_token&refresh_token=" & HttpUtility.UrlEncode(authorization.RefreshToken))
            Return True
        End Function

        ''' <summary>
        ''' Posts a grant to the token endpoint and puts the answer's tokens on the state.
        ''' </summary>
        Protected Sub RequestToken(ByVal State As IAuthorizationState, ByVal Grant As String)
            Dim Body As String = Grant & "&client_id=" & HttpUtility.UrlEncode(m_ClientID) & "&client_secret=" & HttpUtility.UrlEncode(ClientCredentialApplicator.Secret)
            Dim Req As HttpWebRequest = CType(WebRequest.Create(m_Server.TokenEndpoint), HttpWebRequest)
            Req.Method = "POST"
            Req.ContentType = "application/x-www-form-urlencoded"
            Req.Accept = "application/json"
            Dim Answer As String
            Try
                Using W As New StreamWriter(Req.GetRequestStream())
                    W.Write(Body)
                End Using
                Using Resp As WebResponse = Req.GetResponse(), R As New StreamReader(Resp.GetResponseStream())
                    Answer = R.ReadToEnd()
                End Using
            Catch ex As WebException When ex.Response IsNot Nothing
                Throw New Messaging.ProtocolException("Error occurred while sending a direct message or getting the response.", ex)
            Catch ex As WebException
                Throw New Messaging.ProtocolException("Web request to '" & m_Server.TokenEndpoint.AbsoluteUri & "' failed.", ex)
            End Try
            Dim J As JObject = JObject.Parse(Answer)
            State.AccessToken = CStr(J("access_token"))
            If CStr(J("refresh_token")) <> "" Then State.RefreshToken = CStr(J("refresh_token"))
            State.AccessTokenIssueDateUtc = DateTime.UtcNow
            State.AccessTokenExpirationUtc = If(J("expires_in") Is Nothing, CType(Nothing, DateTime?), DateTime.UtcNow.AddSeconds(CDbl(J("expires_in"))))
            State.SaveChanges()
        End Sub
    End Class

End Namespace

Namespace DotNetOpenAuth.Messaging

    ''' <summary>
    ''' A protocol message could not be sent or was answered with an error.
    ''' </summary>
    Public Class ProtocolException
        Inherits Exception

        Public Sub New(ByVal message As String, ByVal inner As Exception)
            MyBase.New(message, inner)
        End Sub
    End Class

    Public Module MessagingUtilities
        ''' <summary>
        ''' The exception and each inner one, as type and message, one to a line.
        ''' </summary>
        Public Function ToStringDescriptive(ByVal exception As Exception) As String
            Dim Lines As New List(Of String)
            Do While exception IsNot Nothing
                Lines.Add(exception.GetType().FullName & ": " & exception.Message)
                exception = exception.InnerException
            Loop
            Return String.Join(Environment.NewLine, Lines)
        End Function
    End Module

End Namespace
