' Stand-in for Microsoft Excel's Application, Workbooks and built-in dialog objects
' (Microsoft.Office.Interop.Excel): the members VAT Pro calls, over NPOI. There is no Excel window;
' making the application visible saves each new workbook to the output folder (VATPRO_EXCEL_OUT,
' else the documents folder) and hands its file to the desktop's opener.
Imports System.Runtime.InteropServices

<ProgId("Excel.Application")>
Public Class Application
    Private m_Visible As Boolean = False
    Private m_Workbooks As Workbooks

    Public Sub New()
        m_Workbooks = New Workbooks(Me)
    End Sub

    Public Property SheetsInNewWorkbook As Integer = 1
    Public Property EnableEvents As Boolean = True

    Public ReadOnly Property Workbooks As Workbooks
        Get
            Return m_Workbooks
        End Get
    End Property

    ''' <summary>The workbook last opened, added or activated.</summary>
    Friend Property ActiveWorkbook As Workbook

    ''' <summary>
    ''' Setting True shows every open workbook; a workbook opened later in a visible application is
    ''' shown once the caller has finished with it (when the message loop is next idle).
    ''' </summary>
    Public Property Visible As Boolean
        Get
            Return m_Visible
        End Get
        Set(value As Boolean)
            m_Visible = value
            If value Then
                For Each wb As Workbook In m_Workbooks.ToList()
                    wb.Show()
                Next
            End If
        End Set
    End Property

    Public ReadOnly Property Dialogs(Index As XlBuiltInDialog) As Dialog
        Get
            Return New Dialog(Me, Index)
        End Get
    End Property

    ''' <summary>Closes every workbook without saving.</summary>
    Public Sub Quit()
        For Each wb As Workbook In m_Workbooks.ToList()
            wb.Close(False)
        Next
        m_Visible = False
    End Sub

    ''' <summary>Where new workbooks are saved when they are shown.</summary>
    Friend Shared ReadOnly Property OutputFolder As String
        Get
            Dim d As String = Environment.GetEnvironmentVariable("VATPRO_EXCEL_OUT")
            If String.IsNullOrEmpty(d) Then d = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
            Directory.CreateDirectory(d)
            Return d
        End Get
    End Property
End Class

Public Class Workbooks
    Implements IEnumerable

    Private ReadOnly m_App As Application
    Private ReadOnly m_List As New List(Of Workbook)

    Friend Sub New(App As Application)
        m_App = App
    End Sub

    Public ReadOnly Property Count As Integer
        Get
            Return m_List.Count
        End Get
    End Property

    ''' <summary>
    ''' A new workbook: blank with SheetsInNewWorkbook sheets, or an unsaved copy of Template.
    ''' </summary>
    Public Function Add(Optional Template As Object = Nothing) As Workbook
        Dim wb As Workbook
        If Template Is Nothing Then
            wb = New Workbook(m_App, Nothing, "Book")
        Else
            Dim f As String = CStr(Template)
            wb = New Workbook(m_App, f, Path.GetFileNameWithoutExtension(Workbook.IOPath(f)))
        End If
        Return Opened(wb)
    End Function

    ''' <summary>Opens the file; the content decides .xls or .xlsx, whatever the extension.</summary>
    Public Function Open(Filename As String, Optional UpdateLinks As Object = Nothing, Optional [ReadOnly] As Object = Nothing) As Workbook
        Return Opened(New Workbook(m_App, Filename, Nothing))
    End Function

    Private Function Opened(wb As Workbook) As Workbook
        m_List.Add(wb)
        m_App.ActiveWorkbook = wb
        If m_App.Visible Then wb.ShowWhenIdle()
        Return wb
    End Function

    Friend Sub Remove(wb As Workbook)
        m_List.Remove(wb)
        If m_App.ActiveWorkbook Is wb Then m_App.ActiveWorkbook = m_List.LastOrDefault()
    End Sub

    Friend Function ToList() As List(Of Workbook)
        Return New List(Of Workbook)(m_List)
    End Function

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return m_List.GetEnumerator()
    End Function
End Class

''' <summary>A built-in dialog; only Save As is offered.</summary>
Public Class Dialog
    Private ReadOnly m_App As Application
    Private ReadOnly m_Type As XlBuiltInDialog

    Friend Sub New(App As Application, Typ As XlBuiltInDialog)
        m_App = App
        m_Type = Typ
    End Sub

    ''' <summary>Save As: asks for a file name and saves the active workbook there. False if cancelled.</summary>
    Public Function Show() As Boolean
        Dim wb As Workbook = m_App.ActiveWorkbook
        If m_Type <> XlBuiltInDialog.xlDialogSaveAs OrElse wb Is Nothing Then Return False
        Using dlg As New System.Windows.Forms.SaveFileDialog
            dlg.Filter = "Excel Workbook (*.xlsx)|*.xlsx|Excel 97-2003 Workbook (*.xls)|*.xls|All files (*.*)|*.*"
            dlg.FileName = Path.GetFileName(Workbook.IOPath(wb.FullName))
            If dlg.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then Return False
            wb.SaveAs(dlg.FileName)
        End Using
        Return True
    End Function
End Class

Public Enum XlReferenceStyle
    xlA1 = 1
    xlR1C1 = -4150
End Enum

Public Enum XlFileFormat
    xlCSV = 6
    xlUnicodeText = 42
End Enum

Public Enum XlBuiltInDialog
    xlDialogSaveAs = 5
End Enum
