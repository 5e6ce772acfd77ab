''' <summary>
''' An About dialog. On load it turns the whole text of LinkLabel1 into a single mailto link, shows
''' the licence number when one is set, and builds a four-part version string from the assembly
''' version, prefixed "Evaluation" when RTI.TestMode is on. Clicking the link starts the mailto
''' address. Clicking Label5 calls Licensing.DelLic. Double-clicking Picture2 calls
''' Licensing.KillLic only on an unlicensed copy.
''' </summary>
Friend Class aboutVELROLIX
      
    Public Sub New()
        InitializeComponent()
    End Sub
    Private Sub CloseBtn_Click()
        mnuClose_Click(mnuClose, New System.EventArgs())
    End Sub
    
    Private Sub aboutVELROLIX_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim l As New LinkLabel.Link
        l.Description = "support@vendor.example"
        l.Start = 0
        l.Name = "enquiries"
        l.LinkData = "mailto:support@vendor.example"
        l.Enabled = True
        ' Clearing first leaves only this link, so it is the one whose LinkData is read when the
        ' label is clicked.
        Me.LinkLabel1.Links.Clear()
        Me.LinkLabel1.Links.Add(l)
        ' Start 0 and the full text length make the whole label text clickable.
        l.Length = Me.LinkLabel1.Text.Length

        ' With no licence number, the label keeps its designer text.
        If Licensing.LicNo > "" Then licensedToLbl.Text = Licensing.LicNo
        If RTI.TestMode = False Then
            Me.Label1.Text = "Version " & My.Application.Info.Version.Major & "." _
                   & My.Application.Info.Version.Minor & "." _
                   & My.Application.Info.Version.Build & "." _
                   & My.Application.Info.Version.Revision
        Else
            Me.Label1.Text = "Evaluation Version " & My.Application.Info.Version.Major & "." _
                   & My.Application.Info.Version.Minor & "." _
                   & My.Application.Info.Version.Build & "." _
                   & My.Application.Info.Version.Revision
        End If
    End Sub
    Private Sub Label5_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Label5.Click

        Licensing.DelLic()
    End Sub
    
    Public Sub mnuClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuClose.Click

        Me.Close()
    End Sub
    Private Sub Picture2_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Picture2.DoubleClick
        ' A licensed copy leaves this handler at once.
        If Licensing.ProgramLicensed = True Then Exit Sub
        Licensing.KillLic()
    End Sub
    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        ' LinkData holds the mailto URI set on load, which Process.Start passes to the shell's
        ' default handler.
        Dim url As String = CStr(e.Link.LinkData)
        Process.Start(url)
    End Sub
End Class
