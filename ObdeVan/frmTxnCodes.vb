' Lists sales and purchase transaction codes in two list views and lets the user edit one field,
' the alternative reference, of a selected code. Load fills each list through DataCon with a type
' letter, "S" or "P", and disables the edit box and update button until a row is picked. Picking a
' row reloads the full record by its ID, keeps it in a field and enables editing. The update
' button or Return copies the text onto that record, saves it, and refreshes the row. Each list
' can also be exported or printed from a template. DataCon must be set before the form loads,
' since Load uses it at once.
Imports LandaVio
Imports HSDRTIPrinting

Public Class frmTxnCodes

    ''' <summary>
    ''' Stays Nothing until a sales row is first picked, which the update handler checks. It keeps
    ''' the last record even after the selection is cleared.
    ''' </summary>
    Private CurrTxnCode As TxnCode = Nothing
    Private CurrTxnCodePur As TxnCode = Nothing
    Public DataCon As DataConnection


    Private Sub frmTxnCodes_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        setColWid()
        ' The letter picks which kind of code is listed: "S" for sales here, "P" for purchases
        ' below.
        DataCon.ListTxnCodes(lvTxnCodes, "S")
        Misc.EnabTB(tcAltRef, False)
        tcAltRef.Text = ""
        UpdBtn.Enabled = False
        DataCon.ListTxnCodes(lvTxnCodesPur, "P")
        Misc.EnabTB(tcAltRefPur, False)
        tcAltRefPur.Text = ""
        UpdPurBtn.Enabled = False

    End Sub

    Private Sub lvTxnCodes_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvTxnCodes.SelectedIndexChanged
        showProfileS()
    End Sub

    Private Sub lvTxnCodesPur_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvTxnCodesPur.SelectedIndexChanged
        showProfileP()

    End Sub
    Private Sub showProfileS()
        ' SelectedIndexChanged also fires when a row is deselected. Then nothing changes: the box
        ' keeps its text and stays enabled, and CurrTxnCode keeps the previous record.
        If lvTxnCodes.SelectedItems.Count > 0 Then
            ' The row's Tag carries the code's ID, and the full record is reloaded from DataCon
            ' rather than read from the row's columns.
            Dim tcID As Long = cLongS(lvTxnCodes.SelectedItems(0).Tag)
            CurrTxnCode = DataCon.GetTxnCode(tcID)
            tcAltRef.Text = CurrTxnCode.tcAltRef
            Misc.EnabTB(tcAltRef, True)
            UpdBtn.Enabled = True
        End If

    End Sub
    Private Sub showProfileP()
        If lvTxnCodesPur.SelectedItems.Count > 0 Then
            Dim tcID As Long = cLongS(lvTxnCodesPur.SelectedItems(0).Tag)
            CurrTxnCodePur = DataCon.GetTxnCode(tcID)
            tcAltRefPur.Text = CurrTxnCodePur.tcAltRef
            Misc.EnabTB(tcAltRefPur, True)
            UpdPurBtn.Enabled = True
        End If

    End Sub

    Private Sub UpdBtn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles UpdBtn.Click
        If (CurrTxnCode IsNot Nothing) Then
            ' The record is changed before the save. If SaveTxnCode returns False, the record in
            ' memory keeps the new text while the row shows the old one.
            CurrTxnCode.tcAltRef = tcAltRef.Text
            If DataCon.SaveTxnCode(CurrTxnCode) Then
                ' SubItems(4) is the Alternative Code column. The row is only updated after the
                ' save succeeds. It is found by its key, as the selection may have been cleared.
                lvTxnCodes.Items(CStr(CurrTxnCode.tcID)).SubItems(4).Text = CurrTxnCode.tcAltRef
            End If
        End If
    End Sub
    Private Sub UpdPurBtn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles UpdPurBtn.Click
        If (CurrTxnCodePur IsNot Nothing) Then
            CurrTxnCodePur.tcAltRef = tcAltRefPur.Text
            If DataCon.SaveTxnCode(CurrTxnCodePur) Then
                ' The key lookup needs the lists filled with each item's key set to its ID as
                ' text. Otherwise no item is found.
                lvTxnCodesPur.Items(CStr(CurrTxnCodePur.tcID)).SubItems(4).Text = CurrTxnCodePur.tcAltRef
            End If
        End If

    End Sub
    Private Sub tcAltRef_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tcAltRef.KeyPress

        ' The handler is called directly with Nothing arguments, which works because it reads
        ' neither.
        If Asc(e.KeyChar) = 13 Then     '' return pressed
            UpdBtn_Click(Nothing, Nothing)
        End If
    End Sub
    Private Sub tcAltRefPur_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tcAltRefPur.KeyPress

        If Asc(e.KeyChar) = 13 Then     '' return pressed
            UpdPurBtn_Click(Nothing, Nothing)
        End If
    End Sub
    Private Sub S_ExpToExcBtn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles S_ExpToExcBtn.Click
        'Export Sales Txn Codes
        Dim titles As String() = {"", "", "", "", ""}
        ' Five empty titles, one per list column.
        Call Export.exportToExcel(Me.lvTxnCodes, titles)
    End Sub
    Private Sub P_ExpToExcBtn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles P_ExpToExcBtn.Click
        'Export  Purch Txn Codes
        Dim titles As String() = {"", "", "", "", ""}
        Call Export.exportToExcel(Me.lvTxnCodesPur, titles)
    End Sub
    Private Sub S_PrintBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles S_PrintBtn.Click
        Dim TheTemplate As String
        Dim Printer As TemplatePrinter = Nothing
        Try
            Printer = New TemplatePrinter()
            Printer.AppDataPathString = Properties.AppDataPath
            TheTemplate = "TXNCODES"
            ' PrepPrinter must succeed before anything is loaded or printed. The template name
            ' also keys the X and Y offsets.
            If Printer.PrepPrinter(Properties.PRINTRETSINGLEDOC, 1, True) Then
                If Printer.LoadTemplate(TheTemplate, Properties.XOffSet("TXNCODES"), Properties.YOffSet("TXNCODES")) Then
                    Call Printer.PrintTxnList("Sales Transaction Codes", Me.lvTxnCodes, "SalesTxnCodes")
                End If
                ' Reset runs whether or not the template loaded. The Catch repeats it if a step
                ' throws.
                Call Printer.ResetProg()
            End If
        Catch ex As System.Exception
            ' Printer is Nothing only if the constructor itself threw.
            If Printer IsNot Nothing Then
                Call Printer.ResetProg()
            End If
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, ex.Source)
        End Try
    End Sub
    Private Sub P_PrintBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P_PrintBtn.Click
        Dim TheTemplate As String
        Dim Printer As TemplatePrinter = Nothing
        Try
            Printer = New TemplatePrinter()
            Printer.AppDataPathString = Properties.AppDataPath
            TheTemplate = "TXNCODES"
            ' Same steps as the sales print; only the title, list and last argument differ.
            If Printer.PrepPrinter(Properties.PRINTRETSINGLEDOC, 1, True) Then
                If Printer.LoadTemplate(TheTemplate, Properties.XOffSet("TXNCODES"), Properties.YOffSet("TXNCODES")) Then
                    Call Printer.PrintTxnList("Purchase Transaction Codes", Me.lvTxnCodesPur, "PurchaseTxnCodes")
                End If
                Call Printer.ResetProg()
            End If
        Catch ex As System.Exception
            If Printer IsNot Nothing Then
                Call Printer.ResetProg()
            End If
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, ex.Source)
        End Try

    End Sub

    Private Sub setColWid()

        ' Both lists are sized from the sales list's width. The five fractions sum to about 0.963,
        ' so the columns leave a small strip unused.
        Dim w As Integer = lvTxnCodes.Width

        ' For w = 781, the widths come to 53, 238, 178, 181 and 102, as each Double product is
        ' rounded when assigned to the Integer Width.
        lvTxnCodes.Columns(0).Width = 0.0678617157490397 * w
        lvTxnCodes.Columns(1).Width = 0.3047375160051216 * w
        lvTxnCodes.Columns(2).Width = 0.22791293213828426 * w
        lvTxnCodes.Columns(3).Width = 0.23175416133162613 * w
        lvTxnCodes.Columns(4).Width = 0.13060179257362356 * w


        ' Reuses w from lvTxnCodes, so the purchase columns only fit if both lists are equally
        ' wide.
        lvTxnCodesPur.Columns(0).Width = 0.0678617157490397 * w
        lvTxnCodesPur.Columns(1).Width = 0.3047375160051216 * w
        lvTxnCodesPur.Columns(2).Width = 0.22791293213828426 * w
        lvTxnCodesPur.Columns(3).Width = 0.23175416133162613 * w
        lvTxnCodesPur.Columns(4).Width = 0.13060179257362356 * w
    End Sub

End Class
