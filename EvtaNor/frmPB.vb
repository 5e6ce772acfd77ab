''' <summary>
''' Drives a progress dialog. Init sets the label and maximum and resets the value to zero. IncPB
''' steps the value by one, stopping at the maximum. SetPB caps values above the maximum. These
''' updates call Application.DoEvents so the form repaints during long work.
''' </summary>
Public Class frmPB
    Public Sub Init(msg As String, max As Integer)
        Label1.Text = msg
        ProgressBar1.Maximum = max
        ProgressBar1.Value = 0
        Application.DoEvents()
    End Sub

    Public Sub IncPB(msg As String)
        Label1.Text = msg
        If ProgressBar1.Maximum > ProgressBar1.Value Then
            ProgressBar1.Value = ProgressBar1.Value + 1
            Application.DoEvents()
        End If
    End Sub

    Public Sub SetPB(i As Integer)
        If i > ProgressBar1.Maximum Then
            ProgressBar1.Value = ProgressBar1.Maximum
        Else
            ProgressBar1.Value = i
        End If
        Application.DoEvents()
    End Sub
End Class
