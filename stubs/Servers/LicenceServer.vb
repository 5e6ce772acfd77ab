' Stands in for the maker's licence server (the Servers/License, Servers/LicTest and Servers/Revoke
' addresses of the program's Settings.xml, here under /licence/). It holds no licences and refuses
' every request: the online test, the expiry date, the revocation, a new licence and the licence
' request of the advanced settings alike, in the form the callers read (Root/App/Error and ErrNo).
Imports System.Xml

Public Class LicenceServer
    Implements IStandIn

    Public Function TryHandle(Ctx As HttpListenerContext) As Boolean Implements IStandIn.TryHandle
        If Not Ctx.Request.Url.AbsolutePath.StartsWith("/licence/", StringComparison.OrdinalIgnoreCase) Then Return False
        Dim Opt As XmlNode = Nothing
        Try
            Dim Doc As New XmlDocument
            Doc.LoadXml(ReadBody(Ctx))
            Opt = Doc.SelectSingleNode("Root/App/Option")
        Catch ex As XmlException
        End Try
        If Ctx.Request.HttpMethod <> "POST" OrElse Opt Is Nothing Then
            Reply(Ctx, 400, "text/plain", "Expected a POST of Root/App with an Option")
        Else
            Reply(Ctx, 200, "application/xml", "<Root><App><Error>License request refused by the license server (" &
                  Security.SecurityElement.Escape(Opt.InnerText) & ")</Error><ErrNo>1</ErrNo></App></Root>")
        End If
        Return True
    End Function
End Class
