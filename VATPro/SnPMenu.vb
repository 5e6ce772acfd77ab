''' <summary>
''' A dialog that imports sales, purchase, VAT return or VAT registration data through the shared
''' Refs object, copying its type code into Refs.Typ before each call. The constructor picks the
''' caption, type code and whether the process-function button shows, and closes up the layout when
''' that button is hidden. Opening an existing file passes it to Refs.OpenDocNonSS and then to
''' Refs.ImportData with the progress bar and label, and a successful import sets ImportRan and
''' closes the form. When built hidden, Load goes straight to the file dialog, so Refs must be
''' assigned before the form loads.
''' </summary>
Friend Class SnPMenu
    Public Enum _MenuTyp
        Sales = 1
        Purchases = 2
        Vat = 3
        Reg = 4
    End Enum

    ''' <summary>
    ''' Type code given to Refs ("SALE", "PURC", "VAT" or "REG"); only "VAT" makes the open dialog
    ''' offer XML filters.
    ''' </summary>
    Protected Typ As String
    Protected ProcTyp As _MenuTyp
    ''' <summary>
    ''' Becomes True only just before the form closes after an import, so a caller can read it once
    ''' the dialog has gone.
    ''' </summary>
    Public ImportRan As Boolean = False
    ''' <summary>
    ''' When True, the form starts invisible and opens the file dialog at once from Load.
    ''' </summary>
    Protected Hidden1st As Boolean

    Public Refs As RefsCol

    Public Sub New(ByVal fTyp As _MenuTyp, ByVal fHidden As Boolean)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ProcTyp = fTyp
        lbl1.Text = ""
        Hidden1st = fHidden

        Dim Show As Boolean = False

        ' Add any initialization after the InitializeComponent() call.
        Select Case fTyp
            Case _MenuTyp.Sales
                Me.Text = "   Sales Data Import"
                Typ = "SALE"
                Show = Properties.ProcFuncSale
            Case _MenuTyp.Purchases
                Me.Text = "   Purchases Data Import"
                Typ = "PURC"
                Show = Properties.ProcFuncPurc
            Case _MenuTyp.Vat
                Me.Text = "   VAT Return Data Import"
                Typ = "VAT"
                Show = Properties.ProcFuncVATRet
            Case _MenuTyp.Reg
                Me.Text = "   VAT Registration Data Import"
                Typ = "REG"
                ' Registration imports never show the process-function button.
                Show = False
        End Select
        procFuncBtn.Visible = Show

        ' Gaps below the group box are measured before anything moves, then the Close button takes
        ' the hidden button's place and everything below rises by the same amount. For example, if
        ' procFuncBtn.Top is 20, CloseBtn.Top is 50 and the group is 80 high, the group becomes 50
        ' high and the label, bar and form all move up 30.
        If Not Show Then
            Dim GBotToCBot As Integer = GroupBox3.Height - CloseBtn.Top
            Dim GBotTop As Integer = GroupBox3.Top + GroupBox3.Height
            Dim LbTToGBot As Integer = lbl1.Top - GBotTop
            Dim PBTToGBot As Integer = pb.Top - GBotTop
            Dim FBotToGBot As Integer = Me.Height - GBotTop
            CloseBtn.Top = procFuncBtn.Top
            GroupBox3.Height = CloseBtn.Top + GBotToCBot
            GBotTop = GroupBox3.Top + GroupBox3.Height
            lbl1.Top = GBotTop + LbTToGBot
            pb.Top = GBotTop + PBTToGBot
            Me.Height = GBotTop + FBotToGBot
        End If
    End Sub

    Private Sub NewDocBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        NewDoc()
    End Sub

    Private Sub ExsDocBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExsDocBtn.Click
        ExistDoc()
    End Sub

    Private Sub ProcBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ValidateDoc()
    End Sub

    Private Sub NewDoc()
        Dim tFdr As String = "DOCS"
        ' Stops before touching Refs if the folder check fails.
        If Not RTI.ValidateFolder(tFdr, "New Document") Then Exit Sub
        Me.Cursor = Cursors.WaitCursor
        Refs.Typ = Typ
        Refs.NewDoc()
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub ExistDoc()
        Refs.Typ = Typ
        With My.Forms.mainMenu.SnPOpnDlg
            .AddExtension = True
            .CheckFileExists = True
            .Multiselect = False
            .DefaultExt = ".xls"
            If Typ = "VAT" Then
                .Filter = My.Application.FilterTextXML(True)
                .FilterIndex = My.Application.FilterIndexXML(True)
            Else
                .Filter = My.Application.FilterTextNoXML(True)
                .FilterIndex = My.Application.FilterIndexNoXML(True)
            End If
        End With
        If My.Forms.mainMenu.SnPOpnDlg.ShowDialog = Windows.Forms.DialogResult.OK Then
            Dim FileName As String = My.Forms.mainMenu.SnPOpnDlg.FileName
            Me.Cursor = Cursors.WaitCursor
            Dim UsrFile As String = Refs.OpenDocNonSS(FileName)
            ' Offsets are taken before the layout changes so the group box can be put back if the
            ' import fails.
            Dim GBotTop As Integer = GroupBox3.Top + GroupBox3.Height
            Dim LbTToGBot As Integer = lbl1.Top - GBotTop
            Dim FBotToPBBot As Integer = Me.Height - (pb.Top + pb.Height)
            Dim PBTToLbT As Integer = pb.Top - lbl1.Top
            ' While a hidden-start import runs, only the label and progress bar are shown, pulled
            ' up to where the group box began.
            If Hidden1st Then
                GroupBox3.Visible = False
                lbl1.Top = GroupBox3.Top
                pb.Top = lbl1.Top + PBTToLbT
                Me.Height = pb.Top + pb.Height + FBotToPBBot
                Me.Visible = True
            End If
            ' OrElse means an empty name from OpenDocNonSS counts as finished without calling
            ' ImportData.
            If UsrFile = "" OrElse Refs.ImportData(pb, lbl1, UsrFile) Then
                ImportRan = True
                Me.Close()
            Else
                ' On failure the group box comes back so the user can pick another action.
                If Hidden1st Then
                    GroupBox3.Visible = True
                    lbl1.Top = GBotTop + LbTToGBot
                    pb.Top = lbl1.Top + PBTToLbT
                    Me.Height = pb.Top + pb.Height + FBotToPBBot
                    Me.Visible = True
                End If
            End If
            Me.Cursor = Cursors.Default
        End If
    End Sub


    Private Sub ValidateDoc()
        Refs.Typ = Typ
        Refs.Validate(pb, lbl1)
    End Sub

    Private Sub CloseBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseBtn.Click
        ' ImportData runs with no file name, and the form stays open if it returns False.
        If Refs.ImportData(pb, lbl1, "") Then
            ImportRan = True
            Me.Close()
        End If
    End Sub

    Private Sub SnPMenu_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Hidden1st Then
            Me.Visible = False
            ExistDoc()
        End If
    End Sub


    Private Sub procFuncBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles procFuncBtn.Click
        AddInsLoad.ShowAddSettings()
    End Sub
End Class
