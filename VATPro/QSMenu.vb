''' <summary>
''' Menu form that makes sure a working document exists and then imports data into it. The
''' constructor calls NewDoc only when mainMenu.QS_LastKey is empty, and NewDoc stores the new
''' document's key there. The import button passes that key to QSRefs.ImportData. On success it sets
''' ImportRan, clears the key so the next opening starts a new document, and closes the form.
''' </summary>
Friend Class QSMenu
    Private Const Typ As String = "QS"
    Public ImportRan As Boolean = False

    Public Sub New()
        InitializeComponent()
        lbl1.Text = ""
        If mainMenu.QS_LastKey = "" Then
            NewDoc()
        End If
    End Sub

    Private Sub NewDoc()
        If Not ValidateFolder("DOCS", "New Document") Then
            Exit Sub
        End If
        Me.Cursor = Cursors.WaitCursor
        mainMenu.QSRefs.Typ = Typ
        mainMenu.QS_LastKey = mainMenu.QSRefs.NewDoc()
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub ImportDataBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImportDataBtn.Click
        Dim cc As Cursor = Me.Cursor
        Me.Cursor = Cursors.WaitCursor

        If mainMenu.QSRefs.ImportData(pb, lbl1, mainMenu.QS_LastKey) Then
            ImportRan = True
            mainMenu.QS_LastKey = ""
            Me.Cursor = cc
            Me.Close()
        Else
            Me.Cursor = cc
        End If
    End Sub

    Private Sub QSMenu_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    End Sub

    Private Sub CloseBtn_Click(sender As Object, e As EventArgs) Handles CloseBtn.Click
        Me.Close()
    End Sub
End Class
