' Stand-in for Microsoft Excel's Range and Font objects (Microsoft.Office.Interop.Excel): the
' members VAT Pro calls, over NPOI cells, with Excel's conversion of assigned text (a leading
' apostrophe keeps text, ISO dates become dates, numeric text becomes numbers).
Imports System.Globalization

Friend Enum RangeKind
    Cells
    Rows
    Columns
End Enum

Public Class Range
    Friend ReadOnly WS As Worksheet
    Friend ReadOnly R1 As Integer, C1 As Integer, R2 As Integer, C2 As Integer
    ' Whether Item and Count go by cell, by row or by column.
    Private ReadOnly m_Kind As RangeKind

    Friend Sub New(Sheet As Worksheet, FirstRow As Integer, FirstCol As Integer, LastRow As Integer, LastCol As Integer, Kind As RangeKind)
        WS = Sheet
        R1 = FirstRow : C1 = FirstCol : R2 = LastRow : C2 = LastCol
        m_Kind = Kind
    End Sub

    Private ReadOnly Property WholeColumns As Boolean
        Get
            Return R1 = 1 AndAlso R2 = WS.MaxRows
        End Get
    End Property

    Private ReadOnly Property WholeRows As Boolean
        Get
            Return C1 = 1 AndAlso C2 = WS.MaxCols
        End Get
    End Property

    ''' <summary>
    ''' (row, column) gives that cell, counted from the range's top-left. One index gives the n-th
    ''' row of Rows, the n-th column (or columns "A:H") of Columns, the n-th cell of other ranges.
    ''' Setting it sets that cell's value.
    ''' </summary>
    Default Public Property Item(RowIndex As Object, Optional ColumnIndex As Object = Nothing) As Object
        Get
            If ColumnIndex IsNot Nothing Then
                Dim r As Integer = R1 + CInt(RowIndex) - 1, c As Integer = C1 + CInt(ColumnIndex) - 1
                Return New Range(WS, r, c, r, c, RangeKind.Cells)
            End If
            Select Case m_Kind
                Case RangeKind.Rows
                    Dim r As Integer = R1 + CInt(RowIndex) - 1
                    Return New Range(WS, r, C1, r, C2, RangeKind.Rows)
                Case RangeKind.Columns
                    If TypeOf RowIndex Is String Then
                        Dim a() As Integer = WS.ParseArea(If(CStr(RowIndex).Contains(":"), CStr(RowIndex), RowIndex & ":" & RowIndex))
                        Return New Range(WS, R1, C1 + a(1) - 1, R2, C1 + a(3) - 1, RangeKind.Columns)
                    End If
                    Dim c As Integer = C1 + CInt(RowIndex) - 1
                    Return New Range(WS, R1, c, R2, c, RangeKind.Columns)
                Case Else
                    Dim w As Integer = C2 - C1 + 1, n As Integer = CInt(RowIndex) - 1
                    Dim r As Integer = R1 + n \ w, c As Integer = C1 + n Mod w
                    Return New Range(WS, r, c, r, c, RangeKind.Cells)
            End Select
        End Get
        Set(value As Object)
            CType(Item(RowIndex, ColumnIndex), Range).Value = value
        End Set
    End Property

    Public ReadOnly Property Row As Integer
        Get
            Return R1
        End Get
    End Property

    Public ReadOnly Property Column As Integer
        Get
            Return C1
        End Get
    End Property

    Public ReadOnly Property Count As Integer
        Get
            Select Case m_Kind
                Case RangeKind.Rows : Return R2 - R1 + 1
                Case RangeKind.Columns : Return C2 - C1 + 1
                Case Else : Return (R2 - R1 + 1) * (C2 - C1 + 1)
            End Select
        End Get
    End Property

    Public ReadOnly Property Cells As Range
        Get
            Return New Range(WS, R1, C1, R2, C2, RangeKind.Cells)
        End Get
    End Property

    Public ReadOnly Property Rows As Range
        Get
            Return New Range(WS, R1, C1, R2, C2, RangeKind.Rows)
        End Get
    End Property

    Public ReadOnly Property Columns As Range
        Get
            Return New Range(WS, R1, C1, R2, C2, RangeKind.Columns)
        End Get
    End Property

    Public ReadOnly Property EntireColumn As Range
        Get
            Return New Range(WS, 1, C1, WS.MaxRows, C2, RangeKind.Columns)
        End Get
    End Property

    Public ReadOnly Property EntireRow As Range
        Get
            Return New Range(WS, R1, 1, R2, WS.MaxCols, RangeKind.Rows)
        End Get
    End Property

    Public ReadOnly Property Offset(Optional RowOffset As Object = 0, Optional ColumnOffset As Object = 0) As Range
        Get
            Dim dr As Integer = CInt(RowOffset), dc As Integer = CInt(ColumnOffset)
            Return New Range(WS, R1 + dr, C1 + dc, R2 + dr, C2 + dc, m_Kind)
        End Get
    End Property

    ''' <summary>"$A$1", "$A$1:$F$40", whole columns "$A:$H", whole rows "$1:$1".</summary>
    Public ReadOnly Property Address(Optional RowAbsolute As Object = True, Optional ColumnAbsolute As Object = True, Optional ReferenceStyle As Object = XlReferenceStyle.xlA1) As String
        Get
            Dim rs As String = If(CBool(RowAbsolute), "$", ""), cs As String = If(CBool(ColumnAbsolute), "$", "")
            If WholeRows Then Return rs & R1 & ":" & rs & R2
            If WholeColumns Then Return cs & Worksheet.ColName(C1) & ":" & cs & Worksheet.ColName(C2)
            Dim a As String = cs & Worksheet.ColName(C1) & rs & R1
            If R1 = R2 AndAlso C1 = C2 Then Return a
            Return a & ":" & cs & Worksheet.ColName(C2) & rs & R2
        End Get
    End Property

    ''' <summary>The top-left cell as displayed, through its number format.</summary>
    Public ReadOnly Property Text As Object
        Get
            Return WS.Parent.CellText(WS.GetCell(R1, C1))
        End Get
    End Property

    ''' <summary>
    ''' The top-left cell's value: Double, Date (date-formatted numbers), String, Boolean, or Nothing
    ''' when empty. Setting it sets every cell of the range.
    ''' </summary>
    Public Property Value As Object
        Get
            Dim c As ICell = WS.GetCell(R1, C1)
            If c Is Nothing Then Return Nothing
            Dim t As CellType = c.CellType
            If t = CellType.Formula Then
                Dim v As CellValue = WS.Parent.Evaluator.Evaluate(c)
                Select Case v.CellType
                    Case CellType.Numeric
                        If DateUtil.IsCellDateFormatted(c) Then Return DateUtil.GetJavaDate(v.NumberValue)
                        Return v.NumberValue
                    Case CellType.String : Return v.StringValue
                    Case CellType.Boolean : Return v.BooleanValue
                    Case Else : Return WS.Parent.CellText(c)
                End Select
            End If
            Select Case t
                Case CellType.Numeric
                    If DateUtil.IsCellDateFormatted(c) Then Return c.DateCellValue
                    Return c.NumericCellValue
                Case CellType.String : Return c.StringCellValue
                Case CellType.Boolean : Return c.BooleanCellValue
                Case CellType.Blank : Return Nothing
                Case Else : Return WS.Parent.CellText(c)
            End Select
        End Get
        Set(value As Object)
            For Each c As ICell In EachCell(True)
                SetValue(c, value)
            Next
            WS.Parent.Changed()
        End Set
    End Property

    ''' <summary>Text starting with "=" becomes a formula; other values are set as Value.</summary>
    Public WriteOnly Property Formula As Object
        Set(value As Object)
            Me.Value = value
        End Set
    End Property

    Public Property NumberFormat As Object
        Get
            Dim c As ICell = WS.GetCell(R1, C1)
            If c Is Nothing Then Return "General"
            Return c.CellStyle.GetDataFormatString()
        End Get
        Set(value As Object)
            Restyle(CStr(value), Nothing)
        End Set
    End Property

    Public ReadOnly Property Font As Font
        Get
            Return New Font(Me)
        End Get
    End Property

    Public WriteOnly Property MergeCells As Object
        Set(value As Object)
            If CBool(value) Then
                WS.Sheet.AddMergedRegion(New NPOI.SS.Util.CellRangeAddress(R1 - 1, R2 - 1, C1 - 1, C2 - 1))
                WS.Parent.Changed()
            End If
        End Set
    End Property

    ''' <summary>Widens columns (or resets the height of rows) to fit their contents.</summary>
    Public Sub AutoFit()
        If m_Kind = RangeKind.Rows Then
            For r As Integer = R1 To Math.Min(R2, WS.Sheet.LastRowNum + 1)
                Dim rw As IRow = WS.Sheet.GetRow(r - 1)
                If rw IsNot Nothing Then rw.Height = -1
            Next
        Else
            Dim last As Integer = C2
            If WholeRows Then last = WS.UsedRange.C2
            For c As Integer = C1 To last
                WS.Sheet.AutoSizeColumn(c - 1)
            Next
        End If
        WS.Parent.Changed()
    End Sub

    ''' <summary>
    ''' The first cell whose text contains What, ignoring case, row by row from the cell after the
    ''' top-left one, the top-left one last; Nothing if there is none.
    ''' </summary>
    Public Function Find(What As Object) As Range
        Dim s As String = CStr(What)
        Dim first As Boolean = False
        For Each c As ICell In EachCell(False)
            If WS.Parent.CellText(c).IndexOf(s, StringComparison.CurrentCultureIgnoreCase) >= 0 Then
                If c.RowIndex + 1 = R1 AndAlso c.ColumnIndex + 1 = C1 Then
                    first = True
                Else
                    Return New Range(WS, c.RowIndex + 1, c.ColumnIndex + 1, c.RowIndex + 1, c.ColumnIndex + 1, RangeKind.Cells)
                End If
            End If
        Next
        If first Then Return New Range(WS, R1, C1, R1, C1, RangeKind.Cells)
        Return Nothing
    End Function

    Public Sub [Select]()
        WS.Sheet.SetActiveCell(R1 - 1, C1 - 1)
    End Sub

    ''' <summary>
    ''' Gives the range's number format and/or boldness to its cells, and to cells made later in a
    ''' whole row or column.
    ''' </summary>
    Friend Sub Restyle(Fmt As String, Bold As Boolean?)
        Dim wb As Workbook = WS.Parent
        For Each c As ICell In EachCell(True)
            c.CellStyle = wb.DerivedStyle(c.CellStyle, Fmt, Bold)
        Next
        If WholeColumns AndAlso Not WholeRows Then
            For c As Integer = C1 To C2
                WS.Sheet.SetDefaultColumnStyle(c - 1, wb.DerivedStyle(WS.ColumnStyle(c), Fmt, Bold))
            Next
        ElseIf WholeRows AndAlso Not WholeColumns Then
            For r As Integer = R1 To R2
                Dim rw As IRow = If(WS.Sheet.GetRow(r - 1), WS.Sheet.CreateRow(r - 1))
                rw.RowStyle = wb.DerivedStyle(If(rw.IsFormatted, rw.RowStyle, Nothing), Fmt, Bold)
            Next
        End If
        wb.Changed()
    End Sub

    ''' <summary>
    ''' The range's cells row by row. Whole rows or columns give only the cells that exist; other
    ''' ranges give every cell, made if MakeAll is True.
    ''' </summary>
    Private Function EachCell(MakeAll As Boolean) As List(Of ICell)
        Dim res As New List(Of ICell)
        Dim lastRow As Integer = Math.Min(R2, WS.Sheet.LastRowNum + 1)
        Dim sparse As Boolean = WholeRows OrElse WholeColumns OrElse Not MakeAll
        For r As Integer = R1 To If(sparse, lastRow, R2)
            If sparse Then
                Dim rw As IRow = WS.Sheet.GetRow(r - 1)
                If rw Is Nothing OrElse rw.LastCellNum <= 0 Then Continue For
                For c As Integer = Math.Max(C1, rw.FirstCellNum + 1) To Math.Min(C2, CInt(rw.LastCellNum))
                    Dim cl As ICell = rw.GetCell(c - 1)
                    If cl IsNot Nothing Then res.Add(cl)
                Next
            Else
                For c As Integer = C1 To C2
                    res.Add(WS.MakeCell(r, c))
                Next
            End If
        Next
        Return res
    End Function

    ''' <summary>Sets a cell as Excel does when a value is assigned through its object model.</summary>
    Private Sub SetValue(c As ICell, v As Object)
        If v Is Nothing OrElse TypeOf v Is DBNull OrElse (TypeOf v Is String AndAlso CStr(v) = "") Then
            c.SetCellType(CellType.Blank)
        ElseIf TypeOf v Is String Then
            Dim s As String = CStr(v), d As Date, n As Double
            If s.StartsWith("'") Then
                c.SetCellValue(s.Substring(1))
            ElseIf s.StartsWith("=") Then
                c.SetCellFormula(s.Substring(1))
            ElseIf Date.TryParseExact(s, {"yyyy-MM-dd", "yyyy-MM-dd HH:mm:ss"}, CultureInfo.InvariantCulture, DateTimeStyles.None, d) Then
                SetDate(c, d)
            ElseIf s.Any(AddressOf Char.IsDigit) AndAlso Double.TryParse(s, NumberStyles.Float Or NumberStyles.AllowThousands, CultureInfo.CurrentCulture, n) Then
                c.SetCellValue(n)
            Else
                c.SetCellValue(s)
            End If
        ElseIf TypeOf v Is Date Then
            SetDate(c, CDate(v))
        ElseIf TypeOf v Is Boolean Then
            c.SetCellValue(CBool(v))
        ElseIf IsNumeric(v) Then
            c.SetCellValue(Convert.ToDouble(v))
        Else
            c.SetCellValue(v.ToString())
        End If
    End Sub

    ''' <summary>A date in a cell with no number format is shown as a short date (and time, if any).</summary>
    Private Sub SetDate(c As ICell, d As Date)
        c.SetCellValue(d)
        If c.CellStyle.DataFormat = 0 Then
            Dim f As String = CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern
            If d.TimeOfDay <> TimeSpan.Zero Then f &= " hh:mm:ss"
            c.CellStyle = WS.Parent.DerivedStyle(c.CellStyle, f, Nothing)
        End If
    End Sub
End Class

Public Class Font
    Private ReadOnly m_Range As Range

    Friend Sub New(R As Range)
        m_Range = R
    End Sub

    Public WriteOnly Property Bold As Object
        Set(value As Object)
            m_Range.Restyle(Nothing, CBool(value))
        End Set
    End Property
End Class
