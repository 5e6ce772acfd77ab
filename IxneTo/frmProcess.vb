''' <summary>
''' The small window shown while cLicence talks to the licence server: the online test (CheckTest)
''' and the expiry date (GetExpDate). A refusal is told to the user when the window has gone.
''' </summary>
Public Class frmProcess

    ''' <summary>Set by the caller: a licence the server refuses may be cleared (ResetLic).</summary>
    Public DeleteLicFile As Boolean
    ''' <summary>After a failed CheckTest: the server refused the licence and DeleteLicFile allowed clearing it.</summary>
    Public ResetLic As Boolean
    ''' <summary>After GetExpDate: the expiry date the server sent, or "".</summary>
    Public ExpDate As String = ""

    Public Function CheckTest(ByVal Lic As cLicence) As Boolean
        Dim Pin As String = "", SerNo As String = "", LicNo As String = "", FullLicNo As String = ""
        Dim ErrMsg As String = "", PCN As String = ""
        Dim ErrNo As Long = 0
        Show()
        Application.DoEvents()
        Dim Ok As Boolean = Lic.InternalCheckTest(Me, Pin, SerNo, LicNo, FullLicNo, ErrMsg, ErrNo, PCN)
        If Not Ok Then
            ResetLic = DeleteLicFile AndAlso ErrNo > 0
            Tell(ErrMsg)
        End If
        Close()
        Return Ok
    End Function

    Public Sub GetExpDate(ByVal Lic As cLicence)
        Dim ErrMsg As String = "", Dt As String = ""
        Dim ErrNo As Long = 0
        Show()
        Application.DoEvents()
        If Lic.GetExpDate(Me, ErrMsg, ErrNo, Dt) Then
            ExpDate = Dt
        Else
            ExpDate = ""
            Tell(ErrMsg)
        End If
        Close()
    End Sub

    Private Sub Tell(ByVal ErrMsg As String)
        MsgBox("The license could not be validated." & vbCrLf & ErrMsg, MsgBoxStyle.Exclamation, "   License Validation")
    End Sub

End Class
