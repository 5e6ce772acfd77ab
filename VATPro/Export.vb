' Exports VAT report data either to a new Excel workbook through Office interop or to a CSV file
' chosen in a save dialog. Every Excel routine follows the same steps: start a new Excel instance
' with a one-sheet workbook, write a bold header row, set whole-column number formats, fill one
' row per record, autofit the columns, then make Excel visible with the workbook left unsaved for
' the user. The sales and purchases exports take typed report lists and add a totals row through
' SetCellTxt, SetCellDt and SetCellCurr. The other routines read ListView items by fixed subitem
' positions, often described by HdrTyp tables. CSV routines quote each field and show errors in a
' message box; Excel routines close Excel and rethrow.
Imports System.IO
Imports LandaVio

Module Export
    ''' <summary>
    ''' Describes one output column as a caption plus a format code. In the Excel routines an empty
    ''' code leaves the column unformatted, "d" becomes the current UI culture's short date pattern,
    ''' and any other code is assigned to the column's NumberFormat as given. The CSV routines use
    ''' only the caption.
    ''' </summary>
    Public Class HdrTyp
        Public Capt As String
        Public Frmt As String
        Public Sub New(fCapt As String, fFrmt As String)
            Capt = fCapt
            Frmt = fFrmt
        End Sub
    End Class

    ''' <summary>
    ''' Builds a sheet with one row per sales line and a totals row under the amount columns. A
    ''' non-empty Label is written to A1 and pushes the header row down to row 3. UseTxnCode inserts
    ''' a Code column at D, and every later column moves one place right. The wait cursor is set on
    ''' PFrm and is restored on both the success path and the failure path.
    ''' </summary>
    Public Sub ExpSalesLstToExcel(PFrm As Form, ByVal lst As List(Of LandaVioClass.SalesRpt), ByVal Label As String, ByVal UseTxnCode As Boolean)
        Dim XLApp As Microsoft.Office.Interop.Excel.Application = Nothing
        Dim XLWorkBk As Microsoft.Office.Interop.Excel.Workbook = Nothing
        Dim xlWorkSht As Microsoft.Office.Interop.Excel.Worksheet = Nothing
        Dim Tot() As Decimal = Nothing

        Try
            PFrm.Cursor = Cursors.WaitCursor
            XLApp = New Microsoft.Office.Interop.Excel.Application
            ' Set before Workbooks.Add so the new workbook is created with a single sheet, which
            ' Worksheets(1) then selects as the only target.
            XLApp.SheetsInNewWorkbook = 1
            XLWorkBk = XLApp.Workbooks.Add
            xlWorkSht = XLWorkBk.Worksheets(1)
            xlWorkSht.Activate()

            ' SRow is the header row. It is 1 without a label and 3 with one, which leaves row 2
            ' blank between the title and the headers.
            Dim SRow As Integer = 1
            If Label <> "" Then
                xlWorkSht.Cells(1, 1) = Label
                SRow = 3
            End If

            xlWorkSht.Cells(SRow, 1) = "Invoice No"
            xlWorkSht.Cells(SRow, 2) = "Invoice Date"
            ' The format is applied to the whole column. Data cells written later as
            ' year-month-day text then display in the user's short date pattern, while the header
            ' text stays as it is.
            xlWorkSht.Cells(SRow, 2).EntireColumn.NumberFormat = System.Globalization.CultureInfo.CurrentUICulture.DateTimeFormat.ShortDatePattern
            xlWorkSht.Cells(SRow, 3) = "Payment Date"
            xlWorkSht.Cells(SRow, 3).EntireColumn.NumberFormat = System.Globalization.CultureInfo.CurrentUICulture.DateTimeFormat.ShortDatePattern

            ' xHSh is 0 or 1 and offsets every column after Payment Date. With a code column,
            ' Description is at 5 (E), Net at 6, VAT at 7 and Gross at 8 (H). Without it the same
            ' columns run from D to G.
            Dim xHSh As Integer = 0
            If UseTxnCode Then
                xlWorkSht.Cells(SRow, 4) = "Code"
                xHSh = 1
            End If
            xlWorkSht.Cells(SRow, 4 + xHSh) = "Description"
            xlWorkSht.Cells(SRow, 5 + xHSh) = "Net Amount"
            ' Fixed pound-sign currency format with a thousands separator: 1234.5 displays as
            ' £1,234.50.
            xlWorkSht.Cells(SRow, 5 + xHSh).EntireColumn.NumberFormat = "£#,##0.00"

            xlWorkSht.Cells(SRow, 6 + xHSh) = "VAT Amount"
            xlWorkSht.Cells(SRow, 6 + xHSh).EntireColumn.NumberFormat = "£#,##0.00"
            xlWorkSht.Cells(SRow, 7 + xHSh) = "Gross Amount"
            xlWorkSht.Cells(SRow, 7 + xHSh).EntireColumn.NumberFormat = "£#,##0.00"

            Dim TotNet As Decimal = 0
            Dim TotGrs As Decimal = 0
            Dim TotVat As Decimal = 0


            ' xRw starts one row below the header and is increased before each write, so the first
            ' data row is SRow+2 and one blank row sits under the headers. With a label, the
            ' header is on row 3 and data starts on row 5. Without a label, the header is on row 1
            ' and data starts on row 3.
            Dim xRw As Integer = SRow + 1
            For Each Lin In lst
                xRw += 1

                SetCellTxt(xlWorkSht, xRw, 1, Lin.InvoiceNo)
                SetCellDt(xlWorkSht, xRw, 2, Lin.invDate)
                SetCellDt(xlWorkSht, xRw, 3, Lin.PaytDate)

                If UseTxnCode Then SetCellTxt(xlWorkSht, xRw, 4, Lin.TxnCode)

                SetCellTxt(xlWorkSht, xRw, 4 + xHSh, Lin.salesDesc)
                ' Each SetCellCurr call writes the amount and adds it to the running total passed
                ' by reference. Net amounts of 10.00 and 2.50 leave TotNet at 12.50.
                SetCellCurr(xlWorkSht, xRw, 5 + xHSh, Lin.netAmt, TotNet)
                SetCellCurr(xlWorkSht, xRw, 6 + xHSh, Lin.vatAmt, TotVat)
                SetCellCurr(xlWorkSht, xRw, 7 + xHSh, Lin.GrossAmt, TotGrs)
            Next

            ' Leaves one blank row before the totals. For example, data on rows 5 to 7 puts the
            ' totals on row 9. With an empty list and a label, xRw goes from 4 to 6 and all three
            ' totals are zero.
            xRw += 2

            ' No total argument is passed here, so the optional ByRef parameter receives a
            ' temporary. The grand totals are written but not added into anything.
            SetCellCurr(xlWorkSht, xRw, 5 + xHSh, TotNet)
            SetCellCurr(xlWorkSht, xRw, 6 + xHSh, TotVat)
            SetCellCurr(xlWorkSht, xRw, 7 + xHSh, TotGrs)

            ' The title merge matches the table width: A to H when the Code column is present, A
            ' to G when it is not.
            If Label <> "" Then
                If UseTxnCode Then
                    xlWorkSht.Range("A1:H1").MergeCells = True
                Else
                    xlWorkSht.Range("A1:G1").MergeCells = True
                End If
            End If

            ' Only the header row is made bold. When a label is used, the title in row 1 keeps
            ' normal weight.
            xlWorkSht.Rows(SRow).Font.Bold = True

            If UseTxnCode Then
                xlWorkSht.Columns("A:H").EntireColumn.AutoFit()
            Else
                xlWorkSht.Columns("A:G").EntireColumn.AutoFit()
            End If

            ' Excel is made visible only after every cell is written, so the user sees the
            ' finished sheet. Nothing is saved here; the open workbook is left to the user.
            XLWorkBk.Activate()
            XLApp.Visible = True
            PFrm.Cursor = Cursors.Default
        Catch ex As Exception
            ' On any failure the workbook is closed without saving, the Excel instance is quit so
            ' it does not keep running hidden, and the cursor is reset. The exception is then
            ' rethrown to the caller.
            If xlWorkSht IsNot Nothing Then xlWorkSht = Nothing
            If XLWorkBk IsNot Nothing Then XLWorkBk.Close(False)
            If XLApp IsNot Nothing Then XLApp.Quit()
            PFrm.Cursor = Cursors.Default
            Throw ex
        End Try
    End Sub

    Public Sub ExpPurchasesLstToExcel(PFrm As Form, ByVal lst As List(Of LandaVioClass.PurchasesRpt), ByVal Label As String, ByVal UseTxnCode As Boolean)
        Dim XLApp As Microsoft.Office.Interop.Excel.Application = Nothing
        Dim XLWorkBk As Microsoft.Office.Interop.Excel.Workbook = Nothing
        Dim xlWorkSht As Microsoft.Office.Interop.Excel.Worksheet = Nothing
        Dim Tot() As Decimal = Nothing

        Dim RngStr As String

        Try
            PFrm.Cursor = Cursors.WaitCursor
            RngStr = ""

            XLApp = New Microsoft.Office.Interop.Excel.Application
            XLApp.SheetsInNewWorkbook = 1
            XLWorkBk = XLApp.Workbooks.Add
            xlWorkSht = XLWorkBk.Worksheets(1)
            xlWorkSht.Activate()

            Dim SRow As Integer = 1
            If Label <> "" Then
                xlWorkSht.Cells(1, 1) = Label
                SRow = 3
            End If

            xlWorkSht.Cells(SRow, 1) = "Invoice No"
            xlWorkSht.Cells(SRow, 2) = "Invoice Date"
            xlWorkSht.Cells(SRow, 2).EntireColumn.NumberFormat = System.Globalization.CultureInfo.CurrentUICulture.DateTimeFormat.ShortDatePattern
            xlWorkSht.Cells(SRow, 3) = "Payment Date"
            xlWorkSht.Cells(SRow, 3).EntireColumn.NumberFormat = System.Globalization.CultureInfo.CurrentUICulture.DateTimeFormat.ShortDatePattern

            Dim xHSh As Integer = 0
            If UseTxnCode Then
                xlWorkSht.Cells(SRow, 4) = "Code"
                xHSh = 1
            End If
            xlWorkSht.Cells(SRow, 4 + xHSh) = "Description"
            xlWorkSht.Cells(SRow, 5 + xHSh) = "Net Amount"
            xlWorkSht.Cells(SRow, 5 + xHSh).EntireColumn.NumberFormat = "£#,##0.00"

            ' With UseTxnCode the amount columns are F, G, H and I. Without it they are E, F, G
            ' and H.
            xlWorkSht.Cells(SRow, 6 + xHSh) = "VAT Recoverable"
            xlWorkSht.Cells(SRow, 6 + xHSh).EntireColumn.NumberFormat = "£#,##0.00"
            xlWorkSht.Cells(SRow, 7 + xHSh) = "Non Recoverable VAT"
            xlWorkSht.Cells(SRow, 7 + xHSh).EntireColumn.NumberFormat = "£#,##0.00"
            xlWorkSht.Cells(SRow, 8 + xHSh) = "Gross Amount"
            xlWorkSht.Cells(SRow, 8 + xHSh).EntireColumn.NumberFormat = "£#,##0.00"

            RngStr = "G"

            Dim TotNet As Decimal = 0
            Dim TotGrs As Decimal = 0
            Dim TotVat As Decimal = 0
            ' Non-recoverable VAT is totalled separately from recoverable VAT, so the two totals
            ' sit in adjacent columns.
            Dim TotNVt As Decimal = 0

            Dim xRw As Integer = SRow + 1
            For Each Lin In lst
                xRw += 1

                SetCellTxt(xlWorkSht, xRw, 1, Lin.InvoiceNo)
                SetCellDt(xlWorkSht, xRw, 2, Lin.invDate)
                SetCellDt(xlWorkSht, xRw, 3, Lin.PaytDate)

                If UseTxnCode Then SetCellTxt(xlWorkSht, xRw, 4, Lin.TxnCode)

                SetCellTxt(xlWorkSht, xRw, 4 + xHSh, Lin.purchaseDesc)
                SetCellCurr(xlWorkSht, xRw, 5 + xHSh, Lin.netAmt, TotNet)
                SetCellCurr(xlWorkSht, xRw, 6 + xHSh, Lin.RecVAT, TotVat)
                SetCellCurr(xlWorkSht, xRw, 7 + xHSh, Lin.NonRecVAT, TotNVt)
                SetCellCurr(xlWorkSht, xRw, 8 + xHSh, Lin.GrossAmt, TotGrs)
            Next

            xRw += 2

            SetCellCurr(xlWorkSht, xRw, 5 + xHSh, TotNet)
            SetCellCurr(xlWorkSht, xRw, 6 + xHSh, TotVat)
            SetCellCurr(xlWorkSht, xRw, 7 + xHSh, TotNVt)
            SetCellCurr(xlWorkSht, xRw, 8 + xHSh, TotGrs)

            If Label <> "" Then
                If UseTxnCode Then
                    xlWorkSht.Range("A1:I1").MergeCells = True
                Else
                    xlWorkSht.Range("A1:H1").MergeCells = True
                End If
            End If

            xlWorkSht.Rows(SRow).Font.Bold = True

            If UseTxnCode Then
                xlWorkSht.Columns("A:I").EntireColumn.AutoFit()
            Else
                xlWorkSht.Columns("A:H").EntireColumn.AutoFit()
            End If

            XLWorkBk.Activate()
            XLApp.Visible = True
            PFrm.Cursor = Cursors.Default
        Catch ex As Exception
            If xlWorkSht IsNot Nothing Then xlWorkSht = Nothing
            If XLWorkBk IsNot Nothing Then XLWorkBk.Close(False)
            If XLApp IsNot Nothing Then XLApp.Quit()
            PFrm.Cursor = Cursors.Default
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' The leading apostrophe makes Excel store the value as literal text. Invoice numbers such as
    ''' 00123 therefore keep their leading zeros and are not turned into numbers or dates. CRLF
    ''' pairs are collapsed to a single CR so each line break is one character. txt must not be
    ''' Nothing, because Replace is called on it.
    ''' </summary>
    Private Sub SetCellTxt(ws As Microsoft.Office.Interop.Excel.Worksheet, ri As Integer, ci As Integer, txt As String)
        Dim xtxt As String = txt.Replace(vbCrLf, vbCr)
        ws.Cells(ri, ci) = "'" & xtxt
    End Sub
    ''' <summary>
    ''' When the text parses as a date under the current culture, it is rewritten as year-month-day
    ''' text. Excel converts that text to a date, and the column's short-date format controls how it
    ''' is shown. Text that does not parse, such as a word like "pending", is stored as
    ''' apostrophe-prefixed literal text.
    ''' </summary>
    Private Sub SetCellDt(ws As Microsoft.Office.Interop.Excel.Worksheet, ri As Integer, ci As Integer, txt As String)
        Dim xtxt As String = txt.Replace(vbCrLf, vbCr)
        Dim dt As Date
        If Date.TryParse(xtxt, dt) Then
            ws.Cells(ri, ci) = Format(dt, "yyyy-MM-dd")
        Else
            ws.Cells(ri, ci) = "'" & xtxt
        End If
    End Sub
    ''' <summary>
    ''' The Decimal is written as a number rather than text, so the column's currency format applies
    ''' and Excel can calculate with it. It is then added to Tot, which accumulates in the caller's
    ''' variable when one is passed.
    ''' </summary>
    Private Sub SetCellCurr(ws As Microsoft.Office.Interop.Excel.Worksheet, ri As Integer, ci As Integer, txt As Decimal, Optional ByRef Tot As Decimal = 0)
        ws.Cells(ri, ci) = txt
        Tot += txt
    End Sub

    ''' <summary>
    ''' Copies any ListView into a new sheet. Column captions form row 1, and each column's cells
    ''' are typed by the matching entry in frmts. frmts must have at least as many entries as the
    ''' ListView has columns. The CR-collapsed text is also written back into the ListView's own
    ''' column headers and items. The ListView must sit on a form, because FindForm supplies the
    ''' cursor.
    ''' </summary>
    Public Sub exportToExcel(lstvw As ListView, frmts() As String)
        Dim XLApp As Microsoft.Office.Interop.Excel.Application = Nothing
        Dim XLWorkBk As Microsoft.Office.Interop.Excel.Workbook = Nothing
        Dim xlWorkSht As Microsoft.Office.Interop.Excel.Worksheet = Nothing
        Dim RngStr As String

        Dim cnt As Integer
        Dim xItmSub As Integer
        Dim dtVal As Date
        Dim crVal As Decimal
        Dim TxtVal As String

        Try
            lstvw.FindForm.Cursor = Cursors.WaitCursor
            RngStr = ""
            XLApp = New Microsoft.Office.Interop.Excel.Application
            XLApp.SheetsInNewWorkbook = 1
            XLWorkBk = XLApp.Workbooks.Add
            xlWorkSht = XLWorkBk.Worksheets(1)
            xlWorkSht.Activate()

            ' ColCnt is the last column index. Subitems beyond it are not exported.
            Dim ColCnt As Integer = lstvw.Columns.Count - 1

            Dim r As Integer = 1
            For i = 0 To ColCnt
                lstvw.Columns(i).Text = lstvw.Columns(i).Text.Replace(vbCrLf, vbCr)

                xlWorkSht.Cells(r, i + 1) = lstvw.Columns(i).Text
                ' Address returns an absolute reference such as "$C$1". Splitting on "$" gives "",
                ' "C" and "1", so element 1 is the column letters. After the loop RngStr holds the
                ' last header column, which bounds the AutoFit range.
                RngStr = Split(xlWorkSht.Cells(r, i + 1).Address, "$")(1)
                ' Column display formats work as follows: "d" gives the short date, "G" gives the
                ' short date plus 24-hour time, any other non-empty code is used verbatim, and an
                ' empty string leaves the General format.
                If frmts(i) = "d" Then
                    xlWorkSht.Cells(r, i + 1).EntireColumn.NumberFormat = System.Globalization.CultureInfo.CurrentUICulture.DateTimeFormat.ShortDatePattern
                ElseIf frmts(i) = "G" Then
                    xlWorkSht.Cells(r, i + 1).EntireColumn.NumberFormat = System.Globalization.CultureInfo.CurrentUICulture.DateTimeFormat.ShortDatePattern & " HH:mm:ss"
                ElseIf frmts(i) <> "" Then
                    xlWorkSht.Cells(r, i + 1).EntireColumn.NumberFormat = frmts(i)
                End If
            Next

            For cnt = 0 To lstvw.Items.Count - 1
                ' The header sits in row r = 1, so item cnt goes to row cnt + 2.
                Dim rw As Integer = cnt + r + 1

                lstvw.Items(cnt).Text = lstvw.Items(cnt).Text.Replace(vbCrLf, vbCr)

                TxtVal = lstvw.Items(cnt).Text
                ' The first column is converted according to frmts(0). A date format takes effect
                ' only when the text parses under the current culture, and the parsed date is
                ' rewritten as year-month-day text, with a time part for the three date-time
                ' codes. One of the four listed numeric codes produces a numeric cell when
                ' TryParseCurr succeeds. Anything else, including text that fails to parse,
                ' becomes literal text.
                If (frmts(0) = "yyyy-MM-dd" Or frmts(0) = "dd/MM/yyyy" Or frmts(0) = "MM/dd/yyyy" Or frmts(0) = "d") AndAlso Date.TryParse(TxtVal, dtVal) Then
                    xlWorkSht.Cells(rw, 1) = Format(dtVal, "yyyy-MM-dd")
                ElseIf frmts(0) = "G" AndAlso Date.TryParse(TxtVal, dtVal) Then
                    xlWorkSht.Cells(rw, 1) = Format(dtVal, "yyyy-MM-dd HH:mm:ss")
                ElseIf frmts(0) = "MM/dd/yyyy HH:mm:ss" AndAlso Date.TryParse(TxtVal, dtVal) Then
                    xlWorkSht.Cells(rw, 1) = Format(dtVal, "yyyy-MM-dd HH:mm:ss")
                ElseIf frmts(0) = "dd/MM/yyyy HH:mm:ss" AndAlso Date.TryParse(TxtVal, dtVal) Then
                    xlWorkSht.Cells(rw, 1) = Format(dtVal, "yyyy-MM-dd HH:mm:ss")
                ElseIf (frmts(0) = "0.00" OrElse frmts(0) = "#,##0.00" OrElse frmts(0) = "£0.00" OrElse frmts(0) = "£#,##0.00") AndAlso TryParseCurr(TxtVal, crVal) Then
                    xlWorkSht.Cells(rw, 1) = crVal
                Else
                    xlWorkSht.Cells(rw, 1) = "'" & TxtVal
                End If

                ' SubItems(0) holds the item's own text, so data subitems start at index 1. The
                ' count is clamped to ColCnt: with 5 columns (ColCnt 4) and 7 subitems, only
                ' subitems 1 to 4 are written. Items with fewer subitems leave their trailing
                ' cells empty.
                xItmSub = lstvw.Items(cnt).SubItems.Count - 1
                If xItmSub > ColCnt Then xItmSub = ColCnt

                For i = 1 To xItmSub
                    lstvw.Items(cnt).SubItems(i).Text = lstvw.Items(cnt).SubItems(i).Text.Replace(vbCrLf, vbCr)

                    TxtVal = lstvw.Items(cnt).SubItems(i).Text
                    ' The same conversion rules as the first column apply, driven by frmts(i) for
                    ' column i + 1.
                    If (frmts(i) = "yyyy-MM-dd" Or frmts(i) = "dd/MM/yyyy" Or frmts(i) = "MM/dd/yyyy" Or frmts(i) = "d") AndAlso Date.TryParse(TxtVal, dtVal) Then
                        xlWorkSht.Cells(rw, i + 1) = Format(dtVal, "yyyy-MM-dd")
                    ElseIf frmts(i) = "G" AndAlso Date.TryParse(TxtVal, dtVal) Then
                        xlWorkSht.Cells(rw, i + 1) = Format(dtVal, "yyyy-MM-dd HH:mm:ss")
                    ElseIf frmts(i) = "MM/dd/yyyy HH:mm:ss" AndAlso Date.TryParse(TxtVal, dtVal) Then
                        xlWorkSht.Cells(rw, i + 1) = Format(dtVal, "yyyy-MM-dd HH:mm:ss")
                    ElseIf frmts(i) = "dd/MM/yyyy HH:mm:ss" AndAlso Date.TryParse(TxtVal, dtVal) Then
                        xlWorkSht.Cells(rw, i + 1) = Format(dtVal, "yyyy-MM-dd HH:mm:ss")
                    ElseIf (frmts(i) = "0.00" OrElse frmts(i) = "#,##0.00" OrElse frmts(i) = "£0.00" OrElse frmts(i) = "£#,##0.00") AndAlso TryParseCurr(TxtVal, crVal) Then
                        xlWorkSht.Cells(rw, i + 1) = crVal
                    Else
                        xlWorkSht.Cells(rw, i + 1) = "'" & TxtVal
                    End If

                Next
            Next

            ' Only the caption row is made bold.
            xlWorkSht.Rows(1).Font.Bold = True

            ' Autofits from A to the last header column found while writing the captions.
            xlWorkSht.Columns("A:" & RngStr).EntireColumn.AutoFit()

            XLWorkBk.Activate()
            XLApp.Visible = True
            lstvw.FindForm.Cursor = Cursors.Default
        Catch ex As Exception
            If xlWorkSht IsNot Nothing Then xlWorkSht = Nothing
            If XLWorkBk IsNot Nothing Then XLWorkBk.Close(False)
            If XLApp IsNot Nothing Then XLApp.Quit()
            lstvw.FindForm.Cursor = Cursors.Default
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Writes a ListView as CSV to a file the user picks. If the dialog is cancelled, nothing is
    ''' written and the cursor is never changed. The header line comes from the column captions, and
    ''' each item gives one line, clamped to the column count in the same way as the Excel export.
    ''' </summary>
    Public Sub exportToCSV(lstvw As ListView)
        Dim xWr As StreamWriter = Nothing

        Try
            Dim SFD As SaveFileDialog = New SaveFileDialog
            SFD.Filter = "CSV|*.csv"
            SFD.DefaultExt = ".csv"
            SFD.Title = "Save CSV File"
            SFD.FilterIndex = 1

            If SFD.ShowDialog = DialogResult.OK Then
                lstvw.FindForm.Cursor = Cursors.WaitCursor
                ' The False argument means an existing file is overwritten rather than appended
                ' to.
                xWr = New StreamWriter(SFD.FileName, False, System.Text.Encoding.Default)
                Dim tStr As String
                Dim ColCnt As Integer = lstvw.Columns.Count - 1

                tStr = ""
                For i = 0 To ColCnt
                    ' The separator comes from the application culture's list separator. It is ","
                    ' under en-GB and ";" under many continental cultures, so the file follows the
                    ' user's regional settings.
                    If tStr <> "" Then tStr = tStr & My.Application.Culture.TextInfo.ListSeparator
                    lstvw.Columns(i).Text = lstvw.Columns(i).Text.Replace(vbCrLf, vbCr)
                    ' Captions are wrapped in quotes as they are. Only the data fields below have
                    ' embedded quotes doubled.
                    tStr = tStr & """" & lstvw.Columns(i).Text & """"
                Next
                xWr.WriteLine(tStr)

                Dim xItmSub As Integer

                For cnt = 0 To lstvw.Items.Count - 1
                    lstvw.Items(cnt).Text = lstvw.Items(cnt).Text.Replace(vbCrLf, vbCr)
                    ' Embedded quotes are doubled inside a quoted field: the text He said "hi"
                    ' becomes "He said ""hi""".
                    tStr = """" & lstvw.Items(cnt).Text.Replace("""", """""") & """"

                    xItmSub = lstvw.Items(cnt).SubItems.Count - 1
                    ' Subitems are limited to the column count so that data lines never have more
                    ' fields than the header line.
                    If xItmSub > ColCnt Then xItmSub = ColCnt

                    For i = 1 To xItmSub
                        lstvw.Items(cnt).SubItems(i).Text = lstvw.Items(cnt).SubItems(i).Text.Replace(vbCrLf, vbCr)

                        tStr = tStr & My.Application.Culture.TextInfo.ListSeparator
                        tStr = tStr & """" & lstvw.Items(cnt).SubItems(i).Text.Replace("""", """""") & """"
                    Next
                    xWr.WriteLine(tStr)
                Next
                xWr.Close()
                lstvw.FindForm.Cursor = Cursors.Default
            End If
        Catch ex As Exception
            ' The writer is closed on failure so the file handle is released. The error is shown
            ' to the user rather than rethrown, so the caller does not see it.
            If xWr IsNot Nothing Then xWr.Close()
            lstvw.FindForm.Cursor = Cursors.Default
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Writes VAT-number check results to CSV using a fixed column layout. IsSimp selects a
    ''' 6-column layout; otherwise an 8-column layout that adds Requested By and Consultation Number
    ''' is used. Every item must have at least 8 subitems, because index 7 is always read. If an
    ''' item falls short, the error appears in a message box and the file keeps the lines written
    ''' before it.
    ''' </summary>
    Public Sub exportVRNCToCSV(lstvw As ListView, IsSimp As Boolean)
        Dim xWr As StreamWriter = Nothing

        Try
            Dim HdrAry() As HdrTyp = Nothing
            If IsSimp = True Then
                HdrAry = New HdrTyp() {New HdrTyp("Target VAT Number", ""),
                                       New HdrTyp("Target Name", ""),
                                       New HdrTyp("Address", ""),
                                       New HdrTyp("Postcode", ""),
                                       New HdrTyp("Country Code", ""),
                                       New HdrTyp("Process Date", "G")}
            Else
                HdrAry = New HdrTyp() {New HdrTyp("Target VAT Number", ""),
                                       New HdrTyp("Target Name", ""),
                                       New HdrTyp("Address", ""),
                                       New HdrTyp("Postcode", ""),
                                       New HdrTyp("Country Code", ""),
                                       New HdrTyp("Requested By", ""),
                                       New HdrTyp("Consultation Number", ""),
                                       New HdrTyp("Process Date", "G")}
            End If

            Dim SFD As SaveFileDialog = New SaveFileDialog
            SFD.Filter = "CSV|*.csv"
            SFD.DefaultExt = ".csv"
            SFD.Title = "Save CSV File"
            SFD.FilterIndex = 1

            If SFD.ShowDialog = DialogResult.OK Then
                lstvw.FindForm.Cursor = Cursors.WaitCursor
                xWr = New StreamWriter(SFD.FileName, False, System.Text.Encoding.Default)
                Dim tStr As String
                ' The column count comes from the header table, not from the ListView.
                Dim ColCnt As Integer = UBound(HdrAry)

                tStr = ""
                For i = 0 To ColCnt
                    If tStr <> "" Then tStr = tStr & My.Application.Culture.TextInfo.ListSeparator
                    tStr = tStr & """" & HdrAry(i).Capt & """"
                Next
                xWr.WriteLine(tStr)

                For cnt = 0 To lstvw.Items.Count - 1
                    tStr = ""
                    ' Fields are appended in header order through AddToBodyLine, which adds the
                    ' separator, quotes and escaping. Item text and subitems 1 to 4 fill the first
                    ' five columns. In the simple layout, subitem 7 follows. In the full layout,
                    ' subitems 6, 5 and 7 follow, in that order.
                    Call AddToBodyLine(tStr, lstvw.Items(cnt).Text)
                    Call AddToBodyLine(tStr, lstvw.Items(cnt).SubItems(1).Text)
                    Call AddToBodyLine(tStr, lstvw.Items(cnt).SubItems(2).Text)
                    Call AddToBodyLine(tStr, lstvw.Items(cnt).SubItems(3).Text)
                    Call AddToBodyLine(tStr, lstvw.Items(cnt).SubItems(4).Text)
                    If IsSimp Then
                        Call AddToBodyLine(tStr, lstvw.Items(cnt).SubItems(7).Text)
                    Else
                        Call AddToBodyLine(tStr, lstvw.Items(cnt).SubItems(6).Text)
                        Call AddToBodyLine(tStr, lstvw.Items(cnt).SubItems(5).Text)
                        Call AddToBodyLine(tStr, lstvw.Items(cnt).SubItems(7).Text)
                    End If
                    xWr.WriteLine(tStr)
                Next
                xWr.Close()
                lstvw.FindForm.Cursor = Cursors.Default
            End If
        Catch ex As Exception
            If xWr IsNot Nothing Then xWr.Close()
            lstvw.FindForm.Cursor = Cursors.Default
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Excel version of the VAT-number check export, with the same header tables and subitem
    ''' mapping as exportVRNCToCSV. Every cell is written as apostrophe-prefixed literal text, so
    ''' VAT numbers and postcodes are kept exactly as shown rather than reinterpreted by Excel.
    ''' </summary>
    Public Sub exportVRNCheck(lstvw As ListView, IsSimp As Boolean)
        Dim XLApp As Microsoft.Office.Interop.Excel.Application = Nothing
        Dim XLWorkBk As Microsoft.Office.Interop.Excel.Workbook = Nothing
        Dim xlWorkSht As Microsoft.Office.Interop.Excel.Worksheet = Nothing

        Try
            lstvw.FindForm.Cursor = Cursors.WaitCursor
            Dim HdrAry() As HdrTyp = Nothing
            If IsSimp Then
                HdrAry = New HdrTyp() {New HdrTyp("Target VAT Number", ""),
                                       New HdrTyp("Target Name", ""),
                                       New HdrTyp("Address", ""),
                                       New HdrTyp("Postcode", ""),
                                       New HdrTyp("Country Code", ""),
                                       New HdrTyp("Process Date", "G")}
            Else
                HdrAry = New HdrTyp() {New HdrTyp("Target VAT Number", ""),
                                       New HdrTyp("Target Name", ""),
                                       New HdrTyp("Address", ""),
                                       New HdrTyp("Postcode", ""),
                                       New HdrTyp("Country Code", ""),
                                       New HdrTyp("Requested By", ""),
                                       New HdrTyp("Consultation Number", ""),
                                       New HdrTyp("Process Date", "G")}
            End If

            Dim RngStr As String = ""
            XLApp = New Microsoft.Office.Interop.Excel.Application
            XLApp.SheetsInNewWorkbook = 1
            XLWorkBk = XLApp.Workbooks.Add
            xlWorkSht = XLWorkBk.Worksheets(1)
            xlWorkSht.Activate()

            For i = 0 To UBound(HdrAry)
                xlWorkSht.Cells(1, i + 1) = HdrAry(i).Capt
                RngStr = Split(xlWorkSht.Cells(1, i + 1).Address, "$")(1)
                ' Only "d" is translated to the culture's short date pattern here. Any other
                ' non-empty code, including "G", is assigned to NumberFormat unchanged.
                If HdrAry(i).Frmt = "d" Then
                    xlWorkSht.Cells(1, i + 1).EntireColumn.NumberFormat = System.Globalization.CultureInfo.CurrentUICulture.DateTimeFormat.ShortDatePattern
                ElseIf HdrAry(i).Frmt <> "" Then
                    xlWorkSht.Cells(1, i + 1).EntireColumn.NumberFormat = HdrAry(i).Frmt
                End If
            Next

            ' Data starts in row 2, directly under the captions. CRLF pairs are collapsed to CR in
            ' each value, but the ListView itself is left unchanged.
            For cnt = 0 To lstvw.Items.Count - 1
                xlWorkSht.Cells(cnt + 2, 1) = "'" & lstvw.Items(cnt).Text.Replace(vbCrLf, vbCr)
                xlWorkSht.Cells(cnt + 2, 2) = "'" & lstvw.Items(cnt).SubItems(1).Text.Replace(vbCrLf, vbCr)
                xlWorkSht.Cells(cnt + 2, 3) = "'" & lstvw.Items(cnt).SubItems(2).Text.Replace(vbCrLf, vbCr)
                xlWorkSht.Cells(cnt + 2, 4) = "'" & lstvw.Items(cnt).SubItems(3).Text.Replace(vbCrLf, vbCr)
                xlWorkSht.Cells(cnt + 2, 5) = "'" & lstvw.Items(cnt).SubItems(4).Text.Replace(vbCrLf, vbCr)
                If IsSimp Then
                    xlWorkSht.Cells(cnt + 2, 6) = "'" & lstvw.Items(cnt).SubItems(7).Text.Replace(vbCrLf, vbCr)
                Else
                    xlWorkSht.Cells(cnt + 2, 6) = "'" & lstvw.Items(cnt).SubItems(6).Text.Replace(vbCrLf, vbCr)
                    xlWorkSht.Cells(cnt + 2, 7) = "'" & lstvw.Items(cnt).SubItems(5).Text.Replace(vbCrLf, vbCr)
                    xlWorkSht.Cells(cnt + 2, 8) = "'" & lstvw.Items(cnt).SubItems(7).Text.Replace(vbCrLf, vbCr)
                End If
            Next

            xlWorkSht.Rows(1).Font.Bold = True

            xlWorkSht.Columns("A:" & RngStr).EntireColumn.AutoFit()

            XLWorkBk.Activate()
            XLApp.Visible = True
            lstvw.FindForm.Cursor = Cursors.Default
        Catch ex As Exception
            If xlWorkSht IsNot Nothing Then xlWorkSht = Nothing
            If XLWorkBk IsNot Nothing Then XLWorkBk.Close(False)
            If XLApp IsNot Nothing Then XLApp.Quit()
            lstvw.FindForm.Cursor = Cursors.Default
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Appends one field to a CSV line: a separator first, then the text with CRLF collapsed to CR,
    ''' embedded quotes doubled, and the result wrapped in quotes. Every field adds at least its two
    ''' quote characters, so the line is non-empty after the first call, and only the first field
    ''' goes without a leading separator. BdyLine is ByRef, so the caller's line grows in place.
    ''' </summary>
    Private Sub AddToBodyLine(ByRef BdyLine As String, Txt As String)
        If BdyLine <> "" Then BdyLine = BdyLine & My.Application.Culture.TextInfo.ListSeparator
        BdyLine = BdyLine & """" & Txt.Replace(vbCrLf, vbCr).Replace("""", """""") & """"
    End Sub

    ''' <summary>
    ''' Exports VAT returns, one row per ListView item. Only the company name and registration
    ''' number come from the ListView. All other values come from a VATReturn loaded through
    ''' My.Application.DataCon.GetVatRet, using the item's Tag as the identifier, so each row costs
    ''' one lookup.
    ''' </summary>
    Public Sub exportVATRet(lstvw As ListView)
        Dim XLApp As Microsoft.Office.Interop.Excel.Application = Nothing
        Dim XLWorkBk As Microsoft.Office.Interop.Excel.Workbook = Nothing
        Dim xlWorkSht As Microsoft.Office.Interop.Excel.Worksheet = Nothing

        Try
            lstvw.FindForm.Cursor = Cursors.WaitCursor
            Dim HdrAry() As HdrTyp = {New HdrTyp("Company Name", ""), _
                                      New HdrTyp("VAT Registration No", ""), _
                                      New HdrTyp("VAT Return Due Date", "d"), _
                                      New HdrTyp("Period Start Date", "d"), _
                                      New HdrTyp("Period End Date", "d"), _
                                      New HdrTyp("VAT due on sales", "£#,##0.00"), _
                                      New HdrTyp("VAT due on EC acquisitions", "£#,##0.00"), _
                                      New HdrTyp("Total VAT due", "£#,##0.00"), _
                                      New HdrTyp("VAT reclaimed on purchases", "£#,##0.00"), _
                                      New HdrTyp("Net VAT", "£#,##0.00"), _
                                      New HdrTyp("Total value of sales", "£#,##0.00"), _
                                      New HdrTyp("Total value of purchases", "£#,##0.00"), _
                                      New HdrTyp("Total value of EC supplies", "£#,##0.00"), _
                                      New HdrTyp("Total value of EC acquisitions", "£#,##0.00"), _
                                      New HdrTyp("Submitted", ""), _
                                      New HdrTyp("Date Submitted", "d")
                                     }

            Dim RngStr As String = ""
            XLApp = New Microsoft.Office.Interop.Excel.Application
            XLApp.SheetsInNewWorkbook = 1
            XLWorkBk = XLApp.Workbooks.Add
            xlWorkSht = XLWorkBk.Worksheets(1)
            xlWorkSht.Activate()

            For i = 0 To UBound(HdrAry)
                xlWorkSht.Cells(1, i + 1) = HdrAry(i).Capt
                RngStr = Split(xlWorkSht.Cells(1, i + 1).Address, "$")(1)
                If HdrAry(i).Frmt = "d" Then
                    xlWorkSht.Cells(1, i + 1).EntireColumn.NumberFormat = System.Globalization.CultureInfo.CurrentUICulture.DateTimeFormat.ShortDatePattern
                ElseIf HdrAry(i).Frmt <> "" Then
                    xlWorkSht.Cells(1, i + 1).EntireColumn.NumberFormat = HdrAry(i).Frmt
                End If
            Next

            For cnt = 0 To lstvw.Items.Count - 1
                Dim coName As String = lstvw.Items(cnt).Text.Replace(vbCrLf, vbCr)
                Dim vatRgNo As String = lstvw.Items(cnt).SubItems(1).Text.Replace(vbCrLf, vbCr)

                ' The Tag is converted to text and passed to cLongS to obtain the return
                ' identifier. The Tag must therefore hold a value that CStr accepts.
                Dim VRetID As Long = cLongS(CStr(lstvw.Items(cnt).Tag))
                Dim VRet As VATReturn = My.Application.DataCon.GetVatRet(VRetID)

                xlWorkSht.Cells(cnt + 2, 1) = coName
                xlWorkSht.Cells(cnt + 2, 2) = vatRgNo
                ' Dates go through FormatXD into columns C to E and P, which carry the short-date
                ' format. Amounts in columns F to N are written as they come from the return, into
                ' columns carrying the pound currency format.
                xlWorkSht.Cells(cnt + 2, 3) = FormatXD(VRet.returnDueDate)
                xlWorkSht.Cells(cnt + 2, 4) = FormatXD(VRet.periodStartDate)
                xlWorkSht.Cells(cnt + 2, 5) = FormatXD(VRet.periodEndDate)
                xlWorkSht.Cells(cnt + 2, 6) = VRet.VATSales
                xlWorkSht.Cells(cnt + 2, 7) = VRet.VATAquisitions
                xlWorkSht.Cells(cnt + 2, 8) = VRet.VATTotal
                xlWorkSht.Cells(cnt + 2, 9) = VRet.VATPurchases
                xlWorkSht.Cells(cnt + 2, 10) = VRet.VATNet
                xlWorkSht.Cells(cnt + 2, 11) = VRet.totalSales
                xlWorkSht.Cells(cnt + 2, 12) = VRet.totalPurchases
                xlWorkSht.Cells(cnt + 2, 13) = VRet.totalSupplies
                xlWorkSht.Cells(cnt + 2, 14) = VRet.totalAquisitions
                ' The submitted flag is shown as Yes or No according to SToB. IIf evaluates both
                ' branches, which is harmless here because both are constants.
                xlWorkSht.Cells(cnt + 2, 15) = IIf(SToB(VRet.IsSubmitted), "Yes", "No")
                xlWorkSht.Cells(cnt + 2, 16) = FormatXD(VRet.submittedDate)
            Next

            xlWorkSht.Rows(1).Font.Bold = True

            xlWorkSht.Columns("A:" & RngStr).EntireColumn.AutoFit()

            XLWorkBk.Activate()
            XLApp.Visible = True
            lstvw.FindForm.Cursor = Cursors.Default
        Catch ex As Exception
            If xlWorkSht IsNot Nothing Then xlWorkSht = Nothing
            If XLWorkBk IsNot Nothing Then XLWorkBk.Close(False)
            If XLApp IsNot Nothing Then XLApp.Quit()
            lstvw.FindForm.Cursor = Cursors.Default
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Same export as exportVATRet but taken entirely from the ListView text, without the due-date
    ''' and submission columns, giving 13 columns. Columns 3 and 4 take subitems 2 and 3, and
    ''' columns 5 to 13 take subitems 5 to 13, so subitem 4 is not exported. Each item needs at
    ''' least 14 subitems.
    ''' </summary>
    Public Sub exportVATRetFromLV(lstvw As ListView)
        Dim XLApp As Microsoft.Office.Interop.Excel.Application = Nothing
        Dim XLWorkBk As Microsoft.Office.Interop.Excel.Workbook = Nothing
        Dim xlWorkSht As Microsoft.Office.Interop.Excel.Worksheet = Nothing

        Try
            lstvw.FindForm.Cursor = Cursors.WaitCursor
            Dim HdrAry() As HdrTyp = {New HdrTyp("Company Name", ""), _
                                      New HdrTyp("VAT Registration No.", ""), _
                                      New HdrTyp("Period Start Date", "d"), _
                                      New HdrTyp("Period End Date", "d"), _
                                      New HdrTyp("VAT due on Outputs", "£#,##0.00"), _
                                      New HdrTyp("VAT due on EC Acquisitions", "£#,##0.00"), _
                                      New HdrTyp("Total VAT due", "£#,##0.00"), _
                                      New HdrTyp("VAT reclaimed on All Inputs", "£#,##0.00"), _
                                      New HdrTyp("Net VAT Paid or Received", "£#,##0.00"), _
                                      New HdrTyp("Total value of All Outputs", "£#,##0.00"), _
                                      New HdrTyp("Total value of All Inputs", "£#,##0.00"), _
                                      New HdrTyp("Total value of EC Supplies", "£#,##0.00"), _
                                      New HdrTyp("Total value of EC Acquisitions", "£#,##0.00")
                                     }

            Dim RngStr As String = ""
            XLApp = New Microsoft.Office.Interop.Excel.Application
            XLApp.SheetsInNewWorkbook = 1
            XLWorkBk = XLApp.Workbooks.Add
            xlWorkSht = XLWorkBk.Worksheets(1)
            xlWorkSht.Activate()

            For i = 0 To UBound(HdrAry)
                xlWorkSht.Cells(1, i + 1) = HdrAry(i).Capt
                RngStr = Split(xlWorkSht.Cells(1, i + 1).Address, "$")(1)
                If HdrAry(i).Frmt = "d" Then
                    xlWorkSht.Cells(1, i + 1).EntireColumn.NumberFormat = System.Globalization.CultureInfo.CurrentUICulture.DateTimeFormat.ShortDatePattern
                ElseIf HdrAry(i).Frmt <> "" Then
                    xlWorkSht.Cells(1, i + 1).EntireColumn.NumberFormat = HdrAry(i).Frmt
                End If
            Next

            For cnt = 0 To lstvw.Items.Count - 1
                With lstvw.Items(cnt)
                    Dim coName As String = .Text.Replace(vbCrLf, vbCr)
                    Dim vatRgNo As String = .SubItems(1).Text

                    xlWorkSht.Cells(cnt + 2, 1) = coName
                    xlWorkSht.Cells(cnt + 2, 2) = vatRgNo
                    ' Period dates are passed through FormatXD, and amounts through ToCurrency,
                    ' before being written under the matching date and currency column formats.
                    xlWorkSht.Cells(cnt + 2, 3) = FormatXD(.SubItems(2).Text)
                    xlWorkSht.Cells(cnt + 2, 4) = FormatXD(.SubItems(3).Text)
                    xlWorkSht.Cells(cnt + 2, 5) = ToCurrency(.SubItems(5).Text)
                    xlWorkSht.Cells(cnt + 2, 6) = ToCurrency(.SubItems(6).Text)
                    xlWorkSht.Cells(cnt + 2, 7) = ToCurrency(.SubItems(7).Text)
                    xlWorkSht.Cells(cnt + 2, 8) = ToCurrency(.SubItems(8).Text)
                    xlWorkSht.Cells(cnt + 2, 9) = ToCurrency(.SubItems(9).Text)
                    xlWorkSht.Cells(cnt + 2, 10) = ToCurrency(.SubItems(10).Text)
                    xlWorkSht.Cells(cnt + 2, 11) = ToCurrency(.SubItems(11).Text)
                    xlWorkSht.Cells(cnt + 2, 12) = ToCurrency(.SubItems(12).Text)
                    xlWorkSht.Cells(cnt + 2, 13) = ToCurrency(.SubItems(13).Text)
                End With
            Next

            xlWorkSht.Rows(1).Font.Bold = True

            xlWorkSht.Columns("A:" & RngStr).EntireColumn.AutoFit()

            XLWorkBk.Activate()
            XLApp.Visible = True
            lstvw.FindForm.Cursor = Cursors.Default
        Catch ex As Exception
            If xlWorkSht IsNot Nothing Then xlWorkSht = Nothing
            If XLWorkBk IsNot Nothing Then XLWorkBk.Close(False)
            If XLApp IsNot Nothing Then XLApp.Quit()
            lstvw.FindForm.Cursor = Cursors.Default
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' CSV counterpart of exportVATRetFromLV, with the same 13 captions and the same subitem
    ''' mapping, skipping subitem 4. Only the captions are taken from HdrTyp, because a CSV file
    ''' carries no number formats.
    ''' </summary>
    Public Sub exportVATRettoCSV(lstvw As ListView)
        Dim xWr As StreamWriter = Nothing

        Try
            Dim SFD As SaveFileDialog = New SaveFileDialog
            SFD.Filter = "CSV|*.csv"
            SFD.DefaultExt = ".csv"
            SFD.Title = "Save CSV File"
            SFD.FilterIndex = 1

            If SFD.ShowDialog = DialogResult.OK Then
                lstvw.FindForm.Cursor = Cursors.WaitCursor

                Dim HdrAry() As HdrTyp = {New HdrTyp("Company Name", ""), _
                                          New HdrTyp("VAT Registration No.", ""), _
                                          New HdrTyp("Period Start Date", "d"), _
                                          New HdrTyp("Period End Date", "d"), _
                                          New HdrTyp("VAT due on Outputs", "£#,##0.00"), _
                                          New HdrTyp("VAT due on EC Acquisitions", "£#,##0.00"), _
                                          New HdrTyp("Total VAT due", "£#,##0.00"), _
                                          New HdrTyp("VAT reclaimed on All Inputs", "£#,##0.00"), _
                                          New HdrTyp("Net VAT Paid or Received", "£#,##0.00"), _
                                          New HdrTyp("Total value of All Outputs", "£#,##0.00"), _
                                          New HdrTyp("Total value of All Inputs", "£#,##0.00"), _
                                          New HdrTyp("Total value of EC Supplies", "£#,##0.00"), _
                                          New HdrTyp("Total value of EC Acquisitions", "£#,##0.00")
                                         }

                xWr = New StreamWriter(SFD.FileName, False, System.Text.Encoding.Default)
                Dim tStr As String
                Dim ColCnt As Integer = lstvw.Columns.Count - 1

                tStr = ""
                For i = 0 To UBound(HdrAry)
                    If tStr <> "" Then tStr = tStr & My.Application.Culture.TextInfo.ListSeparator
                    tStr = tStr & """" & HdrAry(i).Capt & """"
                Next
                xWr.WriteLine(tStr)

                For cnt = 0 To lstvw.Items.Count - 1
                    With lstvw.Items(cnt)
                        ' Only the company name has its quotes doubled. All other fields are
                        ' inserted exactly as the ListView shows them.
                        Dim coName As String = .Text.Replace(vbCrLf, vbCr).Replace("""", """""")
                        Dim vatRgNo As String = .SubItems(1).Text
                        Dim builder As New System.Text.StringBuilder
                        ' Placeholder {0} is the list separator, repeated between fields.
                        ' Placeholders {1} to {13} are the values in heading order. Each doubled
                        ' quote in the VB literal is one quote character, so every field comes out
                        ' wrapped in quotes. With "," as the separator a line starts "Acme
                        ' Ltd","123456789",... The period dates pass through FormatDt first.
                        builder.AppendFormat("""{1}""{0}""{2}""{0}""{3}""{0}""{4}""{0}""{5}""{0}""{6}""{0}""{7}""{0}""{8}""{0}""{9}""{0}""{10}""{0}""{11}""{0}""{12}""{0}""{13}""", _
                                            My.Application.Culture.TextInfo.ListSeparator, coName, vatRgNo, _
                                            FormatDt(.SubItems(2).Text), FormatDt(.SubItems(3).Text), _
                                            .SubItems(5).Text, _
                                            .SubItems(6).Text, _
                                            .SubItems(7).Text, _
                                            .SubItems(8).Text, _
                                            .SubItems(9).Text, _
                                            .SubItems(10).Text, _
                                            .SubItems(11).Text, _
                                            .SubItems(12).Text, _
                                            .SubItems(13).Text)
                        xWr.WriteLine(builder.ToString)
                    End With
                Next
                xWr.Close()
                lstvw.FindForm.Cursor = Cursors.Default
            End If
        Catch ex As Exception
            ' As in the other CSV exports, a failure closes the writer, restores the cursor and
            ' shows the message rather than passing the exception on.
            If xWr IsNot Nothing Then xWr.Close()
            lstvw.FindForm.Cursor = Cursors.Default
            MsgBox(ex.Message)
        End Try
    End Sub

End Module
