' Stand-in for Microsoft Excel's Worksheet object (Microsoft.Office.Interop.Excel): the members
' VAT Pro calls, over an NPOI sheet, including Save As CSV and Unicode text.
Imports System.Globalization
Imports System.Text
Imports System.Text.RegularExpressions

Public Class Worksheet
    Private ReadOnly m_WB As Workbook
    Friend ReadOnly Sheet As ISheet

    Friend Sub New(WB As Workbook, S As ISheet)
        m_WB = WB
        Sheet = S
    End Sub

    Public ReadOnly Property Name As String
        Get
            Return Sheet.SheetName
        End Get
    End Property

    Public ReadOnly Property Parent As Workbook
        Get
            Return m_WB
        End Get
    End Property

    Friend ReadOnly Property MaxRows As Integer
        Get
            Return If(TypeOf m_WB.Book Is NPOI.HSSF.UserModel.HSSFWorkbook, 65536, 1048576)
        End Get
    End Property

    Friend ReadOnly Property MaxCols As Integer
        Get
            Return If(TypeOf m_WB.Book Is NPOI.HSSF.UserModel.HSSFWorkbook, 256, 16384)
        End Get
    End Property

    Public ReadOnly Property Cells As Range
        Get
            Return New Range(Me, 1, 1, MaxRows, MaxCols, RangeKind.Cells)
        End Get
    End Property

    Public ReadOnly Property Rows As Range
        Get
            Return New Range(Me, 1, 1, MaxRows, MaxCols, RangeKind.Rows)
        End Get
    End Property

    Public ReadOnly Property Columns As Range
        Get
            Return New Range(Me, 1, 1, MaxRows, MaxCols, RangeKind.Columns)
        End Get
    End Property

    ''' <summary>
    ''' An A1 address ("B2", "$A$1:$F$40", "A:H", "1:1") or a defined name; with Cell2, the range
    ''' from Cell1's top-left to Cell2's bottom-right.
    ''' </summary>
    Public ReadOnly Property Range(Cell1 As Object, Optional Cell2 As Object = Nothing) As Range
        Get
            Dim a As Range = Resolve(CStr(Cell1))
            If Cell2 Is Nothing Then Return a
            Dim b As Range = Resolve(CStr(Cell2))
            Return New Range(Me, Math.Min(a.R1, b.R1), Math.Min(a.C1, b.C1), Math.Max(a.R2, b.R2), Math.Max(a.C2, b.C2), RangeKind.Cells)
        End Get
    End Property

    Private Function Resolve(Ref As String) As Range
        Dim n As IName = m_WB.Book.GetName(Ref)
        If n Is Nothing Then
            Dim a() As Integer = ParseArea(Ref)
            If a Is Nothing Then Throw New System.Runtime.InteropServices.COMException("Method 'Range' of object '_Worksheet' failed")
            Return New Range(Me, a(0), a(1), a(2), a(3), RangeKind.Cells)
        End If
        ' RefersToFormula is "Sheet1!$B$2" or "'My sheet'!$B$2:$C$3".
        Dim f As String = n.RefersToFormula
        Dim p As Integer = f.LastIndexOf("!"c)
        Dim ws As Worksheet = Me
        If p >= 0 Then ws = m_WB.Worksheets(f.Substring(0, p).Trim("'"c).Replace("''", "'"))
        Return ws.Range(f.Substring(p + 1))
    End Function

    ''' <summary>Rows and columns (1-based: first row, first column, last row, last column) of an A1 address.</summary>
    Friend Function ParseArea(Ref As String) As Integer()
        Dim parts() As String = Ref.Replace("$", "").Split(":"c)
        If parts.Length > 2 Then Return Nothing
        Dim res(3) As Integer
        For i As Integer = 0 To parts.Length - 1
            Dim m As Match = Regex.Match(parts(i), "^([A-Za-z]{0,3})([0-9]{0,7})$")
            If Not m.Success OrElse parts(i) = "" Then Return Nothing
            Dim c As Integer = If(m.Groups(1).Value = "", If(i = 0, 1, MaxCols), ColNo(m.Groups(1).Value))
            Dim r As Integer = If(m.Groups(2).Value = "", If(i = 0, 1, MaxRows), CInt(m.Groups(2).Value))
            If parts.Length = 1 Then
                ' A lone "A" or "3" is not an address.
                If m.Groups(1).Value = "" OrElse m.Groups(2).Value = "" Then Return Nothing
                Return {r, c, r, c}
            End If
            res(i * 2) = r
            res(i * 2 + 1) = c
        Next
        Return res
    End Function

    Friend Shared Function ColNo(Letters As String) As Integer
        Dim n As Integer = 0
        For Each ch As Char In Letters.ToUpperInvariant()
            n = n * 26 + (AscW(ch) - 64)
        Next
        Return n
    End Function

    Friend Shared Function ColName(c As Integer) As String
        Dim s As String = ""
        While c > 0
            s = ChrW(65 + (c - 1) Mod 26) & s
            c = (c - 1) \ 26
        End While
        Return s
    End Function

    ''' <summary>From the first to the last cell in use; A1 on an empty sheet.</summary>
    Public ReadOnly Property UsedRange As Range
        Get
            Dim r1 As Integer = 0, r2 As Integer = 0, c1 As Integer = Integer.MaxValue, c2 As Integer = 0
            For r As Integer = Sheet.FirstRowNum To Sheet.LastRowNum
                Dim rw As IRow = Sheet.GetRow(r)
                If rw Is Nothing OrElse rw.LastCellNum <= 0 Then Continue For
                If r1 = 0 Then r1 = r + 1
                r2 = r + 1
                c1 = Math.Min(c1, rw.FirstCellNum + 1)
                c2 = Math.Max(c2, CInt(rw.LastCellNum))
            Next
            If r1 = 0 Then Return New Range(Me, 1, 1, 1, 1, RangeKind.Cells)
            Return New Range(Me, r1, c1, r2, c2, RangeKind.Cells)
        End Get
    End Property

    Public Sub Activate()
        [Select]()
    End Sub

    Public Sub [Select]()
        Dim i As Integer = m_WB.Book.GetSheetIndex(Sheet)
        m_WB.Book.SetActiveSheet(i)
        m_WB.Book.SetSelectedTab(i)
    End Sub

    ''' <summary>
    ''' xlCSV writes the used range as displayed, separated by the regional list separator when
    ''' Local is True (else a comma); xlUnicodeText writes UTF-16 with tabs. Any other format saves
    ''' the workbook.
    ''' </summary>
    Public Sub SaveAs(Filename As String, Optional FileFormat As Object = Nothing, Optional Local As Object = Nothing)
        Dim Sep As String, Enc As Encoding
        If FileFormat IsNot Nothing AndAlso CInt(FileFormat) = XlFileFormat.xlCSV Then
            Sep = If(Local IsNot Nothing AndAlso CBool(Local), CultureInfo.CurrentCulture.TextInfo.ListSeparator, ",")
            ' Excel writes the ANSI code page; UTF-8 is what text readers here expect.
            Enc = New UTF8Encoding(False)
        ElseIf FileFormat IsNot Nothing AndAlso CInt(FileFormat) = XlFileFormat.xlUnicodeText Then
            Sep = vbTab
            Enc = Encoding.Unicode
        Else
            m_WB.SaveAs(Filename)
            Exit Sub
        End If
        Dim u As Range = UsedRange
        Using w As New StreamWriter(Workbook.IOPath(Filename), False, Enc)
            For r As Integer = u.R1 To u.R2
                Dim f As New List(Of String)
                For c As Integer = u.C1 To u.C2
                    Dim t As String = m_WB.CellText(GetCell(r, c))
                    If t.Contains(Sep) OrElse t.Contains("""") OrElse t.Contains(vbCr) OrElse t.Contains(vbLf) Then t = """" & t.Replace("""", """""") & """"
                    f.Add(t)
                Next
                w.Write(String.Join(Sep, f) & vbCrLf)
            Next
        End Using
    End Sub

    ''' <summary>The cell at row r, column c (1-based), or Nothing if it doesn't exist.</summary>
    Friend Function GetCell(r As Integer, c As Integer) As ICell
        Dim rw As IRow = Sheet.GetRow(r - 1)
        If rw Is Nothing Then Return Nothing
        Return rw.GetCell(c - 1)
    End Function

    ''' <summary>The cell at row r, column c, made if needed with its row's or column's format.</summary>
    Friend Function MakeCell(r As Integer, c As Integer) As ICell
        Dim rw As IRow = If(Sheet.GetRow(r - 1), Sheet.CreateRow(r - 1))
        Dim cl As ICell = rw.GetCell(c - 1)
        If cl Is Nothing Then
            cl = rw.CreateCell(c - 1)
            Dim st As ICellStyle = If(rw.IsFormatted, rw.RowStyle, ColumnStyle(c))
            If st IsNot Nothing Then cl.CellStyle = st
        End If
        Return cl
    End Function

    ''' <summary>Column c's own format, or Nothing; NPOI throws for an .xlsx column sized but not formatted.</summary>
    Friend Function ColumnStyle(c As Integer) As ICellStyle
        Try
            Return Sheet.GetColumnStyle(c - 1)
        Catch ex As InvalidOperationException
            Return Nothing
        End Try
    End Function
End Class
