''' <summary>
''' Lets the user import sales, purchases, VAT return or VAT registration data into documents. The
''' constructor maps the menu type to a window title and a type code, shows the processing-function
''' button only where the matching property allows it, and tightens the layout when that button is
''' hidden. Each action copies the type code into the shared Refs collection and then calls it,
''' passing the progress bar and status label so it can report progress. Refs must be assigned
''' before any button is clicked, because nothing here creates it. ImportRan is set only just before
''' a successful import closes the form, so the caller can read it afterwards.
''' </summary>
Friend Class OTSnPMenu

    ''' <summary>
    ''' Type code ("SALE", "PURC", "VAT" or "REG"), written into Refs.Typ before every Refs call.
    ''' </summary>
    Protected Typ As String
    Protected ProcTyp As SnPMenu._MenuTyp
    Public ImportRan As Boolean = False

    Public Refs As RefsCol

    Public Sub New(ByVal fTyp As SnPMenu._MenuTyp)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ProcTyp = fTyp
        lbl1.Text = ""
        ' Stays False for registration imports, so the processing-function button is never shown
        ' for them.
        Dim bProc As Boolean = False
        Select Case fTyp

            Case SnPMenu._MenuTyp.Sales
                Me.Text = "   Sales Data Import"
                Typ = "SALE"
                bProc = Properties.ProcFuncSale


            Case SnPMenu._MenuTyp.Purchases
                Me.Text = "   Purchases Data Import"
                Typ = "PURC"
                bProc = Properties.ProcFuncPurc


            Case SnPMenu._MenuTyp.Vat
                Me.Text = "   VAT Return Data Import"
                Typ = "VAT"
                bProc = Properties.ProcFuncVATRet

            Case SnPMenu._MenuTyp.Reg
                Me.Text = "   VAT Registration Data Import"
                Typ = "REG"
                bProc = False

        End Select

        procFuncBtn.Visible = bProc

        ' When the button is hidden, CloseBtn moves up into its place and everything below shifts
        ' up by the same amount.
        If Not bProc Then
            ' Space in the group box below CloseBtn; for example, a height of 120 with
            ' CloseBtn.Top at 90 gives 30, so with procFuncBtn.Top at 60 the new height becomes
            ' 90.
            Dim gHeight As Integer = GroupBox3.Height - CloseBtn.Top
            Dim gtop As Integer = GroupBox3.Top + GroupBox3.Height
            ' These offsets below the group box are measured before it shrinks, so the label,
            ' progress bar and form edge keep their spacing.
            Dim lblHt As Integer = lbl1.Top - gtop
            Dim pbHt As Integer = pb.Top - gtop
            Dim frmHt As Integer = Me.Height - gtop

            CloseBtn.Top = procFuncBtn.Top
            GroupBox3.Height = CloseBtn.Top + gHeight
            gtop = GroupBox3.Top + GroupBox3.Height
            lbl1.Top = gtop + lblHt
            pb.Top = gtop + pbHt
            Me.Height = gtop + frmHt
        End If

    End Sub

    Private Sub NewDocBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpenTmpBtn.Click
        NewDoc()
    End Sub
    Private Sub ExsDocBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExsDocBtn.Click
        ExistDoc()
    End Sub

    Private Sub ProcBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ValidateDoc()
    End Sub

    Private Sub NewDoc()

        Dim Fld As String = "DOCS"
        ' Stops before creating anything if the documents folder check fails.
        If Not RTI.ValidateFolder(Fld, "New Document") Then Exit Sub

        Cursor = Cursors.WaitCursor
        Refs.Typ = Typ
        Refs.NewDoc()
        Cursor = Cursors.Default

    End Sub

    Private Sub ExistDoc()

        Refs.Typ = Typ
        mainMenu.SnPOpnDlg.AddExtension = True
        mainMenu.SnPOpnDlg.CheckFileExists = True
        mainMenu.SnPOpnDlg.Multiselect = False
        mainMenu.SnPOpnDlg.DefaultExt = ".xls"

        If Typ = "VAT" Then
            mainMenu.SnPOpnDlg.Filter = My.Application.FilterTextXML(True)
            mainMenu.SnPOpnDlg.FilterIndex = My.Application.FilterIndexXML(True)
        Else
            mainMenu.SnPOpnDlg.Filter = My.Application.FilterTextNoXML(True)
            mainMenu.SnPOpnDlg.FilterIndex = My.Application.FilterIndexNoXML(True)
        End If

        If mainMenu.SnPOpnDlg.ShowDialog = DialogResult.OK Then
            Dim vFileName As String = mainMenu.SnPOpnDlg.FileName

            Cursor = Cursors.WaitCursor
            ' An empty path ends the dialog as a completed import without calling ImportData,
            ' because OrElse short-circuits.
            Dim FilePath As String = Refs.OpenDocNonSS(vFileName)

            If FilePath = "" OrElse Refs.ImportData(pb, lbl1, FilePath) Then
                ImportRan = True
                Me.Close()
            End If

            Cursor = Cursors.Default
        End If


    End Sub

    Private Sub ValidateDoc()
        Refs.Typ = Typ
        Refs.Validate(pb, lbl1)
    End Sub

    Private Sub CloseBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseBtn.Click
        ' Runs the import with no file path, and the form stays open unless ImportData reports
        ' success.
        If Refs.ImportData(pb, lbl1, "") Then
            ImportRan = True
            Me.Close()
        End If

    End Sub

    Private Sub OTSnPMenu_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load


    End Sub

    Private Sub procFuncBtn_Click(sender As Object, e As EventArgs) Handles procFuncBtn.Click
        AddInsLoad.ShowAddSettings()
    End Sub
End Class
