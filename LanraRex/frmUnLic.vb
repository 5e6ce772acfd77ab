' Shows the current license's PIN, license and serial numbers and lets the user revoke that
' license offline or online. The offline path asks CL for a revocation code, deletes the license
' file and enables saving the code to a .rev file. The online path gives CL the status label and
' license number, and deletes the license file only when CL reports success. Both paths set the
' Revoked flag.
Option Strict Off
Option Explicit On

Imports VELROLIXLicense.net

Friend Class frmUnLic
    Inherits System.Windows.Forms.Form


    Private Sub CloseBtn_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CloseBtn.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Copies values held outside the form into the text boxes so the user sees which license will
    ''' be revoked.
    ''' </summary>
    Private Sub frmUnLic_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        txtPinNo.Text = PinNo
        txtLicNo.Text = LicNo
        txtSerNo.Text = SerNo

    End Sub

    Private Sub GenBtn_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GenBtn.Click

        Dim Msge As String
        Msge = "Are you sure that you wish to revoke this license?"

        ' DefaultButton2 makes No the default, so pressing Enter cancels, and any answer but Yes
        ' leaves the license untouched.
        If MsgBox(Msge, MsgBoxStyle.Information + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2,
                  "   Revoke License") <> MsgBoxResult.Yes Then
            Exit Sub
        End If

        ' The code is built from SerNo and PinNo before the license file is deleted.
        txtRvk.Text = CL.GenerateRevokeCode(SerNo, PinNo)

        'Kill the license file
        CL.KillLicenceFile()

        SaveRevFileBtn.Enabled = True
        Revoked = True

    End Sub

    Private Sub OnlineBtn_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OnlineBtn.Click

        Dim Msge As String
        Msge = "Are you sure that you wish to revoke this license?"

        If MsgBox(Msge, MsgBoxStyle.Information + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2,
                  "   Revoke License") <> MsgBoxResult.Yes Then
            Exit Sub
        End If

        ' CL receives Label6 and the license number before the online call.
        CL.MsgTxtBox = Label6
        CL.LicenseNumber = LicNo

        If CL.OnlineRevoke(SerNo, PinNo) = True Then

            Revoked = True
            ' Close does not end this handler, so the license file is still deleted after the form
            ' closes; on failure nothing changes.
            Me.Close()

            'Kill the license file
            CL.KillLicenceFile()

        End If

    End Sub

    Private Sub SaveRevFileBtn_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _
        SaveRevFileBtn.Click

        ' Any error jumps to CancelError, where error 32755 exits silently and every other error
        ' is shown to the user.
        On Error GoTo CancelError

        CDGSave.Filter = "Revocation Code File (*.REV) | *.rev"
        CDGSave.FileName = ""
        CDGSave.InitialDirectory = "c:\"
        CDGSave.DefaultExt = ".rev"

        If CDGSave.ShowDialog() = Windows.Forms.DialogResult.OK Then
            WriteRevFile(CDGSave.FileName, txtRvk.Text)
        End If

        Exit Sub

CancelError:

        Select Case Err.Number

            Case 32755
                Exit Sub
            Case Else
                MsgBox(Err.Description, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "  Error Occured")
        End Select

    End Sub

    Private Sub WriteRevFile(ByRef fn As String, ByRef Rvk As String)

        'Write the Revocation code to file
        Dim FileNumber As Short
        Dim Rep As Boolean
        Rep = True

        ' Dir returns an empty string when no file matches, so Rep stays True and the file is
        ' written without asking.
        If Dir(fn) <> "" Then
            Rep = MsgBox("File already exists.  " &
                "Do you want to " &
                "overwrite the existing file?", MsgBoxStyle.Exclamation + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, _
                         "  File Exists") = MsgBoxResult.Yes
        End If

        If Rep = True Then

            FileNumber = FreeFile
            ' Output mode creates the file or truncates an existing one, and PrintLine writes the
            ' code followed by a line break.
            FileOpen(FileNumber, fn, OpenMode.Output, OpenAccess.Default, OpenShare.Default)

            PrintLine(FileNumber, Rvk)

            FileClose(FileNumber)

        End If

    End Sub

End Class
