' Setup dialog where the user picks either the standard senders database or an alternative
' database file, chooses the documents folder, and opens the proxy, advanced and additional
' settings. SavePRL persists the Std/Alt choice and compares the location in effect before and
' after the change. It resets the database connection only when that location really moves.
' ValidateDBLoc gates the advanced and additional settings buttons and closing, so while Alt is
' selected the dialog stays open until txtAltLoc names an existing file.
Option Strict Off
Option Explicit On
Imports Microsoft.Win32
Imports System.IO
Imports VATPro.AddInsLoad
Imports VATPro.LiteFunctions
Imports VATPro.Properties
Friend Class frmSetup
    Inherits System.Windows.Forms.Form
    Dim AppKey As String = "VATPRO1"
    Dim NextTaxYear As String
    Public RefreshExpDate As frmAdvSett.RefreshExpiryDate
    Public AddedTest As Boolean = False
    Private ReadOnly Property Type() As String
        Get
            ' Yields "Alt" only when prAlt is checked, otherwise "Std"; SavePRL stores this value.
            Type = "Std"
            If prAlt.Checked = True Then Type = "Alt"
        End Get
    End Property
    Private Sub openDLocBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles openDLocBtn.Click
        OpenFolder(StdFlr.Text)
    End Sub
    Private Sub OpenALocBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpenALocBtn.Click
        OpenFolder(txtAltLoc.Text)
    End Sub
    Private Sub OpenFolder(ByVal F As String)
        Dim fp As Integer
        If F = "" Then Exit Sub
        ' The argument is a file path, so everything from the last backslash on is dropped:
        ' "C:\Data\VAT Pro.mdb" opens "C:\Data". A path with no backslash does nothing.
        fp = InStrRev(F, "\")
        If fp > 0 Then
            Dim Fldr As String = Mid(F, 1, fp - 1)
            If My.Computer.FileSystem.DirectoryExists(Fldr) = False Then
                MsgBox("The specified folder does not exist", MsgBoxStyle.Information, "   Open Folder")
            Else
                OpenFile(Me, Fldr)
            End If
        End If

    End Sub
    Private Sub ShowHideOPF()
        openDLocBtn.Visible = prStd.Checked
        OpenALocBtn.Visible = prAlt.Checked
    End Sub
    Private Sub prStdOrAlt_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles prStd.CheckedChanged, prAlt.CheckedChanged
        SavePRL()
        ShowHideOPF()
    End Sub
    Private Sub SavePRL()
        Dim OldDB As String = ""
        Dim AltDB As String = ""

        ' The saved type and alternative path are read before SetAltSendersLoc overwrites them, so
        ' OldDBL is the location that was in effect before this change.
        GetAltSendersLoc(OldDB, AltDB)

        Dim OldDBL As String = StdSendersFile

        If UCase(OldDB) = "ALT" Then OldDBL = AltDB

        SetAltSendersLoc(Type, txtAltLoc.Text)

        Dim NewDBL As String = StdSendersFile
        If UCase(Type) = "ALT" Then NewDBL = txtAltLoc.Text

        ' Equal locations (for example switching between Std and Alt when both resolve to the same
        ' file) or an empty new Alt path leave the connection untouched.
        If OldDBL <> NewDBL And NewDBL <> "" Then
            My.Application.ResetDatabaseCon(OldDBL)
            mainMenu.SetVRCompName()
        End If
    End Sub
    Private Sub SelectFileBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelectFileBtn.Click
        Try
            Dim OldDB As String = txtAltLoc.Text
            ' The current Alt file is used as the copy source only when Std is unchecked, the path
            ' is non-empty and the file exists; otherwise the standard senders file is the source.
            If Not (prStd.Checked = False AndAlso OldDB <> "") OrElse Not My.Computer.FileSystem.FileExists(OldDB) Then
                OldDB = StdSendersFile
            End If

            Dim NewDBFile As String = ""
            Dim LocChanged As Boolean = False
            If txtAltLoc.Text = "" Then
                SelectFile.FileName = "VAT Pro.mdb"
            Else : SelectFile.FileName = txtAltLoc.Text
            End If
            If SelectFile.ShowDialog() = Windows.Forms.DialogResult.OK Then
                NewDBFile = SelectFile.FileName
                ' Choosing a file that does not exist yet seeds it with a copy of the current
                ' database. Both branches set LocChanged, so any confirmed selection switches to
                ' Alt.
                If Not My.Computer.FileSystem.FileExists(SelectFile.FileName) AndAlso My.Computer.FileSystem.FileExists(OldDB) Then
                    My.Computer.FileSystem.CopyFile(OldDB, NewDBFile)
                    LocChanged = True
                Else
                    LocChanged = True
                End If
                If LocChanged Then
                    txtAltLoc.Text = NewDBFile
                    ' Checking prAlt fires CheckedChanged (and so SavePRL) only if it was not
                    ' already checked; the explicit SavePRL call covers the already-checked case
                    ' with the new path.
                    prAlt.Checked = True
                    SavePRL()
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Select File")
        End Try
    End Sub
    Private Sub CloseBtn_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CloseBtn.Click
        Close()
    End Sub
    Private Sub UcFolder1_FolderChanged(ByVal Sender As Object, ByVal e As System.EventArgs) Handles UcFolder1.FolderChanged
        Dim OutDir As String = UcFolder1.Folder
        ' DOCSFolder is updated before MoveVAT runs, so MoveVAT sees the new folder.
        DOCSFolder = OutDir
        MoveVAT()
    End Sub
    Private Sub frmSetup_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' The delegate is handed on to frmAdvSett when the advanced settings dialog opens.
        RefreshExpDate = AddressOf Licensing.RefreshExpDateFromServer

        UcBackupSettings1.AppDataPath = AppDataPath
        UcBackupSettings1.UserSettings = UserSettingsFile
        Dim Flder As String = DOCSFolder
        SetFlder(UcFolder1, Flder)
        StdFlr.Text = StdSendersFile
        Dim ST As String = ""
        Dim SLN As String = ""
        GetAltSendersLoc(ST, SLN)
        txtAltLoc.Text = SLN
        ' Setting the radio button can raise CheckedChanged, which runs SavePRL with the
        ' just-loaded txtAltLoc value.
        If ST = "Alt" Then
            prAlt.Checked = True
        Else
            prStd.Checked = True
        End If
    End Sub
    Private Sub SetFlder(ByRef F As ucFolder, ByVal p As String)
        Dim FldrLocation As String = ""

        ' A drive root such as "C:\" keeps its backslash. "C:\Docs\" becomes "C:\Docs".
        If Len(p) = 3 And Mid(p, 2, 2) = ":\" Then
            FldrLocation = p
        Else
            If Strings.Right(p, 1) = "\" Then
                FldrLocation = Strings.Left(p, Len(p) - 1)
            Else
                FldrLocation = p
            End If
        End If
        ' Dir with the Directory attribute returns "" when the folder is missing, so a missing
        ' folder shows as empty.
        If Dir(FldrLocation, FileAttribute.Directory) = "" Then FldrLocation = ""
        F.Folder = FldrLocation
    End Sub
    Private Sub UcBackupSettings1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UcBackupSettings1.Load

    End Sub

    Private Sub ProxySetBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ProxySetBtn.Click
        VELROLIXProxySet.Settings.Showsettings(UserSettingsFile)
    End Sub

    Private Sub AdvancedSettingBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AdvancedSettingBtn.Click
        If ValidateDBLoc() Then
            Dim frm As New frmAdvSett
            ' NextTaxYear makes a round trip through the dialog and is read back afterwards.
            ' AddedTest is only ever raised to True here, never cleared.
            frm.AppKey = AppKey
            frm.RefreshExpDate = RefreshExpDate
            frm.NextTaxYear = NextTaxYear
            frm.ShowDialog()
            NextTaxYear = frm.NextTaxYear
            If frm.AddedTest Then AddedTest = True
        End If
    End Sub
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If ValidateDBLoc() Then ShowAddSettings()
    End Sub
    Private Sub frmSetup_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        ' Cancelling the close keeps the form open until an existing Alt file is chosen or Std is
        ' selected.
        If Not ValidateDBLoc() Then e.Cancel = True
    End Sub
    Private Function ValidateDBLoc() As Boolean
        Dim VF = True
        ' Only the Alt option is checked; Std always passes.
        If prAlt.Checked AndAlso (Trim(txtAltLoc.Text) = "" OrElse Not My.Computer.FileSystem.FileExists(txtAltLoc.Text)) Then
            MsgBox("Please select a valid database file location", MsgBoxStyle.Exclamation, "   Invalid Option")
            VF = False
        End If
        ValidateDBLoc = VF
    End Function

    Private Sub txtAltLoc_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtAltLoc.TextChanged

    End Sub

    Private Sub SelectFile_FileOk(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles SelectFile.FileOk

    End Sub
End Class
