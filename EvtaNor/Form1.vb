''' <summary>
''' Captures a token from a hosted web browser. Each time a page finishes loading, its title is
''' checked. A title starting with "Success Code=" in any letter case has the text after that
''' 13-character prefix stored in AuthToken, and the page address stored in URL. Any other title
''' leaves both fields unchanged.
''' </summary>
Public Class Form1
    Public AuthToken As String
    Public URL As String

    Private Sub WebBrowser1_DocumentCompleted(sender As Object, e As WebBrowserDocumentCompletedEventArgs) Handles WebBrowser1.DocumentCompleted
        Dim A = WebBrowser1.DocumentTitle
        Call StripOutToken(A, WebBrowser1.Url.ToString)
    End Sub

    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
    End Sub

    Private Sub Close_Click(sender As Object, e As EventArgs)
        Close()
    End Sub

    Private Sub StripOutToken(S As String, fURL As String)
        If S <> "" Then
            If S.StartsWith("Success Code=", StringComparison.OrdinalIgnoreCase) Then
                AuthToken = Mid(S, 14)
                URL = fURL
            End If
        End If
    End Sub
End Class
