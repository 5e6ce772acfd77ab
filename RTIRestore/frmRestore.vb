''' <summary>
''' Lists the backups found, newest first, for the user to pick the one to restore.
''' </summary>
Public Class frmRestore
    Inherits Form

    ''' <summary>
    ''' Friend so that cRestore can fill this list with backup names and read its SelectedItem once
    ''' the dialog closes.
    ''' </summary>
    Friend lstBackups As ListBox
    Friend btnOK As Button
    Friend btnCancel As Button

    Public Sub New()
        lstBackups = New ListBox
        btnOK = New Button
        btnCancel = New Button
        SuspendLayout()
        lstBackups.Location = New Point(12, 12)
        lstBackups.Size = New Size(300, 160)
        btnOK.Location = New Point(156, 180)
        btnOK.Text = "Restore"
        ' Clicking sets the form's DialogResult to OK and closes it, and Restore copies nothing
        ' unless it gets that result.
        btnOK.DialogResult = DialogResult.OK
        btnCancel.Location = New Point(237, 180)
        btnCancel.Text = "Cancel"
        btnCancel.DialogResult = DialogResult.Cancel
        ClientSize = New Size(324, 214)
        Controls.AddRange(New Control() {lstBackups, btnOK, btnCancel})
        ' Enter acts as Restore and Escape as Cancel.
        AcceptButton = btnOK
        CancelButton = btnCancel
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        ShowInTaskbar = False
        StartPosition = FormStartPosition.CenterScreen
        Text = "   Restore from Backup"
        ResumeLayout(False)
    End Sub

End Class
