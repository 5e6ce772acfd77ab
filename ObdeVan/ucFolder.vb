' Pairs a text box with a button that opens a file dialog seeded with the current text. If the
' user picks a file and confirms, the path is written back and FolderChanged is raised. Folder and
' Caption read and write the text box and the group box title.
Option Strict Off
Option Explicit On

Friend Class ucFolder
    Inherits System.Windows.Forms.UserControl


    Public Event FolderChanged(ByVal Sender As Object, ByVal e As System.EventArgs)

    Public Property Folder() As String
        Get
            Return txtFolder.Text
        End Get
        Set(ByVal Value As String)
            txtFolder.Text = Value
        End Set
    End Property

    Public Property Caption() As String
        Get
            Return GroupBox1.Text
        End Get
        Set(ByVal Value As String)
            GroupBox1.Text = Value
        End Set
    End Property

    Private Sub ChangeBtn_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ChangeBtn.Click

        Try
            ' An empty box leaves the dialog's FileName as it was.
            If txtFolder.Text <> "" Then
                ofdDlg.FileName = txtFolder.Text
            End If
            If ofdDlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
                txtFolder.Text = ofdDlg.FileName
                ' The event is raised only here, so assigning Folder in code does not raise
                ' FolderChanged.
                RaiseEvent FolderChanged(Me, System.EventArgs.Empty)
            End If
        Catch ex As Exception
            ' Any failure showing the dialog is reported in a message box instead of propagating.
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Select File")
        End Try

    End Sub


End Class
