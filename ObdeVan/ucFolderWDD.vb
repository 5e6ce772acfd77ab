' A user control that lets the user pick an Excel workbook and lists its worksheets whose names
' start with "CC" in a drop-down. Setting Folder or choosing a file in the dialog calls PopDD.
' PopDD opens the workbook in a new Excel instance, asks the host for a default sheet through
' GetDefault, and preselects that sheet. The fgLoadng flag hides selections made while the list is
' rebuilt, so WorkSheet and SetDefault report only the user's own choices.
Imports LandaVio.GlobalProcs
Imports LandaVio.Lists
Imports Microsoft.Office.Interop
Friend Class ucFolderWDD
    Inherits System.Windows.Forms.UserControl
    Public Event FolderChanged( _
            ByVal Sender As Object, _
            ByVal e As EventArgs)

    Public Event SetDefault(ByVal s As String)
    Public Event GetDefault(ByRef S As String)

    ''' <summary>
    ''' True only while PopDD rebuilds the list.
    ''' </summary>
    Dim fgLoadng As Boolean = False
    Public Property Folder() As String
        Get
            Folder = txtFolder.Text
        End Get
        Set(ByVal Value As String)
            txtFolder.Text = Value
            PopDD()
        End Set
    End Property
    Public ReadOnly Property WorkSheet() As String
        Get
            ' Returns an empty string during loading or when nothing is selected.
            If Not fgLoadng And cboWS.SelectedIndex >= 0 Then
                Dim Itm As ListFld = CType(cboWS.SelectedItem, ListFld)
                WorkSheet = Itm.Text
            Else
                WorkSheet = ""
            End If
        End Get
    End Property

    Private Sub ChangeBtn_Click(
            ByVal eventSender As Object,
            ByVal eventArgs As EventArgs) _
            Handles ChangeBtn.Click
        'Display the dialog, let them select the file
        Try
            If txtFolder.Text <> "" Then ofdDlg.FileName = txtFolder.Text
            If ofdDlg.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                txtFolder.Text = ofdDlg.FileName
                PopDD()
            End If
        Catch exp As Exception
            MsgBox(exp.Message, MsgBoxStyle.Exclamation, "Select File")
        End Try
    End Sub
    Private Sub PopDD()
        ' The flag is raised before Clear because clearing and preselecting both fire
        ' SelectedIndexChanged.
        fgLoadng = True
        cboWS.Items.Clear()
        Dim Fn As String = txtFolder.Text
        If Fn <> "" AndAlso My.Computer.FileSystem.FileExists(Fn) Then
            Dim wb As Object
            Dim oExcel As Object = Nothing
            Try
                Dim DflWS As String = ""
                ' The host fills DflWS by reference. With no handler attached it stays empty and
                ' nothing is preselected.
                RaiseEvent GetDefault(DflWS)
                If oExcel Is Nothing Then oExcel = New Excel.Application
                wb = oExcel.Workbooks.Open(Fn)

                Dim Sh
                Dim Txt As String
                For Each Sh In wb.Worksheets
                    Txt = Sh.name
                    ' InStr returning 1 means the name starts with "CC" in a case-insensitive
                    ' match, so "cc01" qualifies and "ACC" does not.
                    If InStr(Txt, "CC", CompareMethod.Text) = 1 Then
                        Dim respos As Integer = cboWS.Items.Add(New ListFld(Txt))
                        ' The default must match the sheet name exactly, including case.
                        If Txt = DflWS Then cboWS.SelectedIndex = respos
                    End If
                Next
                CloseExcel(oExcel)
            Catch ex As Exception
                ' Excel is quit on the error path too. Any sheets added before the error stay in
                ' the list.
                CloseExcel(oExcel)
            End Try
        End If
        fgLoadng = False
    End Sub
    ''' <summary>
    ''' EApp is passed ByRef so the caller's variable is also set to Nothing.
    ''' </summary>
    Private Sub CloseExcel(ByRef EApp As Object)
        If Not EApp Is Nothing Then
            EApp.Quit()
            EApp = Nothing
        End If

    End Sub

    Private Sub cboWS_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboWS.SelectedIndexChanged
        ' Only selections made outside PopDD are forwarded to the host.
        If Not fgLoadng And cboWS.SelectedIndex >= 0 Then
            Dim Itm As ListFld = CType(cboWS.SelectedItem, ListFld)
            RaiseEvent SetDefault(Itm.Text)
        End If

    End Sub
End Class
