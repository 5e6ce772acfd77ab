' Copies a ListView's headers and rows into a new Excel workbook and then shows Excel to the user.
' exportToExcel takes one format code per column in frmts. It uses each code twice: to set that
' column's Excel number format, and to decide whether each cell is written as an ISO date, a
' two-decimal number or forced text. DecToPenceString and HdrTyp are small helpers and share no
' state with the export.
Imports LandaVio.HSDVAT_XML_Data
Imports GP = LandaVio.GlobalProcs
Imports Microsoft.Office.Interop
Imports System.Globalization

Module Export


    ''' <summary>
    ''' frmts must have an entry for every ListView column, because both loops index it by column.
    ''' </summary>
    Public Sub exportToExcel(ByVal lstvw As ListView, ByVal frmts() As String)
        ''' <summary>Will export the Listview to Excel and Format the Columns</summary>

        Dim objXLApp As Excel.Application
        Dim ExcelWrkBk As Excel.Workbook
        Dim objSheet As Excel.Worksheet
        Dim itm As Integer
        Dim col As Integer
        Dim lastcol As String
        Dim cCurr As Decimal
        Try

            lstvw.FindForm.Cursor = Cursors.WaitCursor
            lastcol = ""
            objXLApp = New Excel.Application
            objXLApp.SheetsInNewWorkbook = 1
            ExcelWrkBk = objXLApp.Workbooks.Add
            objSheet = ExcelWrkBk.Worksheets(1)
            objSheet.Activate()

            'Populate data and header
            For col = 0 To lstvw.Columns.Count - 1
                ' The line-break replacement is written back into the ListView itself, so the
                ' control's header captions change as a side effect of exporting.
                lstvw.Columns(col).Text = lstvw.Columns(col).Text.Replace(vbCrLf, Chr(13))
                objSheet.Cells(1, col + 1) = lstvw.Columns(col).Text
                ' Address returns a value such as "$C$1", which splits on "$" into "", "C", "1",
                ' so index 1 gives the column letter later used to autofit A:C.
                lastcol = Split(objSheet.Cells(1, col + 1).Address, "$")(1)


                ' "d" and "G" are .NET standard format letters that Excel does not understand, so
                ' they are turned into the current UI culture's short date pattern, with the time
                ' added for "G".
                If frmts(col) = "d" Then
                    objSheet.Cells(1, col + 1).EntireColumn.NumberFormat = CultureInfo.CurrentUICulture.DateTimeFormat.ShortDatePattern
                ElseIf frmts(col) = "G" Then
                    objSheet.Cells(1, col + 1).EntireColumn.NumberFormat = CultureInfo.CurrentUICulture.DateTimeFormat.ShortDatePattern & " HH:mm:ss"
                ElseIf frmts(col) <> "" Then
                    objSheet.Cells(1, col + 1).EntireColumn.NumberFormat = frmts(col)
                End If

            Next

            'Populate data 
            For itm = 0 To lstvw.Items.Count - 1
                ' col holds the sheet row here, not a column: row 1 is the header, so item 0 goes
                ' to row 2.
                col = itm + 2
                Dim Dte As DateTime
                lstvw.Items(itm).Text = lstvw.Items(itm).Text.Replace(vbCrLf, Chr(13))
                Dim txt As String = lstvw.Items(itm).Text

                ' Dates are written as ISO text so Excel parses them the same way in any locale,
                ' and the column's NumberFormat then controls how they are shown. Text that does
                ' not parse falls through to the forced-text branch.
                If (frmts(0) = "yyyy-MM-dd" Or frmts(0) = "dd/MM/yyyy" Or frmts(0) = "MM/dd/yyyy" Or frmts(0) = "d") AndAlso DateTime.TryParse(txt, Dte) Then
                    objSheet.Cells(col, 1) = Format(Dte, "yyyy-MM-dd") 'ISO-8601 format
                ElseIf frmts(0) = "G" AndAlso DateTime.TryParse(txt, Dte) Then
                    objSheet.Cells(col, 1) = Format(Dte, "yyyy-MM-dd HH:mm:ss") 'ISO-8601 format
                ElseIf frmts(0) = "MM/dd/yyyy HH:mm:ss" AndAlso DateTime.TryParse(txt, Dte) Then
                    objSheet.Cells(col, 1) = Format(Dte, "yyyy-MM-dd HH:mm:ss") 'ISO-8601 format
                ElseIf frmts(0) = "dd/MM/yyyy HH:mm:ss" AndAlso DateTime.TryParse(txt, Dte) Then
                    objSheet.Cells(col, 1) = Format(Dte, "yyyy-MM-dd HH:mm:ss") 'ISO-8601 format
                ElseIf frmts(0) = "0.00" OrElse frmts(0) = "#,##0.00" OrElse frmts(0) = "£0.00" OrElse frmts(0) = "£#,##0.00" Then
                    If LandaVio.GlobalProcs.TryParseCurr(txt, cCurr) Then
                        objSheet.Cells(col, 1) = Format(cCurr, "0.00")
                    Else
                        ' The leading apostrophe makes Excel store the value as literal text
                        ' instead of converting it to a number or date.
                        objSheet.Cells(col, 1) = "'" & txt 'incase the field Is considered as data 
                    End If
                Else
                    objSheet.Cells(col, 1) = "'" & txt 'incase the field Is considered as data 
                End If

                ' Subitem 0 is the item text handled above, so this starts at 1. Math.Min skips
                ' subitems beyond the column count and stops early when a row has fewer subitems.
                ' For example, with 5 columns and 3 subitems, i runs 1 to 2.
                For i As Integer = 1 To Math.Min(lstvw.Items(itm).SubItems.Count() - 1, lstvw.Columns.Count() - 1)
                    lstvw.Items(itm).SubItems(i).Text = lstvw.Items(itm).SubItems(i).Text.Replace(vbCrLf, Chr(13))
                    txt = lstvw.Items(itm).SubItems(i).Text
                    If (frmts(i) = "yyyy-MM-dd" Or frmts(i) = "dd/MM/yyyy" Or frmts(i) = "MM/dd/yyyy" Or frmts(i) = "d") AndAlso DateTime.TryParse(txt, Dte) Then
                        objSheet.Cells(col, i + 1) = Format(Dte, "yyyy-MM-dd")  'ISO-8601 format
                    ElseIf frmts(i) = "G" AndAlso DateTime.TryParse(txt, Dte) Then
                        objSheet.Cells(col, i + 1) = Format(Dte, "yyyy-MM-dd HH:mm:ss") 'ISO-8601 format
                    ElseIf frmts(i) = "MM/dd/yyyy HH:mm:ss" AndAlso DateTime.TryParse(txt, Dte) Then
                        objSheet.Cells(col, i + 1) = Format(Dte, "yyyy-MM-dd HH:mm:ss") 'ISO-8601 format
                    ElseIf frmts(i) = "dd/MM/yyyy HH:mm:ss" AndAlso DateTime.TryParse(txt, Dte) Then
                        objSheet.Cells(col, i + 1) = Format(Dte, "yyyy-MM-dd HH:mm:ss") 'ISO-8601 format
                    ElseIf frmts(i) = "0.00" OrElse frmts(i) = "#,##0.00" OrElse frmts(i) = "£0.00" OrElse frmts(i) = "£#,##0.00" Then
                        If LandaVio.GlobalProcs.TryParseCurr(txt, cCurr) Then
                            objSheet.Cells(col, i + 1) = Format(cCurr, "0.00")
                            ' Skips the text fallback below once the currency value has been
                            ' written.
                            Continue For
                        End If
                        objSheet.Cells(col, i + 1) = "'" & txt 'incase the field is considered as data 
                    Else
                        objSheet.Cells(col, i + 1) = "'" & txt 'incase the field is considered as data 
                    End If
                Next
            Next

            objSheet.Rows(1).Font.Bold = True
            objSheet.Columns("A" & ":" & lastcol).EntireColumn.AutoFit()

            ExcelWrkBk.Activate()

            objXLApp.Visible = True

            lstvw.FindForm.Cursor = Cursors.Default

        Catch ex As Exception
            ' On any failure the workbook is closed without saving and Excel is quit, so no hidden
            ' Excel instance is left running. The cursor is then restored and the exception is
            ' rethrown to the caller.
            If Not objSheet Is Nothing Then objSheet = Nothing
            If Not ExcelWrkBk Is Nothing Then ExcelWrkBk.Close(False)
            If Not objXLApp Is Nothing Then objXLApp.Quit()
            lstvw.FindForm.Cursor = Cursors.Default
            Throw ex
        End Try
    End Sub


    Public Function DecToPenceString(ByVal D As Decimal) As String
        ' The value is first fixed to two decimals, for example 12.5 becomes "12.50", before
        ' GP.ConvertToPenceString converts it.
        Return GP.ConvertToPenceString(Format(D, "0.00"))
    End Function

    ''' <summary>
    ''' HdrTyp holds two strings, Capt and Frmt, which are set together by its constructor.
    ''' </summary>
    Public Class HdrTyp
        Public Capt As String
        Public Frmt As String
        Public Sub New(fCapt As String, fFrmt As String)
            Capt = fCapt
            Frmt = fFrmt
        End Sub
    End Class

End Module
