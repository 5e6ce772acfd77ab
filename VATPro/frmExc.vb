' Dialog around the lvExcs list. Load attaches a column sorter that ColumnClick then drives.
' SetWid switches between a narrow and a wide layout. The export button copies the headers and
' rows into a new, visible Excel workbook through late-bound automation.
Imports HSDVATControls

Friend Class frmExc
	''' <summary>
	''' Created in Load and read by ColumnClick, so it is Nothing until the form has loaded.
	''' </summary>
	Dim lvwColumnSorter As ListViewColumnSorter

    ''' <summary>
    ''' W selects the wide layout, which widens both the form and the first column by 200 pixels.
    ''' </summary>
    Public Sub SetWid(Optional W As Boolean = False)
		If W Then
			Me.Width = 681
			lvExcs.Columns(0).Width = 267
		Else
			Me.Width = 481
			lvExcs.Columns(0).Width = 67
		End If
	End Sub

    Private Sub lvExcs_ColumnClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lvExcs.ColumnClick
        ' Determine whether the column is the same as the last column clicked.
        If e.Column = lvwColumnSorter.SortColumn Then
            ' Reverse the current sort direction for this column.
            If lvwColumnSorter.Order = System.Windows.Forms.SortOrder.Ascending Then
                lvwColumnSorter.Order = System.Windows.Forms.SortOrder.Descending
            Else
                lvwColumnSorter.Order = System.Windows.Forms.SortOrder.Ascending
            End If
        Else
            ' Set the column number that is to be sorted; default to ascending.
            lvwColumnSorter.SortColumn = e.Column
            lvwColumnSorter.Order = System.Windows.Forms.SortOrder.Ascending
        End If
        ' Perform the sort with these new sort options.
        lvExcs.Sort()
    End Sub

    Private Sub ExportToExcelBtn_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ExportToExcelBtn.Click
        exportToExcel((lvExcs))
    End Sub

    ''' <summary>
    ''' Headers go to row 1 and each item to the next row. The ListView's own texts are rewritten
    ''' too, turning CRLF into CR before they are copied.
    ''' </summary>
    Public Sub exportToExcel(ByVal lstvw As ListView)

        Dim objXL As Object
        Dim objBook As Object
        Dim objSheet As Object

        Dim i, j As Integer
        Dim sColsTitle As String = ""

        objXL = CreateObject("Excel.Application")
        objXL.SheetsInNewWorkbook = 1
        objBook = objXL.Workbooks.Add
        objSheet = objBook.Worksheets(1)
        objSheet.Activate()

        For i = 0 To lstvw.Columns.Count - 1
            lstvw.Columns(i).Text = lstvw.Columns(i).Text.Replace(vbCrLf, vbCr)
            objSheet.Cells(1, i + 1) = lstvw.Columns(i).Text
            ' Address gives a form like $C$1, and the piece after the first $ is the column
            ' letters; after the loop this holds the last header column for AutoFit.
            sColsTitle = Split(objSheet.Cells(1, i + 1).Address, "$")(1)
        Next i

        For j = 0 To lstvw.Items.Count - 1
            lstvw.Items(j).Text = lstvw.Items(j).Text.Replace(vbCrLf, vbCr)
            ' The leading apostrophe makes Excel store the first column as text, so values such as
            ' numbers with leading zeros are not converted.
            objSheet.Cells(j + 2, 1) = "'" & lstvw.Items(j).Text
            For i = 1 To lstvw.Items(j).SubItems.Count - 1
                lstvw.Items(j).SubItems(i).Text = lstvw.Items(j).SubItems(i).Text.Replace(vbCrLf, vbCr)
                objSheet.Cells(j + 2, i + 1) = lstvw.Items(j).SubItems(i).Text
            Next i
        Next j

        objSheet.Rows(1).Font.Bold = True
        objSheet.Columns("A:" & sColsTitle).EntireColumn.AutoFit()

        objBook.Activate()

        objXL.Visible = True

    End Sub

    ''' <summary>
    ''' Maps a column number to letters, with 1 giving A and 26 giving Z. For 28, 28 \ 26 = 1 gives
    ''' A and ((28 - 1) Mod 26) + 1 = 2 gives B, so the result is AB; 0 gives "".
    ''' </summary>
    Private Function GetCol(ByRef i As Short) As String

        Select Case Math.Abs(i)
            Case 1 To 26
                GetCol = Chr(64 + Math.Abs(i))
            Case Is > 26
                GetCol = GetCol(Math.Abs(i \ 26)) & Chr(64 + (((Math.Abs(i) - 1) Mod 26) + 1))
            Case Else
                GetCol = ""
        End Select

    End Function

    Private Sub OkBtn_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OkBtn.Click
        Me.Close()
    End Sub

    Private Sub frmExc_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Create an instance of a ListView column sorter and assign it 
        ' to the ListView control.
        lvwColumnSorter = New ListViewColumnSorter
        ' Once set, the ListView orders its items through this sorter whenever Sort is called.
        Me.lvExcs.ListViewItemSorter = lvwColumnSorter
    End Sub

End Class
