' Stands in for the maker's usage-statistics server (the Servers/Stat address of the program's
' Settings.xml, here /stats/), to which VELROLIXSubStats.SubmitStats.SubmitXML posts one SubStat
' document per submission. A POST is checked (a SubStat root holding the elements the program
' writes, Success and TestServer Yes or No) and kept, or refused with 400; a GET of /stats/ answers
' every document kept so far inside one SubStats element, so a test can see what arrived.
Imports System.Xml

Public Class StatsServer
    Implements IStandIn

    Private ReadOnly Required As String() = {"AppName", "AppVers", "Type", "LicNo", "SerNo", "PIN", "AppRef", "TaxOffRef", "TaxOffNumber", "RecordCount", "Success", "Time", "TestServer", "ErrMsg"}
    Private ReadOnly Kept As New List(Of String)

    Public Function TryHandle(Ctx As HttpListenerContext) As Boolean Implements IStandIn.TryHandle
        If Not Ctx.Request.Url.AbsolutePath.StartsWith("/stats/", StringComparison.OrdinalIgnoreCase) Then Return False
        If Ctx.Request.HttpMethod = "GET" Then
            Reply(Ctx, 200, "application/xml", "<SubStats>" & String.Join("", Kept) & "</SubStats>")
            Return True
        ElseIf Ctx.Request.HttpMethod <> "POST" Then
            Reply(Ctx, 405, "text/plain", "Expected a POST of a SubStat document")
            Return True
        End If
        Dim Doc As New XmlDocument
        Try
            Doc.LoadXml(ReadBody(Ctx))
        Catch ex As XmlException
            Reply(Ctx, 400, "text/plain", "The statistics are not XML: " & ex.Message)
            Return True
        End Try
        Dim Missing As String = Required.FirstOrDefault(Function(N) Doc.SelectSingleNode("SubStat/" & N) Is Nothing)
        If Missing IsNot Nothing Then
            Reply(Ctx, 400, "text/plain", "SubStat/" & Missing & " is missing")
        ElseIf Not {"Yes", "No"}.Contains(Doc.SelectSingleNode("SubStat/Success").InnerText) OrElse
               Not {"Yes", "No"}.Contains(Doc.SelectSingleNode("SubStat/TestServer").InnerText) Then
            Reply(Ctx, 400, "text/plain", "SubStat/Success and SubStat/TestServer must be Yes or No")
        Else
            Kept.Add(Doc.DocumentElement.OuterXml)
            Reply(Ctx, 200, "text/plain", "")
        End If
        Return True
    End Function
End Class
