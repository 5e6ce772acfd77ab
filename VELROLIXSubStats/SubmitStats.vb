Imports System.Net
Imports System.Text

''' <summary>
''' Sends usage statistics: one XML document per call, posted to the address kept under
''' Servers/Stat in the Settings.xml of the application's xml folder.
''' </summary>
Public Class SubmitStats

    ''' <summary>
    ''' True when the server took the document (a 2xx answer). A missing address, a refusal or a
    ''' failed connection give False; ShowErrors also reports it, ShowSuccess reports a success.
    ''' The proxy is the one chosen in the user settings file.
    ''' </summary>
    Public Shared Function SubmitXML(ByVal XMLPath As String, ByVal XMLStr As String, ByVal ShowErrors As Boolean, ByVal ShowSuccess As Boolean, ByVal UserSettingsFile As String) As Boolean
        Try
            Dim URL As String = StatServer(XMLPath)
            If URL = "" Then Throw New Exception("No statistics server is set.")
            Dim Req As HttpWebRequest = CType(WebRequest.Create(URL), HttpWebRequest)
            Select Case VELROLIXProxySet.Settings.ProxyOption(UserSettingsFile)
                Case VELROLIXProxySet.Settings.ProxyOptions.DisableProxy
                    Req.Proxy = Nothing
                Case VELROLIXProxySet.Settings.ProxyOptions.UserWebProxy
                    Req.Proxy = New WebProxy(VELROLIXProxySet.DefaultProxys.GetProxyServerName(), CInt(Val(VELROLIXProxySet.DefaultProxys.GetProxyServerPort())))
                Case VELROLIXProxySet.Settings.ProxyOptions.UserOtherProxy
                    Req.Proxy = New WebProxy(VELROLIXProxySet.Settings.ProxyServer(UserSettingsFile), CInt(Val(VELROLIXProxySet.Settings.ProxyPort(UserSettingsFile))))
            End Select
            Req.Method = "POST"
            Req.ContentType = "text/xml; charset=utf-8"
            Dim Body As Byte() = Encoding.UTF8.GetBytes(XMLStr)
            Req.ContentLength = Body.Length
            Using S As IO.Stream = Req.GetRequestStream()
                S.Write(Body, 0, Body.Length)
            End Using
            Using Res As HttpWebResponse = CType(Req.GetResponse(), HttpWebResponse)
                If CInt(Res.StatusCode) < 200 OrElse CInt(Res.StatusCode) > 299 Then Throw New Exception("The statistics server answered " & CInt(Res.StatusCode) & ".")
            End Using
            If ShowSuccess Then MsgBox("The statistics have been sent.", MsgBoxStyle.Information, "   Statistics")
            Return True
        Catch ex As Exception
            If ShowErrors Then MsgBox(ex.Message, MsgBoxStyle.Exclamation, "   Statistics")
            Return False
        End Try
    End Function

    Private Shared Function StatServer(ByVal XMLPath As String) As String
        Dim F As String = IO.Path.Combine(XMLPath, "Settings.xml")
        If Not IO.File.Exists(F) Then Return ""
        Dim Doc As New Xml.XmlDocument
        Doc.Load(F)
        Dim Nd As Xml.XmlNode = Doc.SelectSingleNode("/*/Servers/Stat")
        If Nd Is Nothing Then Return ""
        Return Trim(Nd.InnerText)
    End Function
End Class
