Imports System.IO
Imports System.Net
Imports System.Xml

''' <summary>
''' The calls to the licence server. Each one posts the licence details as XML in the form the
''' licence request of the advanced settings uses (Root/App: Vers, Pin, Ref, Serial, Licence,
''' FullLicence and the Option naming the call) to the address taken from the settings file, and
''' reads the answer: Root/App/Error (with ErrNo) when the server refuses, otherwise the values it
''' sends back. The label or text box handed in shows how the call is going.
''' </summary>
Public Module WebLice

    ''' <summary>The online test: True when the server sends back the renewed full licence number.</summary>
    Public Function fOnline_Test(ByVal Lbl As Object, ByVal serNo As String, ByVal LicNo As String, ByVal FullLicNo As String,
                                 ByVal AppRef As String, ByVal Pin As String, ByVal WebAdd As String, ByRef FullLic As String,
                                 ByRef ErrMsg As String, ByRef ErrNo As Long, ByVal PayLoad As String, ByVal FullVer As String,
                                 ByRef ExpDate As String, ByVal UserSettingsFile As String) As Boolean
        ' The label is set before the blocking request and again with the result, so the user sees
        ' what is happening.
        ShowMsg(Lbl, "Contacting the license server")
        Dim Ok As Boolean = fOnline_TestNoFeedBack(serNo, LicNo, FullLicNo, AppRef, Pin, WebAdd, FullLic, ErrMsg, ErrNo,
                                                   PayLoad, FullVer, ExpDate, UserSettingsFile)
        ShowMsg(Lbl, If(Ok, "License validated", ErrMsg))
        Return Ok
    End Function

    ''' <summary>
    ''' The same online test without a label. FullLic and ExpDate are cleared first, so a failed
    ''' call never leaves earlier values in them.
    ''' </summary>
    Public Function fOnline_TestNoFeedBack(ByVal serNo As String, ByVal LicNo As String, ByVal FullLicNo As String,
                                           ByVal AppRef As String, ByVal Pin As String, ByVal WebAdd As String, ByRef FullLic As String,
                                           ByRef ErrMsg As String, ByRef ErrNo As Long, ByVal PayLoad As String, ByVal FullVer As String,
                                           ByRef ExpDate As String, ByVal UserSettingsFile As String) As Boolean
        FullLic = ""
        ExpDate = ""
        ' PayLoad travels as an extra Payload element next to the standard licence fields.
        Dim App As XmlNode = Ask(WebAdd, UserSettingsFile, "TEST", FullVer, Pin, AppRef, serNo, LicNo, FullLicNo, ErrMsg, ErrNo, "Payload", PayLoad)
        If App Is Nothing Then Return False
        FullLic = Value(App, "FullLicence")
        ExpDate = Value(App, "NewExpDate")
        ' An answer with no Error but with no FullLicence still counts as a failure, with ErrNo -1
        ' like the other local failures.
        If FullLic = "" Then
            ErrMsg = "The license server sent no license number"
            ErrNo = -1
            Return False
        End If
        Return True
    End Function

    ''' <summary>Asks the server for the licence's current expiry date.</summary>
    Public Function Online_ExpDate(ByVal Lbl As Object, ByVal serNo As String, ByVal LicNo As String, ByVal FullLicNo As String,
                                   ByVal AppRef As String, ByVal Pin As String, ByVal WebAdd As String, ByRef FullLic As String,
                                   ByRef ErrMsg As String, ByRef ErrNo As Long, ByVal FullVer As String, ByRef ExpDate As String,
                                   ByVal UserSettingsFile As String) As Boolean
        ShowMsg(Lbl, "Requesting the license expiry date")
        ExpDate = ""
        Dim App As XmlNode = Ask(WebAdd, UserSettingsFile, "EXPDATE", FullVer, Pin, AppRef, serNo, LicNo, FullLicNo, ErrMsg, ErrNo)
        Dim Ok As Boolean = App IsNot Nothing
        If Ok Then
            ExpDate = Value(App, "NewExpDate")
            ' A full licence number is taken only when the server sends one; otherwise the
            ' caller's FullLic keeps its value.
            If Value(App, "FullLicence") <> "" Then FullLic = Value(App, "FullLicence")
            ' Success needs NewExpDate to read as a date; without one, ExpDate is cleared and the
            ' call fails with ErrNo -1.
            If Not IsDate(ExpDate) Then
                ExpDate = ""
                ErrMsg = "The license server sent no expiry date"
                ErrNo = -1
                Ok = False
            End If
        End If
        ShowMsg(Lbl, If(Ok, "Expiry date received", ErrMsg))
        Return Ok
    End Function

    ''' <summary>Revokes the licence on the server, handing it the revocation code.</summary>
    Public Function Online_Revoke(ByVal MsgTxtBox As Object, ByVal SN As String, ByVal PN As String, ByVal LicNo As String,
                                  ByVal AppRef As String, ByVal RevokeCode As String, ByVal WebAdd As String,
                                  ByVal Version As String, ByVal UserSettingsFile As String) As Boolean
        ShowMsg(MsgTxtBox, "Contacting the license server")
        Dim ErrMsg As String = ""
        Dim ErrNo As Long
        ' Revoking sends an empty FullLicence and the code in a RevokeCode element; the reason for
        ' a failure only reaches the text box, because the caller gets just True or False.
        Dim App As XmlNode = Ask(WebAdd, UserSettingsFile, "REVOKE", Version, PN, AppRef, SN, LicNo, "", ErrMsg, ErrNo, "RevokeCode", RevokeCode)
        ShowMsg(MsgTxtBox, If(App Is Nothing, ErrMsg, "License revoked"))
        Return App IsNot Nothing
    End Function

    ''' <summary>
    ''' Posts one request through the proxy chosen in the user settings file; returns the answer's
    ''' Root/App, or Nothing with the reason in ErrMsg/ErrNo.
    ''' </summary>
    Private Function Ask(ByVal WebAdd As String, ByVal UserSettingsFile As String, ByVal Opt As String, ByVal Vers As String, ByVal Pin As String,
                         ByVal AppRef As String, ByVal Serial As String, ByVal LicNo As String, ByVal FullLicNo As String,
                         ByRef ErrMsg As String, ByRef ErrNo As Long,
                         Optional ByVal ExtraName As String = "", Optional ByVal Extra As String = "") As XmlNode
        ' Reset first, so a successful call returns with ErrMsg "" and ErrNo 0.
        ErrMsg = ""
        ErrNo = 0
        Try
            Dim Doc As New XmlDocument
            Dim App As XmlNode = Doc.AppendChild(Doc.CreateElement("Root")).AppendChild(Doc.CreateElement("App"))
            ' The last pair is the optional extra element; when no extra name is given its empty
            ' name makes the loop skip it, and a null value is written as empty text.
            Dim Vals(,) As String = {{"Vers", Vers}, {"Pin", Pin}, {"Ref", AppRef}, {"Serial", Serial}, {"Licence", LicNo},
                                     {"FullLicence", FullLicNo}, {"Option", Opt}, {ExtraName, Extra}}
            For i As Integer = 0 To Vals.GetUpperBound(0)
                If Vals(i, 0) <> "" Then App.AppendChild(Doc.CreateElement(Vals(i, 0))).InnerText = If(Vals(i, 1), "")
            Next

            ' Switches off the Expect: 100-continue handshake for requests in this process, so the
            ' body is sent without waiting for the server's go-ahead.
            ServicePointManager.Expect100Continue = False
            Dim Req As HttpWebRequest = CType(WebRequest.Create(WebAdd), HttpWebRequest)
            ' A stored option value that matches no case leaves the request's default proxy in
            ' place.
            Select Case VELROLIXProxySet.Settings.ProxyOption(UserSettingsFile)
                Case VELROLIXProxySet.Settings.ProxyOptions.DisableProxy
                    Req.Proxy = Nothing
                Case VELROLIXProxySet.Settings.ProxyOptions.UserWebProxy
                    ' Val turns an empty or non-numeric port into 0.
                    Req.Proxy = New WebProxy(VELROLIXProxySet.DefaultProxys.GetProxyServerName(), CInt(Val(VELROLIXProxySet.DefaultProxys.GetProxyServerPort())))
                Case VELROLIXProxySet.Settings.ProxyOptions.UserOtherProxy
                    Req.Proxy = New WebProxy(VELROLIXProxySet.Settings.ProxyServer(UserSettingsFile), CInt(Val(VELROLIXProxySet.Settings.ProxyPort(UserSettingsFile))))
            End Select
            Req.Method = "POST"
            Req.ContentType = "application/xml"
            Using W As New StreamWriter(Req.GetRequestStream())
                W.Write(Doc.OuterXml)
            End Using
            Dim Answer As New XmlDocument
            ' An HTTP error status makes GetResponse throw, and unreadable XML makes LoadXml
            ' throw; both end in the Catch with the exception's message and ErrNo -1.
            Using Resp As WebResponse = Req.GetResponse(), R As New StreamReader(Resp.GetResponseStream())
                Answer.LoadXml(R.ReadToEnd())
            End Using

            ' There are three outcomes: no Root/App gives ErrNo -1, an Error element gives the
            ' server's message, and anything else is returned as the answer.
            Dim Reply As XmlNode = Answer.SelectSingleNode("Root/App")
            If Reply Is Nothing Then
                ErrMsg = "The license server's answer could not be read"
                ErrNo = -1
            ElseIf Value(Reply, "Error") <> "" Then
                ErrMsg = Value(Reply, "Error")
                ErrNo = CLng(Val(Value(Reply, "ErrNo")))
                ' A refusal never leaves ErrNo at 0: a missing or zero ErrNo becomes 1, so callers
                ' can still see that the call failed.
                If ErrNo = 0 Then ErrNo = 1
            Else
                Return Reply
            End If
        Catch ex As Exception
            ErrMsg = ex.Message
            ErrNo = -1
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Gives the trimmed text of the named child, or "" when it is absent, so callers treat an
    ''' absent element and an empty one the same way.
    ''' </summary>
    Private Function Value(ByVal Nd As XmlNode, ByVal Nm As String) As String
        Dim N As XmlNode = Nd.SelectSingleNode(Nm)
        Return If(N Is Nothing, "", Trim(N.InnerText))
    End Function

    ''' <summary>
    ''' Lbl is late-bound, so any control with Text and Visible will do, and Nothing turns off the
    ''' feedback; DoEvents repaints the window before the blocking request.
    ''' </summary>
    Private Sub ShowMsg(ByVal Lbl As Object, ByVal Txt As String)
        If Lbl IsNot Nothing Then
            Lbl.Text = Txt
            Lbl.Visible = True
            Application.DoEvents()
        End If
    End Sub

End Module
