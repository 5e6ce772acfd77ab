Imports System.Xml

''' <summary>
''' The proxy the program's web requests go through, kept in the user settings file it is given
''' (VATPRO/Proxy/Option, Server and Port).
''' </summary>
Public Class Settings

    ''' <summary>
    ''' No proxy; the machine's own proxy (DefaultProxys); or the server and port set here. None,
    ''' Specific and User are the older names of the same three.
    ''' </summary>
    Public Enum ProxyOptions As Integer
        DisableProxy = 0
        UserWebProxy = 1
        UserOtherProxy = 2
        None = DisableProxy
        Specific = UserWebProxy
        User = UserOtherProxy
    End Enum

    Public Shared Function ProxyOption(ByVal USF As String) As ProxyOptions
        Return CType(Val(ReadSetting(USF, "Option")), ProxyOptions)
    End Function

    Public Shared Function ProxyServer(ByVal USF As String) As String
        Return ReadSetting(USF, "Server")
    End Function

    Public Shared Function ProxyPort(ByVal USF As String) As String
        Return ReadSetting(USF, "Port")
    End Function

    ''' <summary>
    ''' Lets the user choose the proxy and saves the choice in USF.
    ''' </summary>
    Public Shared Sub Showsettings(ByVal USF As String)
        Using F As New frmProxy
            F.optNone.Checked = ProxyOption(USF) = ProxyOptions.DisableProxy
            F.optWeb.Checked = ProxyOption(USF) = ProxyOptions.UserWebProxy
            F.optOther.Checked = ProxyOption(USF) = ProxyOptions.UserOtherProxy
            F.txtServer.Text = ProxyServer(USF)
            F.txtPort.Text = ProxyPort(USF)
            If F.ShowDialog() = DialogResult.OK Then
                WriteSetting(USF, "Option", CStr(CInt(If(F.optWeb.Checked, ProxyOptions.UserWebProxy, If(F.optOther.Checked, ProxyOptions.UserOtherProxy, ProxyOptions.DisableProxy)))))
                WriteSetting(USF, "Server", F.txtServer.Text)
                WriteSetting(USF, "Port", F.txtPort.Text)
            End If
        End Using
    End Sub

    ''' <summary>
    ''' A missing file or node reads as "".
    ''' </summary>
    Private Shared Function ReadSetting(ByVal USF As String, ByVal Nm As String) As String
        If Not IO.File.Exists(USF) Then Return ""
        Dim XD As New XmlDocument
        XD.Load(USF)
        Dim N As XmlNode = XD.SelectSingleNode("VATPRO/Proxy/" & Nm)
        Return If(N Is Nothing, "", N.InnerText)
    End Function

    Private Shared Sub WriteSetting(ByVal USF As String, ByVal Nm As String, ByVal V As String)
        Dim XD As New XmlDocument
        If IO.File.Exists(USF) Then XD.Load(USF) Else XD.AppendChild(XD.CreateElement("VATPRO"))
        Dim P As XmlNode = XD.DocumentElement.SelectSingleNode("Proxy")
        If P Is Nothing Then P = XD.DocumentElement.AppendChild(XD.CreateElement("Proxy"))
        Dim N As XmlNode = P.SelectSingleNode(Nm)
        If N Is Nothing Then N = P.AppendChild(XD.CreateElement(Nm))
        N.InnerText = V
        XD.Save(USF)
    End Sub
End Class

''' <summary>
''' The machine's own proxy: on this system the https_proxy (else http_proxy) setting of the
''' environment.
''' </summary>
Public Class DefaultProxys

    Private Shared Function SystemProxy() As Uri
        Dim P As String = If(Environment.GetEnvironmentVariable("https_proxy"), Environment.GetEnvironmentVariable("http_proxy"))
        Dim U As Uri = Nothing
        If P <> "" AndAlso Not Uri.TryCreate(If(P.Contains("://"), P, "http://" & P), UriKind.Absolute, U) Then U = Nothing
        Return U
    End Function

    Public Shared Function GetProxyServerName() As String
        Dim U As Uri = SystemProxy()
        Return If(U Is Nothing, "", U.Host)
    End Function

    Public Shared Function GetProxyServerPort() As String
        Dim U As Uri = SystemProxy()
        Return If(U Is Nothing, "", CStr(U.Port))
    End Function
End Class

''' <summary>
''' The proxy settings dialog.
''' </summary>
Friend Class frmProxy
    Inherits Form
    Friend optNone As New RadioButton With {.Text = "No proxy", .Location = New Point(12, 12), .AutoSize = True}
    Friend optWeb As New RadioButton With {.Text = "Use the system's proxy", .Location = New Point(12, 36), .AutoSize = True}
    Friend optOther As New RadioButton With {.Text = "Use this proxy:", .Location = New Point(12, 60), .AutoSize = True}
    Friend txtServer As New TextBox With {.Location = New Point(32, 86), .Width = 180}
    Friend txtPort As New TextBox With {.Location = New Point(220, 86), .Width = 60}

    Public Sub New()
        Text = "Proxy Settings"
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(300, 160)
        Dim OK As New Button With {.Text = "OK", .DialogResult = DialogResult.OK, .Location = New Point(124, 124)}
        Dim Cancel As New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel, .Location = New Point(208, 124)}
        Controls.AddRange({optNone, optWeb, optOther, txtServer, txtPort, OK, Cancel})
        AcceptButton = OK
        CancelButton = Cancel
    End Sub
End Class
