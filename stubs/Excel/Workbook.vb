' Stand-in for Microsoft Excel's Workbook, Sheets, Names and Name objects
' (Microsoft.Office.Interop.Excel): the members VAT Pro calls, over an NPOI workbook (.xls or .xlsx).
Imports System.Globalization
Imports System.Runtime.InteropServices

Public Class Workbook
    Private ReadOnly m_App As Application
    Private m_Book As IWorkbook
    Private m_FullName As String
    ' The file the workbook was opened from or last saved to; Nothing for a new, unsaved one.
    Private m_File As String
    Private ReadOnly m_BaseName As String
    Private m_Saved As Boolean = True
    Private m_Closed As Boolean = False
    Private ReadOnly m_Sheets As Sheets
    Private ReadOnly m_Styles As New Dictionary(Of String, ICellStyle)
    Private m_Evaluator As IFormulaEvaluator

    Public Event BeforeClose(ByRef Cancel As Boolean)
    Public Event BeforeSave(SaveAsUI As Boolean, ByRef Cancel As Boolean)

    ''' <summary>
    ''' File with no BaseName opens that file; File with a BaseName is a template for a new workbook;
    ''' no File gives a blank workbook with the application's SheetsInNewWorkbook sheets.
    ''' </summary>
    Friend Sub New(App As Application, File As String, BaseName As String)
        m_App = App
        m_BaseName = BaseName
        If File Is Nothing Then
            m_Book = New NPOI.XSSF.UserModel.XSSFWorkbook()
            For i As Integer = 1 To Math.Max(1, App.SheetsInNewWorkbook)
                m_Book.CreateSheet("Sheet" & i)
            Next
        ElseIf Path.GetExtension(File).ToUpperInvariant() = ".XML" Then
            m_Book = XmlTable(IOPath(File))
        Else
            ' Read into memory, so the file is not held open and can be moved or rewritten.
            Using ms As New MemoryStream(IO.File.ReadAllBytes(IOPath(File)))
                m_Book = WorkbookFactory.Create(ms)
            End Using
        End If
        If BaseName Is Nothing Then
            m_File = File
            m_FullName = File
        Else
            m_FullName = BaseName & "1"
        End If
        m_Sheets = New Sheets(Me)
    End Sub

    ''' <summary>
    ''' An XML data file opens as Excel lays it out as a table: one sheet named after the file, a
    ''' column for each attribute and each element holding text (headed by its name), its values down
    ''' the rows below.
    ''' </summary>
    Private Shared Function XmlTable(File As String) As IWorkbook
        Dim book As New NPOI.XSSF.UserModel.XSSFWorkbook()
        Dim sh As ISheet = book.CreateSheet(Path.GetFileNameWithoutExtension(File))
        Dim cols As New List(Of String)
        Dim rows As New List(Of Integer)
        For Each e As XElement In XDocument.Load(File).Descendants().Where(Function(x) Not x.HasElements)
            For Each v In e.Attributes().Where(Function(a) Not a.IsNamespaceDeclaration).Select(Function(a) Tuple.Create(a.Name.LocalName, a.Value)).Concat({Tuple.Create(e.Name.LocalName, e.Value)})
                Dim c As Integer = cols.IndexOf(v.Item1)
                If c < 0 Then
                    c = cols.Count : cols.Add(v.Item1) : rows.Add(0)
                    Dim h As IRow = If(sh.GetRow(0), sh.CreateRow(0))
                    h.CreateCell(c).SetCellValue(v.Item1)
                End If
                rows(c) += 1
                Dim r As IRow = If(sh.GetRow(rows(c)), sh.CreateRow(rows(c)))
                r.CreateCell(c).SetCellValue(v.Item2)
            Next
        Next
        Return book
    End Function

    ''' <summary>Excel's paths use backslashes; this is the same path for the local file system.</summary>
    Friend Shared Function IOPath(F As String) As String
        Return F.Replace("\"c, Path.DirectorySeparatorChar)
    End Function

    Friend ReadOnly Property Book As IWorkbook
        Get
            Return m_Book
        End Get
    End Property

    Public ReadOnly Property Application As Application
        Get
            Return m_App
        End Get
    End Property

    Public ReadOnly Property FullName As String
        Get
            Return m_FullName
        End Get
    End Property

    ''' <summary>False once anything has been changed through these objects since the last save.</summary>
    Public Property Saved As Boolean
        Get
            Return m_Saved
        End Get
        Set(value As Boolean)
            m_Saved = value
        End Set
    End Property

    Public ReadOnly Property Worksheets As Sheets
        Get
            Return m_Sheets
        End Get
    End Property

    Public ReadOnly Property Sheets As Sheets
        Get
            Return m_Sheets
        End Get
    End Property

    Public ReadOnly Property Names As Names
        Get
            Return New Names(Me)
        End Get
    End Property

    Public Sub Activate()
        m_App.ActiveWorkbook = Me
    End Sub

    ''' <summary>
    ''' Writes the workbook to its file only if it was changed through these objects, so edits the
    ''' user made to the file meanwhile are kept. A new workbook goes to the output folder.
    ''' </summary>
    Public Sub Save()
        If Cancelled(False) Then Exit Sub
        If m_File Is Nothing Then
            WriteTo(FreeOutputFile())
        ElseIf Not m_Saved Then
            WriteTo(m_File)
        End If
    End Sub

    ''' <summary>Saves to Filename in the workbook's own format (.xls or .xlsx), whatever the extension.</summary>
    Public Sub SaveAs(Filename As String)
        If Cancelled(False) Then Exit Sub
        WriteTo(Filename)
    End Sub

    Public Sub Close(Optional SaveChanges As Object = Nothing)
        If m_Closed Then Exit Sub
        If m_App.EnableEvents Then
            Dim Cancel As Boolean = False
            RaiseEvent BeforeClose(Cancel)
            If Cancel Then Exit Sub
        End If
        If SaveChanges IsNot Nothing AndAlso CBool(SaveChanges) AndAlso Not m_Saved Then Save()
        m_Closed = True
        m_App.Workbooks.Remove(Me)
    End Sub

    Private Function Cancelled(SaveAsUI As Boolean) As Boolean
        Dim Cancel As Boolean = False
        If m_App.EnableEvents Then RaiseEvent BeforeSave(SaveAsUI, Cancel)
        Return Cancel
    End Function

    Private Sub WriteTo(F As String)
        Using fs As New FileStream(IOPath(F), FileMode.Create, FileAccess.Write)
            m_Book.Write(fs)
        End Using
        m_File = F
        m_FullName = F
        m_Saved = True
    End Sub

    ''' <summary>The first free "&lt;name&gt;&lt;n&gt;.xlsx" (or .xls) in the output folder.</summary>
    Private Function FreeOutputFile() As String
        Dim ext As String = If(TypeOf m_Book Is NPOI.HSSF.UserModel.HSSFWorkbook, ".xls", ".xlsx")
        Dim n As Integer = 1
        Dim f As String
        Do
            f = Path.Combine(Application.OutputFolder, m_BaseName & n & ext)
            n += 1
        Loop While IO.File.Exists(f)
        Return f
    End Function

    ''' <summary>Shows the workbook to the user: a new one is saved first, then its file is opened.</summary>
    Friend Sub Show()
        If m_Closed Then Exit Sub
        If m_File Is Nothing Then WriteTo(FreeOutputFile())
        Try
            System.Diagnostics.Process.Start(IOPath(m_File))
        Catch ex As Exception
            ' No program to open spreadsheets with: the file stays where it was saved.
        End Try
    End Sub

    Friend Sub ShowWhenIdle()
        Dim h As EventHandler = Nothing
        h = Sub(s, e)
                RemoveHandler Global.System.Windows.Forms.Application.Idle, h
                Show()
            End Sub
        AddHandler Global.System.Windows.Forms.Application.Idle, h
    End Sub

    Friend Sub Changed()
        m_Saved = False
    End Sub

    Friend ReadOnly Property Evaluator As IFormulaEvaluator
        Get
            If m_Evaluator Is Nothing Then m_Evaluator = m_Book.GetCreationHelper().CreateFormulaEvaluator()
            Return m_Evaluator
        End Get
    End Property

    ''' <summary>Excel-style display text of a cell, in the current culture; "" for no cell.</summary>
    Friend Function CellText(c As ICell) As String
        If c Is Nothing Then Return ""
        Return New DataFormatter(CultureInfo.CurrentCulture).FormatCellValue(c, Evaluator)
    End Function

    ''' <summary>
    ''' A style like Base (the workbook default if Nothing) but with the number format Fmt and/or the
    ''' boldness Bold, where given. Styles are shared, as a workbook holds only so many.
    ''' </summary>
    Friend Function DerivedStyle(Base As ICellStyle, Fmt As String, Bold As Boolean?) As ICellStyle
        If Base Is Nothing Then Base = m_Book.GetCellStyleAt(0)
        Dim key As String = Base.Index & "|" & Fmt & "|" & If(Bold.HasValue, Bold.Value.ToString(), "")
        Dim st As ICellStyle = Nothing
        If m_Styles.TryGetValue(key, st) Then Return st
        ' Copied by hand: NPOI's CloneStyleFrom leaves an .xlsx style detached from the workbook.
        st = m_Book.CreateCellStyle()
        st.Alignment = Base.Alignment
        st.VerticalAlignment = Base.VerticalAlignment
        st.WrapText = Base.WrapText
        st.BorderLeft = Base.BorderLeft : st.BorderRight = Base.BorderRight
        st.BorderTop = Base.BorderTop : st.BorderBottom = Base.BorderBottom
        st.FillPattern = Base.FillPattern
        st.FillForegroundColor = Base.FillForegroundColor
        st.DataFormat = If(Fmt Is Nothing, Base.DataFormat, m_Book.CreateDataFormat().GetFormat(Fmt))
        Dim bf As IFont = Base.GetFont(m_Book)
        st.SetFont(bf)
        If Bold.HasValue Then
            Dim f As IFont = m_Book.FindFont(If(Bold.Value, FontBoldWeight.Bold, FontBoldWeight.Normal), bf.Color, bf.FontHeight, bf.FontName, bf.IsItalic, bf.IsStrikeout, bf.TypeOffset, bf.Underline)
            If f Is Nothing Then
                f = m_Book.CreateFont()
                f.FontName = bf.FontName
                f.FontHeight = bf.FontHeight
                f.Color = bf.Color
                f.IsItalic = bf.IsItalic
                f.IsBold = Bold.Value
            End If
            st.SetFont(f)
        End If
        m_Styles(key) = st
        Return st
    End Function
End Class

''' <summary>The worksheets of a workbook, by 1-based index or by name (any case).</summary>
Public Class Sheets
    Implements IEnumerable

    Private ReadOnly m_WB As Workbook
    Private ReadOnly m_List As New List(Of Worksheet)

    Friend Sub New(WB As Workbook)
        m_WB = WB
        For i As Integer = 0 To WB.Book.NumberOfSheets - 1
            m_List.Add(New Worksheet(WB, WB.Book.GetSheetAt(i)))
        Next
    End Sub

    Public ReadOnly Property Count As Integer
        Get
            Return m_List.Count
        End Get
    End Property

    Default Public ReadOnly Property Item(Index As Object) As Worksheet
        Get
            If TypeOf Index Is String Then
                For Each ws As Worksheet In m_List
                    If String.Equals(ws.Name, CStr(Index), StringComparison.OrdinalIgnoreCase) Then Return ws
                Next
            Else
                Dim i As Integer = CInt(Index)
                If i >= 1 AndAlso i <= m_List.Count Then Return m_List(i - 1)
            End If
            Throw New COMException("Subscript out of range", &H8002000B)
        End Get
    End Property

    Friend Function SheetFor(S As ISheet) As Worksheet
        Return m_List.First(Function(ws) ws.Sheet Is S)
    End Function

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return m_List.GetEnumerator()
    End Function
End Class

Public Class Names
    Implements IEnumerable

    Private ReadOnly m_List As New List(Of Name)

    Friend Sub New(WB As Workbook)
        For i As Integer = 0 To WB.Book.NumberOfNames - 1
            m_List.Add(New Name(WB.Book.GetNameAt(i)))
        Next
    End Sub

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return m_List.GetEnumerator()
    End Function
End Class

''' <summary>A defined name; RefersTo is a formula such as "=Sheet1!$B$2" or "='My sheet'!$B$2".</summary>
Public Class Name
    Private ReadOnly m_Name As IName

    Friend Sub New(N As IName)
        m_Name = N
    End Sub

    Public ReadOnly Property Name As String
        Get
            Return m_Name.NameName
        End Get
    End Property

    Public ReadOnly Property RefersTo As String
        Get
            Return "=" & m_Name.RefersToFormula
        End Get
    End Property
End Class
