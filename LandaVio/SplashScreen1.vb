' Advances the splash screen's progress bar, optionally updating its message, and pumps window
' messages so the screen repaints during startup work.
Option Explicit On
Option Strict On
Option Infer Off

Public NotInheritable Class SplashScreen1

    Public Sub IncPB(ByVal M As String, ByVal I As Integer)
        If M <> "" Then Label1.Text = M
        ' An increment that would pass Maximum is clamped to Maximum.
        If ProgressBar1.Value + I > ProgressBar1.Maximum Then
            ProgressBar1.Value = ProgressBar1.Maximum
            Application.DoEvents()
        Else
            ProgressBar1.Value = ProgressBar1.Value + I
            Application.DoEvents()
        End If
        ProgressBar1.Refresh()
        Application.DoEvents()
    End Sub

End Class
