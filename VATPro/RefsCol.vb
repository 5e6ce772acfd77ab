' Keeps track of the spreadsheets and other source files opened for an import session. Each file
' is wrapped in a Ref, keyed "K1", "K2", … and held in a dictionary. Documents are created from
' templates or opened through one shared Excel instance, then registered through AddRef, which
' drops any earlier entry for the same path. Validate and ImportData let the user pick a Ref, save
' and close its workbook, ask Ref.SelectWorkSheet which sheet or sheets to read, and pass the file
' path to an importer chosen by Typ. Along the way the Ref's Status moves from Ref to Validated to
' Submitted. The View methods open the receipt or reply files stored on submitted Refs.
Imports System.IO
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports VATPro.cImportBase
Imports HSDXMLViewer.HSDXMLViewer

Class RefsCol
    ''' <summary>
    ''' One registered document: its path, type, status, receipt and reply paths, the live workbook
    ''' when Excel holds it open, the sheet indices picked for reading, and the importer objects
    ''' created while it is validated or imported.
    ''' </summary>
    Public Class Ref
        ''' <summary>
        ''' The code here sets Ref at construction, Validated after a validator succeeds and
        ''' Submitted after an import succeeds; SelectFile hides Submitted documents when asked to.
        ''' </summary>
        Enum DocStatus
            Errored = -1
            Ref = 0
            Validated = 1
            Submitted = 2
        End Enum
        ''' <summary>
        ''' RecFile and RepFile hold arrays of receipt and reply file paths that the View methods
        ''' open; New leaves RepFile unset, so it is Nothing until assigned.
        ''' </summary>
        Dim m_File As String, m_Status As DocStatus, m_RecFile() As String, m_RepFile() As String
        Dim m_Type As String, m_Key As String
        ''' <summary>
        ''' Sheet indices are 1-based Excel worksheet numbers: -1 means never chosen, 0 means
        ''' SelectWorkSheet reset them, and a positive SelectedWorkSheet lets SelectWorkSheet skip
        ''' the prompt when tab search is off.
        ''' </summary>
        Public SelectedWorkSheet As Integer = -1
        Public HSInclude As Integer = -1
        ''' <summary>
        ''' The purchases and sales indices are filled only when tab-name search matches a sheet
        ''' name, and ImportData creates a purchases or sales importer only for the ones that are
        ''' above zero.
        ''' </summary>
        Public SelectedPurchWorkSheet As Integer = -1
        Public SelectedSalesWorkSheet As Integer = -1

        Public VATImporter As cVATImport
        Public SnPImporter As cImportSnP
        Public QSImporter As cQuickStart
        Public SalesImporter As cImportSnP, PurchImporter As cImportSnP
        Public REGImporter As cVATReg
        ''' <summary>
        ''' Upper-cases the extension and strips its dot, so "data.csv" gives ".CSV", then "CSV",
        ''' and returns True; a name with no extension gives "" and returns False.
        ''' </summary>
        Public Function IsCSV() As Boolean
            Dim iName As String = UCase(My.Computer.FileSystem.GetFileInfo(m_File).Extension)
            If iName.StartsWith(".") Then iName = Mid(iName, 2)
            Return iName = "CSV"
        End Function
        ''' <summary>
        ''' Declared WithEvents so that the BeforeClose and BeforeSave handlers below follow
        ''' whichever workbook is assigned, including one reattached by ReopenWorkBook.
        ''' </summary>
        Public WithEvents WrkBook As Excel.Workbook

        Public Property File As String
            Get
                Return m_File
            End Get
            Set(ByVal value As String)
                m_File = value
            End Set
        End Property

        Public Property Status As DocStatus
            Get
                Return m_Status
            End Get
            Set(ByVal value As DocStatus)
                m_Status = value
            End Set
        End Property

        Public Property RecFile() As String()
            Get
                Return m_RecFile
            End Get
            Set(ByVal value As String())
                m_RecFile = value
            End Set
        End Property

        Public Property RepFile() As String()
            Get
                Return m_RepFile
            End Get
            Set(ByVal value As String())
                m_RepFile = value
            End Set
        End Property

        Public Property Type As String
            Get
                Return m_Type
            End Get
            Set(ByVal value As String)
                m_Type = value
            End Set
        End Property

        ''' <summary>
        ''' Read-only because it must stay equal to the dictionary key the Ref is stored under.
        ''' </summary>
        Public ReadOnly Property Key() As String
            Get
                Return m_Key
            End Get
        End Property

        ''' <summary>
        ''' Starts every document at status Ref with an empty path and type; the caller fills File
        ''' and Type afterwards.
        ''' </summary>
        Public Sub New(ByVal Ky As String)
            m_Key = Ky
            m_File = ""
            m_Status = DocStatus.Ref
            m_RecFile = Nothing
            m_Type = ""
        End Sub

        ''' <summary>
        ''' Dropping the reference when the user closes the workbook in Excel lets Validate and
        ''' ImportData see Nothing and read the file straight from disk, without trying to save or
        ''' close a dead workbook.
        ''' </summary>
        Private Sub WrkBook_BeforeClose(ByRef Cancel As Boolean) Handles WrkBook.BeforeClose
            WrkBook = Nothing
        End Sub

        ''' <summary>
        ''' Cancels Excel's own save and performs it here instead, so the stored path can follow a
        ''' Save As to a new name.
        ''' </summary>
        Private Sub WrkBook_BeforeSave(ByVal SaveAsUI As Boolean, ByRef Cancel As Boolean) Handles WrkBook.BeforeSave
            Cancel = True
            ' Events are turned off so the Save or the dialog below does not fire this handler
            ' again.
            WrkBook.Application.EnableEvents = False
            ' Clearing Saved first means the flag afterwards shows whether this save actually
            ' happened, for example False when the user cancels the Save As dialog.
            WrkBook.Saved = False
            If SaveAsUI Then
                WrkBook.Application.Dialogs(Excel.XlBuiltInDialog.xlDialogSaveAs).Show()
            Else
                WrkBook.Save()
            End If
            WrkBook.Application.EnableEvents = True
            ' The path is updated only after a completed save, so later reads of File pick up the
            ' Save As location.
            If WrkBook.Saved Then m_File = WrkBook.FullName
        End Sub

        ''' <summary>
        ''' Closes the workbook without saving, but only when CanKill is True, the file is not a CSV
        ''' and a workbook is held; otherwise it does nothing.
        ''' </summary>
        Public Sub KillWorkBook(ByVal CanKill As Boolean)
            If CanKill AndAlso Not IsCSV() AndAlso WrkBook IsNot Nothing Then
                Dim EA As Excel.Application = WrkBook.Application
                WrkBook.Close(False)
                WrkBook = Nothing
                ' Excel is quit only once its last workbook is closed, so other documents open in
                ' the same instance stay open.
                If EA.Workbooks.Count = 0 Then EA.Quit()
                EA = Nothing
            End If
        End Sub

        ''' <summary>
        ''' Decides which sheet or sheets the importers read and returns whether one was found. A
        ''' CSV always succeeds. An earlier choice is reused when tab search is off. Otherwise the
        ''' method reads the workbook: it uses the Ref's own workbook, or opens it in a hidden Excel
        ''' instance that it closes again at the end.
        ''' </summary>
        Public Function SelectWorkSheet(ByVal TabTyp As String) As Boolean
            Dim HasWS As Boolean = False

            Dim UseWSNames As Boolean = False
            ' Tab-name search is considered only when the caller passes a type; Validate and
            ' ImportData pass one only for PURC and SALE.
            If TabTyp <> "" Then UseWSNames = My.Application.DataCon.GetProcFuncEnabled("SRCHFORTAB")
            If IsCSV() Then
                HasWS = True
            ElseIf (Not UseWSNames) AndAlso (SelectedWorkSheet > 0) Then
                HasWS = True
            Else
                ' All three indices are reset so no choice from an earlier run survives into this
                ' one.
                SelectedWorkSheet = 0
                SelectedSalesWorkSheet = 0
                SelectedPurchWorkSheet = 0
                Dim EA As Microsoft.Office.Interop.Excel.Application = Nothing
                Dim WB As Excel.Workbook = Nothing
                ' WBClose records whether this method started the Excel instance, so that only a
                ' hidden instance opened here is closed again and a workbook the Ref owns stays
                ' open.
                Dim WBClose As Boolean = False
                Try
                    If WrkBook IsNot Nothing Then
                        WBClose = False
                        WB = WrkBook
                    Else
                        '  get new instance
                        WBClose = True
                        EA = New Microsoft.Office.Interop.Excel.Application()

                        '  make it invisible
                        EA.Visible = False

                        '  open the workbook
                        WB = EA.Workbooks.Open(m_File)
                    End If
                    ' A workbook with exactly one sheet needs no prompt; that sheet becomes index
                    ' 1.
                    If (Not UseWSNames) AndAlso (WB.Worksheets.Count = 1) Then
                        SelectedWorkSheet = 1
                        HasWS = True
                    Else
                        Dim SW As New SelectWorkSheet
                        ' One list item per sheet, each holding the sheet name and its 1-based
                        ' index as text, so the index is kept when the items are sorted.
                        Dim AWS(WB.Worksheets.Count - 1) As ListBoxItem
                        With WB
                            For IW As Integer = 0 To WB.Worksheets.Count - 1
                                ' Excel's Worksheets collection starts at 1, hence IW + 1 for both
                                ' the lookup and the stored index.
                                Dim WS As Excel.Worksheet = WB.Worksheets(IW + 1)
                                AWS(IW) = New ListBoxItem(WS.Name, CStr(IW + 1))
                                If UseWSNames Then
                                    ' Spaces are removed and case is ignored, so a tab named "Sa
                                    ' les" compares as "SALES" and "Purchases " compares as
                                    ' "PURCHASES".
                                    Dim WSName As String = Trim(Replace(UCase(WS.Name), " ", ""))
                                    If WSName = "SALE" Or WSName = "SALES" And SelectedSalesWorkSheet <= 0 Then SelectedSalesWorkSheet = (IW + 1)
                                    If WSName = "PURCHASE" Or WSName = "PURCHASES" And SelectedPurchWorkSheet <= 0 Then SelectedPurchWorkSheet = (IW + 1)
                                    ' Scanning stops once both a sales and a purchases sheet have
                                    ' an index.
                                    If (SelectedSalesWorkSheet > 0) AndAlso (SelectedPurchWorkSheet > 0) Then Exit For
                                End If
                            Next
                        End With
                        ' Finding either kind of sheet is enough for success; ImportData then runs
                        ' only the importer for the kind that was found.
                        If (SelectedSalesWorkSheet > 0) OrElse (SelectedPurchWorkSheet > 0) Then
                            HasWS = True
                        ElseIf (UseWSNames) Then
                            MsgBox("There was no purchases or sales worksheet in the selected workbook", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "   Import Data")
                            HasWS = False
                        Else
                            ' Without tab search, the sheets are listed by name for the user to
                            ' pick from; SheetIndex above zero means a sheet was chosen.
                            Array.Sort(AWS)
                            SW.ListBox1.Items.Clear()
                            SW.ListBox1.Items.AddRange(AWS)
                            If SW.ShowDialog() = DialogResult.OK Then SelectedWorkSheet = SW.SheetIndex
                            HasWS = (SW.SheetIndex > 0)
                        End If
                    End If
                    ' Closes without saving, because this method only read sheet names from a copy
                    ' it opened itself.
                    If WBClose Then
                        WB.Close(False)
                        EA.Quit()
                    End If
                Catch ex As Exception
                    If WBClose Then
                        If WB IsNot Nothing Then WB.Close(False)
                        If EA IsNot Nothing Then EA.Quit()
                    End If
                    MsgBox(ex.Message)
                End Try
            End If
            Return HasWS
        End Function
    End Class
    ''' <summary>
    ''' Orders Refs by file path, ignoring case, so "C:\A.XLSX" and "c:\a.xlsx" compare as equal;
    ''' AddRef uses this to find a duplicate path.
    ''' </summary>
    Public Class RefComp
        Implements IComparer(Of Ref)

        Public Function Compare(ByVal x As Ref, ByVal y As Ref) As Integer Implements System.Collections.Generic.IComparer(Of Ref).Compare
            Return String.Compare(x.File, y.File, True)
        End Function
    End Class

    ''' <summary>
    ''' One Excel instance shared by every document this collection opens; GetExcelObj sets it when
    ''' first needed.
    ''' </summary>
    Private WithEvents EApp As Excel.Application
    Private WithEvents WB As Excel.Workbook
    ''' <summary>
    ''' Maps each key from GetNextKey to its Ref.
    ''' </summary>
    Private Refs As New Dictionary(Of String, Ref)
    Private SaveFlag As Boolean
    ''' <summary>
    ''' Document type code that chooses both the template and the importer: "VAT", "EC", "PURC",
    ''' "SALE", "QS" or "REG".
    ''' </summary>
    Public Typ As String
    ''' <summary>
    ''' Never reset here, so keys stay unique for the life of this object even after Refs.Clear.
    ''' </summary>
    Public NextKey As Long = 1

    ''' <summary>
    ''' Registers R under K. If clr is True it first empties the collection. Any earlier entry whose
    ''' File matches R.File, ignoring case, is removed, so each path appears once. For example,
    ''' opening "c:\x.xlsx" as K1 and then again as K2 leaves only K2.
    ''' </summary>
    Private Sub AddRef(ByVal K As String, ByVal R As Ref, ByVal clr As Boolean)
        If clr Then Refs.Clear()
        Dim FK As String = ""
        Dim rc As New RefComp
        For Each vR As Ref In Refs.Values
            If rc.Compare(R, vR) = 0 Then
                FK = vR.Key
                Exit For
            End If
        Next
        If FK <> "" Then Refs.Remove(FK)
        Refs.Add(K, R)
    End Sub

    ''' <summary>
    ''' Tries to open the file for writing and treats an IOException, such as the lock Excel holds
    ''' on an open workbook, as "already open". File.OpenWrite creates a missing file, so a path
    ''' that does not exist returns False.
    ''' </summary>
    Private Function IsFileOpen(ByVal filePath As String) As Boolean
        Dim fileOpened As Boolean = False
        Try
            Dim filestream As IO.FileStream = IO.File.OpenWrite(filePath)
            filestream.Close()
        Catch ex As IO.IOException
            fileOpened = True
        End Try
        Return fileOpened
    End Function

    ''' <summary>
    ''' Attaches to a running Excel through GetObject and starts a new one only if that fails; the
    ''' instance is made visible on every call, because the documents are edited there by the user.
    ''' </summary>
    Protected Sub GetExcelObj()
        If EApp Is Nothing Then
            Try
                EApp = CType(GetObject(, "Excel.Application"), Excel.Application)
            Catch ex As Exception
                EApp = CType(CreateObject("Excel.Application"), Excel.Application)
            End Try
        End If
        EApp.Visible = True
    End Sub

    ''' <summary>
    ''' With NextKey at 3 this returns "K3" and leaves NextKey at 4.
    ''' </summary>
    Protected Function GetNextKey() As String
        GetNextKey = "K" & NextKey
        NextKey += 1
    End Function

    ''' <summary>
    ''' Copies the template for Typ to the next generated file name; for example, an AppSettingsPath
    ''' of "C:\App" with Typ "SALE" opens "C:\App\Excel Templates\VAT Sales.xlsx".
    ''' </summary>
    Public Function NewDoc() As String
        Dim FN As String = NextSSFileName(Typ, "")
        Dim SDir As String = AppSettingsPath
        SDir = SDir & IIf(SDir.EndsWith("\"), "", "\") & "Excel Templates\" & GetTName(Typ)
        Return OpenDocNewFile(SDir, FN, Typ <> "EC")
    End Function
    Public Function NewDocEC() As String
        Dim FN As String = NextSSFileName(Typ, "")
        Dim SDir As String = AppSettingsPath
        SDir = SDir & IIf(SDir.EndsWith("\"), "", "\") & "Excel Templates\" & GetTName(Typ)
        Return OpenDocNewFile(SDir, FN, Typ <> "EC")
    End Function

    ''' <summary>
    ''' Types not listed fall back to "&lt;Typ&gt; Template.xls"; for VAT, any one of the three
    ''' Properties flags selects the import layout of the return template.
    ''' </summary>
    Private Function GetTName(ByVal Typ As String) As String
        Dim TN As String = Typ & " Template.xls"
        Select Case Typ
            Case "VAT"
                If (Properties.DATACOLS OrElse Properties.CELLNAME) OrElse Properties.NOT1ST Then
                    TN = "VAT Return Import.xlsx"
                Else : TN = "VAT Return.xlsx"
                End If
            Case "EC" : TN = "EC Sales List.xls"
            Case "PURC" : TN = "VAT Purchases.xlsx"
            Case "SALE" : TN = "VAT Sales.xlsx"
            Case "QS" : TN = "VAT Pro Quick Start.xls"
            Case "REG" : TN = "VAT Registrations.xls"
        End Select
        Return TN
    End Function
    ''' <summary>
    ''' Opens template F, saves it as DF and registers the result. It returns the new key, Nothing
    ''' when Excel returns no workbook, or "" after an error. NewDoc passes isEC as Typ &lt;&gt;
    ''' "EC", so for EC the third argument is False and AddRef clears all earlier refs; other types
    ''' keep them.
    ''' </summary>
    Public Function OpenDocNewFile(ByVal F As String, ByVal DF As String, ByVal isEC As Boolean) As String
        Try
            GetExcelObj()
            Dim K As String = GetNextKey()
            Dim R As New Ref(K)
            R.Type = Typ
            R.WrkBook = EApp.Workbooks.Open(F)
            If R.WrkBook Is Nothing Then
                MsgBox("Excel was unable to open the selected workbook.", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "   Issue Opening Document")
                Return Nothing
            End If
            R.WrkBook.Application.EnableEvents = False
            ' Events are off during SaveAs because R.WrkBook is already hooked, and its BeforeSave
            ' handler would otherwise cancel the call and run its own save.
            R.WrkBook.SaveAs(DF)
            R.WrkBook.Application.EnableEvents = True
            ' FullName is taken from Excel after the save rather than from DF, so the stored path
            ' is the one Excel actually wrote.
            Dim FName As String = R.WrkBook.FullName
            With R.WrkBook
                ' Leaves the first sheet active with the cursor at A2 for the user.
                .Sheets(1).Select()
                .Sheets(1).Range("A2").Select()
            End With
            R.File = FName
            AddRef(K, R, Not isEC)
            OpenDocNewFile = K
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "   Issue Opening Document")
            OpenDocNewFile = ""
        End Try
    End Function
    ''' <summary>
    ''' Opens an existing file in the Excel instance already held in EApp (GetExcelObj must have run
    ''' before) and makes it the only registered document, because AddRef is called with clr True.
    ''' It returns "" if the file is locked or an error occurs.
    ''' </summary>
    Public Function OpenDocWithExc1st(ByVal F As String) As String
        Try
            If IsFileOpen(F) Then
                MsgBox("The spreadsheet is already open", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "   Issue Opening Document")
                Return ""
            End If
            Dim K As String = GetNextKey()
            Dim R As New Ref(K)
            R.Type = Typ
            R.WrkBook = EApp.Workbooks.Open(F)
            Dim FName As String = R.WrkBook.FullName
            If R.WrkBook Is Nothing Then
                MsgBox("Excel was unable to open the selected workbook.", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "   Issue Opening Document")
                Return Nothing
            End If
            With R.WrkBook
                .Sheets(1).Select()
                .Sheets(1).Range("A2").Select()
            End With
            R.File = FName
            AddRef(K, R, True)
            OpenDocWithExc1st = K
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "   Issue Opening Document")
            OpenDocWithExc1st = ""
        End Try
    End Function
    ''' <summary>
    ''' Like OpenDocWithExc1st, but it obtains Excel first and adds the file alongside the documents
    ''' already registered (clr False).
    ''' </summary>
    Public Function OpenDocWithECSL(ByVal F As String) As String
        Try
            If IsFileOpen(F) Then
                MsgBox("The spreadsheet is already open", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "   Issue Opening Document")
                Return ""
            End If
            GetExcelObj()
            Dim K As String = GetNextKey()
            Dim R As New Ref(K)
            R.Type = Typ
            R.WrkBook = EApp.Workbooks.Open(F)
            Dim FName As String = R.WrkBook.FullName
            If R.WrkBook Is Nothing Then
                MsgBox("Excel was unable to open the selected workbook.", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "   Issue Opening Document")
                Return Nothing
            End If
            With R.WrkBook
                .Sheets(1).Select()
                .Sheets(1).Range("A2").Select()
            End With
            R.File = FName
            AddRef(K, R, False)
            OpenDocWithECSL = K
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "   Issue Opening Document")
            OpenDocWithECSL = ""
        End Try
    End Function
    ''' <summary>
    ''' Registers a path without opening it in Excel, so WrkBook stays Nothing and the importers
    ''' read the file directly; the duplicate-path rule in AddRef still applies.
    ''' </summary>
    Public Function OpenDocNonSS(ByVal F As String) As String
        OpenDocNonSS = ""
        Try
            Dim K As String = GetNextKey()
            Dim R As New Ref(K)
            R.Type = Typ
            R.WrkBook = Nothing
            R.File = F
            AddRef(K, R, False)
            OpenDocNonSS = K
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "   Issue Opening Document")
        End Try
    End Function
    ''' <summary>
    ''' Validates one chosen document without importing it. An open workbook is saved and closed
    ''' first so the validator reads the current file from disk. A sheet is then selected and the
    ''' validator for Typ runs; success sets Validated. Other types, such as QS or EC, pass through
    ''' without a validator.
    ''' </summary>
    Public Sub Validate(ByVal PB As ProgressBar, ByVal Lbl As Label)
        Dim IsECTyp As Boolean = False
        If UCase(Typ) = "EC" Then IsECTyp = True
        Dim HSInclude As Boolean = False, Reopen As Boolean = False
        ' Submitted documents are hidden from the choice only for type EC; for other types they
        ' are listed and then refused just below.
        Dim R As Ref = SelectFile("", IsECTyp)
        ' Nothing means there was no document or the user cancelled, so only the label and
        ' progress bar are reset.
        If R Is Nothing Then
        ElseIf R.Status = Ref.DocStatus.Submitted Then
            MsgBox("The selected document has already been submitted", MsgBoxStyle.Information, "Validate Data")
        Else
            Try
                Lbl.Text = "" : Lbl.Refresh()
                ' Saving with events off skips the Ref's BeforeSave handler; KillWorkBook(True)
                ' then closes the non-CSV workbook so the file on disk is complete and not held
                ' open while the validator reads it.
                If R.WrkBook IsNot Nothing Then
                    R.WrkBook.Application.EnableEvents = False
                    R.WrkBook.Save()
                    R.WrkBook.Application.EnableEvents = True
                    R.KillWorkBook(True) : Reopen = True
                End If
                Dim WSType As String = ""
                ' Only PURC and SALE pass their type, which is what allows SelectWorkSheet to
                ' search tab names.
                Select Case UCase(Typ)
                    Case "PURC", "SALE" : WSType = Typ
                End Select
                If R.SelectWorkSheet(WSType) Then
                    Select Case UCase(Typ)
                        Case "VAT"
                            Lbl.Text = "Validation: VAT Returns" : Lbl.Refresh()
                            ' Each validator gets the sheet index chosen above plus the progress
                            ' controls, and reads R.File from disk.
                            R.VATImporter = New cVATImport(SelectedVRN)
                            R.VATImporter.Sheet = R.SelectedWorkSheet
                            R.VATImporter.PB = PB
                            R.VATImporter.Lbl = Lbl
                            If R.VATImporter.ValidateData2013(R.File) Then
                                R.Status = Ref.DocStatus.Validated
                                R.KillWorkBook(HSInclude) : MsgBox("The selected document has been validated successfully", MsgBoxStyle.Information, "Validate Data")
                            End If
                        Case "SALE", "PURC"
                            Dim IsSalesWS As Boolean = UCase(Typ) = "SALE"
                            Dim WT As String = IIf(IsSalesWS, "Sales", "Purchases")
                            R.SnPImporter = New cImportSnP(IsSalesWS, SelectedVRN)
                            R.SnPImporter.Sheet = R.SelectedWorkSheet
                            R.SnPImporter.PB = PB
                            R.SnPImporter.Lbl = Lbl
                            If R.SnPImporter.ValidateData2013(R.File) Then
                                R.Status = Ref.DocStatus.Validated
                                R.KillWorkBook(HSInclude) : MsgBox("The selected document has been validated successfully", MsgBoxStyle.Information, "Validate Data")
                            End If
                        Case "REG"
                            Lbl.Text = "Validation: VAT Registrations" : Lbl.Refresh()
                            R.REGImporter = New cVATReg
                            R.REGImporter.Sheet = R.SelectedWorkSheet
                            R.REGImporter.PB = PB
                            R.REGImporter.Lbl = Lbl
                            If R.REGImporter.ValidateData2013(R.File) Then
                                R.Status = Ref.DocStatus.Validated
                                R.KillWorkBook(HSInclude) : MsgBox("The selected document has been validated successfully", MsgBoxStyle.Information, "Validate Data")
                            End If
                    End Select
                End If
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "Validate Data")
            End Try
        End If
        Lbl.Text = "" : PB.Value = 0
    End Sub

    ''' <summary>
    ''' Builds a sales or purchases importer bound to one 1-based sheet index and to the progress
    ''' controls.
    ''' </summary>
    Private Function SetSnPImporter(ByVal PB As ProgressBar, ByVal Lbl As Label, ByVal IsSales As Boolean, ByVal ws As Integer) As cImportSnP
        Dim iSnPI As New cImportSnP(IsSales, SelectedVRN)
        iSnPI.Sheet = ws
        iSnPI.PB = PB
        iSnPI.Lbl = Lbl
        Return iSnPI
    End Function
    ''' <summary>
    ''' Validates and then imports one document, returning True only when something was imported (a
    ''' positive record or cell count). Passing a registered Ky targets that document directly;
    ''' otherwise the user picks from documents not yet submitted.
    ''' </summary>
    Public Function ImportData(ByVal PB As ProgressBar, ByVal Lbl As Label, Optional ByVal Ky As String = "") As Boolean
        Dim HSInclude As Integer
        ' ExcludeSubmitted is True, so the selection list and the automatic single choice skip
        ' submitted documents.
        Dim R As Ref = SelectFile(Ky, True), Reopen As Boolean = False
        Dim HR As Boolean = False, DS As Boolean = False
        If R Is Nothing Then
        ElseIf R.Status = Ref.DocStatus.Submitted Then
            MsgBox("The selected document has already been imported", MsgBoxStyle.Information, "Import Data")
        Else
            Try
                Lbl.Text = "" : Lbl.Refresh()
                If R.WrkBook IsNot Nothing Then
                    R.WrkBook.Application.EnableEvents = False
                    R.WrkBook.Save()
                    R.WrkBook.Application.EnableEvents = True
                    R.KillWorkBook(True) : Reopen = True
                End If
                Dim WSType As String = ""
                Select Case UCase(Typ)
                    Case "PURC", "SALE" : WSType = Typ
                End Select
                If R.SelectWorkSheet(WSType) Then
                    Select Case UCase(Typ)
                        ' The Quick Start importer reports how many cells it found filled; zero
                        ' means the template is still blank, so the user is asked to fill it in.
                        Case "QS"
                            R.QSImporter = New cQuickStart
                            R.QSImporter.Sheet = R.SelectedWorkSheet
                            R.QSImporter.PB = PB
                            R.QSImporter.Lbl = Lbl
                            Dim FCells As Long = 0
                            If R.QSImporter.ImportData(FCells, R.File) Then
                                If FCells = 0 Then
                                    MsgBox("Please enter the required information into the spreadsheet and try again.", MsgBoxStyle.Information, "   Import Data")
                                Else : R.KillWorkBook(HR)
                                End If
                                DS = FCells > 0
                            End If
                        Case "SALE", "PURC"
                            If Not R.IsCSV() Then Reopen = True
                            Dim IsSalesWS As Boolean = UCase(Typ) = "SALE"
                            Dim WT As String = IIf(IsSalesWS, "Sales", "Purchases")
                            Dim NoR As Long = 0
                            ' Two feature flags choose the layout: SRCHFORDATA reads purchases and
                            ' sales from the same sheet, and SRCHFORTAB reads them from separate
                            ' tabs that SelectWorkSheet found by name.
                            Dim SViaWS As Boolean = My.Application.DataCon.GetProcFuncEnabled("SRCHFORDATA")
                            Dim SViaTS As Boolean = My.Application.DataCon.GetProcFuncEnabled("SRCHFORTAB")
                            ' In either search mode both purchases and sales may be imported,
                            ' whether Typ is SALE or PURC.
                            If SViaWS Or SViaTS Then
                                Dim Excs() As Exceptions = Nothing
                                ' Tab mode creates only the importers whose tab was found; a
                                ' workbook with only a "Sales" tab gets a SalesImporter and no
                                ' PurchImporter.
                                If SViaTS Then
                                    If R.SelectedPurchWorkSheet > 0 Then R.PurchImporter = SetSnPImporter(PB, Lbl, False, R.SelectedPurchWorkSheet)
                                    If R.SelectedSalesWorkSheet > 0 Then R.SalesImporter = SetSnPImporter(PB, Lbl, True, R.SelectedSalesWorkSheet)
                                Else
                                    R.PurchImporter = SetSnPImporter(PB, Lbl, False, R.SelectedWorkSheet)
                                    R.SalesImporter = SetSnPImporter(PB, Lbl, True, R.SelectedWorkSheet)
                                End If
                                Dim PSValid As Boolean = True
                                ' Excs and HSInclude are given to both validators and then to
                                ' ShowExc as the exception list and its count; the two checks are
                                ' separate Ifs, so the sales check runs even after the purchases
                                ' check fails.
                                If (R.PurchImporter IsNot Nothing) AndAlso (Not R.PurchImporter.ValidateData2013SnP(R.File, Excs, HSInclude, "purchases")) Then PSValid = False
                                If (R.SalesImporter IsNot Nothing) AndAlso (Not R.SalesImporter.ValidateData2013SnP(R.File, Excs, HSInclude, "sales")) Then PSValid = False
                                R.KillWorkBook(HR)
                                If Not PSValid Then
                                    ShowExc(Excs, HSInclude)
                                Else
                                    R.Status = Ref.DocStatus.Validated
                                    ' Record counts are summed across both importers, so 3
                                    ' purchases and 2 sales report "5 records have been imported";
                                    ' SomeDS is set when either import returns True, even with a
                                    ' count of zero.
                                    Dim PDS As Long = 0, SDS As Long = 0, SomeDS As Boolean = False
                                    If (R.PurchImporter IsNot Nothing) AndAlso (R.PurchImporter.ImportData(PDS, R.File)) Then
                                        NoR += PDS : SomeDS = True
                                    End If
                                    If (R.SalesImporter IsNot Nothing) AndAlso (R.SalesImporter.ImportData(SDS, R.File)) Then
                                        NoR += SDS : SomeDS = True
                                    End If
                                    If SomeDS Then
                                        R.Status = Ref.DocStatus.Submitted
                                        ' Exactly one record gets the singular wording; any other
                                        ' count, zero included, gets the plural.
                                        If NoR = 1 Then
                                            MsgBox(CStr(NoR) & " record has been imported", MsgBoxStyle.Information, "Import Data")
                                        Else
                                            MsgBox(CStr(NoR) & " records have been imported", MsgBoxStyle.Information, "Import Data")
                                        End If
                                        DS = NoR > 0
                                    End If
                                End If
                            Else
                                ' With neither flag on, a single importer matching Typ reads the
                                ' sheet selected earlier.
                                R.SnPImporter = SetSnPImporter(PB, Lbl, IsSalesWS, R.SelectedWorkSheet)
                                R.KillWorkBook(HR)
                                If R.SnPImporter.ValidateData2013(R.File) Then
                                    R.Status = Ref.DocStatus.Validated
                                    If (R.SnPImporter IsNot Nothing) AndAlso (R.SnPImporter.ImportData(NoR, R.File)) Then
                                        R.Status = Ref.DocStatus.Submitted
                                        If NoR = 1 Then
                                            MsgBox(CStr(NoR) & " record has been imported", MsgBoxStyle.Information, "Import Data")
                                        Else
                                            MsgBox(CStr(NoR) & " records have been imported", MsgBoxStyle.Information, "Import Data")
                                        End If
                                        DS = NoR > 0
                                    End If
                                End If
                            End If
                        Case "VAT"
                            If Not R.IsCSV() Then Reopen = True
                            Lbl.Text = "Validation: VAT Returns" : Lbl.Refresh()
                            R.VATImporter = New cVATImport(SelectedVRN)
                            R.VATImporter.Sheet = R.SelectedWorkSheet
                            R.VATImporter.PB = PB
                            R.VATImporter.Lbl = Lbl
                            ' The validator and importer read R.File from disk, so the workbook is
                            ' passed to KillWorkBook before they run.
                            R.KillWorkBook(HR)
                            If R.VATImporter.ValidateData2013(R.File) Then
                                R.Status = Ref.DocStatus.Validated
                                Dim NoR As Long = 0
                                If (R.VATImporter IsNot Nothing) AndAlso (R.VATImporter.ImportData(NoR, R.File)) Then
                                    R.Status = Ref.DocStatus.Submitted
                                    R.KillWorkBook(HR)
                                    If NoR = 1 Then
                                        MsgBox(CStr(NoR) & " record has been imported", MsgBoxStyle.Information, "Import Data")
                                    Else
                                        MsgBox(CStr(NoR) & " records have been imported", MsgBoxStyle.Information, "Import Data")
                                    End If
                                    DS = NoR > 0
                                End If
                            End If
                        ' The registration importer reports a total in R1 plus updated (R2) and
                        ' inserted (R3) counts; only R1 decides the return value.
                        Case "REG"
                            Lbl.Text = "Validation: VAT Registrations" : Lbl.Refresh()
                            R.REGImporter = New cVATReg
                            R.REGImporter.Sheet = R.SelectedWorkSheet
                            R.REGImporter.PB = PB
                            R.REGImporter.Lbl = Lbl
                            If R.REGImporter.ValidateData2013(R.File) Then
                                R.Status = Ref.DocStatus.Validated : R.KillWorkBook(HR)
                                Dim R1 As Long = 0, R2 As Long = 0, R3 As Long = 0
                                If (R.REGImporter IsNot Nothing) AndAlso (R.REGImporter.ImportData(R1, R.File, R2, R3)) Then
                                    R.Status = Ref.DocStatus.Submitted : R.KillWorkBook(HR)
                                    Dim S As String = ""
                                    ' For R2 = 1 and R3 = 4 the message reads "1 record has been
                                    ' updated, 4 records have been inserted".
                                    AddToString(S, R2, "updated")
                                    AddToString(S, R3, "inserted")
                                    MsgBox(S, MsgBoxStyle.Information, "Import Data")
                                    DS = R1 > 0
                                End If
                            Else
                                ' After a failed registration check the workbook is put back in
                                ' Excel for correction, if it was open before and is not a CSV.
                                ReopenWorkBook(Reopen, R)
                            End If
                    End Select
                End If
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "Import Data")
            End Try
        End If
        Lbl.Text = "" : PB.Value = 0
        Return DS
    End Function
    ''' <summary>
    ''' Opens the file again in the shared Excel instance and reattaches it to the Ref, which hooks
    ''' the Ref's save and close handlers again.
    ''' </summary>
    Private Sub ReopenWorkBook(ByVal Reopen As Boolean, ByVal R As Ref)
        If (Reopen) AndAlso (Not R.IsCSV()) Then
            GetExcelObj()
            R.WrkBook = EApp.Workbooks.Open(R.File)
        End If
    End Sub
    ''' <summary>
    ''' Appends "n record has/have been &lt;Typ&gt;" to S1, separated by ", " from any earlier text;
    ''' a count of zero adds nothing.
    ''' </summary>
    Private Sub AddToString(ByRef S1 As String, ByVal NoR As Long, ByVal Typ As String)
        If NoR > 0 Then
            If S1 <> "" Then S1 = S1 & ", "
            If NoR = 1 Then
                S1 = S1 & CStr(NoR) & " record has been " & Typ
            Else
                S1 = S1 & CStr(NoR) & " records have been " & Typ
            End If
        End If
    End Sub
    ''' <summary>
    ''' Gathers every listed receipt file that exists into one array, growing it by one per hit, and
    ''' shows them together in the XML viewer; blank entries and missing files are skipped.
    ''' </summary>
    Public Sub ViewRec()
        Dim R As Ref = SelectFile("", False)
        If R Is Nothing Then Exit Sub
        If R.Status <> Ref.DocStatus.Submitted Then
            MsgBox("The selected document has not been submitted", MsgBoxStyle.Information, "View Receipt")
            Exit Sub
        End If
        If R.RecFile Is Nothing Then Exit Sub
        Dim F() As String = Nothing, NF As Integer = 0
        For FN As Integer = 0 To UBound(R.RecFile)
            If (R.RecFile(FN) <> "") AndAlso (My.Computer.FileSystem.FileExists(R.RecFile(FN))) Then
                ReDim Preserve F(NF)
                F(NF) = R.RecFile(FN)
                NF += 1
            End If
        Next
        If NF > 0 Then
            ShowXML(F, False)
        End If
    End Sub
    ''' <summary>
    ''' Opens each existing reply file on its own through OpenFile, skipping blank entries and
    ''' missing files.
    ''' </summary>
    Public Sub ViewRep()
        Dim R As Ref = SelectFile("", False)
        If R Is Nothing Then Exit Sub
        If R.Status <> Ref.DocStatus.Submitted Then
            MsgBox("The selected document has not been submitted", MsgBoxStyle.Information, "View Reply")
            Exit Sub
        End If
        If R.RepFile Is Nothing Then Exit Sub
        For FN As Integer = 0 To UBound(R.RepFile)
            If (R.RepFile(FN) <> "") AndAlso (My.Computer.FileSystem.FileExists(R.RepFile(FN))) Then
                OpenFile(R.RepFile(FN))
            End If
        Next
    End Sub
    ''' <summary>
    ''' One dialog picks both the document and whether to view its receipt or its reply; the action
    ''' comes back through the ByRef overload of SelectFile.
    ''' </summary>
    Public Sub ViewRecRep()
        ' Starts as Cancelled, so closing the dialog leaves no action and aFN stays Nothing.
        Dim AT As SelectFileActTyp.ActionTyp = SelectFileActTyp.ActionTyp.Cancelled
        Dim R As Ref = SelectFile(AT, False)
        If R Is Nothing Then Exit Sub
        If R.Status <> Ref.DocStatus.Submitted Then
            Select Case AT
                Case SelectFileActTyp.ActionTyp.ViewReceipt
                    MsgBox("The selected document has not been submitted", MsgBoxStyle.Information, "View Receipt")
                Case SelectFileActTyp.ActionTyp.ViewReply
                    MsgBox("The selected document has not been submitted", MsgBoxStyle.Information, "View Reply")
            End Select
            Exit Sub
        End If
        Dim aFN() As String = Nothing
        Select Case AT
            Case SelectFileActTyp.ActionTyp.Cancelled
            Case SelectFileActTyp.ActionTyp.ViewReceipt : aFN = R.RecFile
            Case SelectFileActTyp.ActionTyp.ViewReply : aFN = R.RepFile
        End Select
        If aFN Is Nothing Then Exit Sub
        For FN As Integer = 0 To UBound(aFN)
            If (aFN(FN) <> "") AndAlso (My.Computer.FileSystem.FileExists(aFN(FN))) Then
                OpenFile(aFN(FN))
            End If
        Next
    End Sub
    ''' <summary>
    ''' Returns the Ref for a registered Ky without any prompt. Otherwise it counts eligible
    ''' documents (all of them, or only unsubmitted ones when ExcludeSubmitted is True): zero shows
    ''' a message, one is returned without a dialog, and more shows a list of the eligible ones.
    ''' Keys from GetNextKey are already upper-case.
    ''' </summary>
    Private Function SelectFile(ByVal Ky As String, ByVal ExcludeSubmitted As Boolean) As Ref
        SelectFile = Nothing
        Dim ShowSub As Boolean = Not ExcludeSubmitted
        If (Ky <> "") AndAlso (Refs.ContainsKey(UCase(Ky))) Then
            SelectFile = Refs.Item(Ky) : Exit Function
        End If
        Dim NR As Long = 0
        If ExcludeSubmitted Then
            NR = 0
            For Each R As Ref In Refs.Values
                If R.Status <> Ref.DocStatus.Submitted Then NR += 1
            Next
        Else
            NR = Refs.Count
        End If
        SelectFile = Nothing
        Select Case NR
            Case 0 : MsgBox("No files have been selected", MsgBoxStyle.Information, "Select File")
            Case 1 : SelectFile = GetRef(ShowSub)
            Case Is > 1
                Dim SF As New SelectFile
                For Each R As Ref In Refs.Values
                    If ShowSub OrElse (R.Status <> Ref.DocStatus.Submitted) Then SF.Add(R.Key, R.File, R.Status)
                Next
                SelectFile = Nothing
                If SF.ShowDialog() = DialogResult.OK Then
                    If SF.Key <> "" Then
                        Dim TK As String = SF.Key
                        SelectFile = Refs.Item(TK) : Exit Function
                    End If
                End If
        End Select
    End Function
    ''' <summary>
    ''' Unlike the key-based overload, this one shows the dialog even for a single document, because
    ''' the user must also choose an action; ActTyp stays Cancelled unless the dialog returns OK
    ''' with a key.
    ''' </summary>
    Private Function SelectFile(ByRef ActTyp As SelectFileActTyp.ActionTyp, ByVal ExcludeSubmitted As Boolean) As Ref
        SelectFile = Nothing : ActTyp = SelectFileActTyp.ActionTyp.Cancelled
        Dim ShowSub As Boolean = Not ExcludeSubmitted
        Dim NR As Long = 0
        If ExcludeSubmitted Then
            NR = 0
            For Each R As Ref In Refs.Values
                If R.Status <> Ref.DocStatus.Submitted Then NR += 1
            Next
        Else
            NR = Refs.Count
        End If
        SelectFile = Nothing
        Select Case NR
            Case 0 : MsgBox("No files have been selected", MsgBoxStyle.Information, "Select File")
            Case Is > 0
                Dim SF As New SelectFileActTyp
                For Each R As Ref In Refs.Values
                    If ShowSub OrElse (R.Status <> Ref.DocStatus.Submitted) Then SF.Add(R.Key, R.File, R.Status)
                Next
                SelectFile = Nothing
                If SF.ShowDialog() = DialogResult.OK Then
                    If SF.Key <> "" Then
                        ActTyp = SF.Action
                        Dim TK As String = SF.Key
                        SelectFile = Refs.Item(TK) : Exit Function
                    End If
                End If
        End Select
    End Function

    ''' <summary>
    ''' Returns the first eligible Ref in dictionary enumeration order; SelectFile calls it only
    ''' when exactly one is eligible.
    ''' </summary>
    Private Function GetRef(ByVal ShowSub As Boolean) As Ref
        Dim R As Ref = Nothing
        GetRef = Nothing
        For Each R In Refs.Values
            If ShowSub OrElse (R.Status <> Ref.DocStatus.Submitted) Then
                GetRef = R : Exit For
            End If
        Next
    End Function

    ''' <summary>
    ''' Counts every registered document, submitted ones included.
    ''' </summary>
    Public ReadOnly Property Count() As Long
        Get
            Count = Refs.Count
        End Get
    End Property

    ''' <summary>
    ''' Lists the first EC entries of Es, each shown as its R text with Msg as a second column; with
    ''' EC at zero no form is shown, and Es must hold at least EC items.
    ''' </summary>
    Public Sub ShowExc(ByVal Es() As Exceptions, ByRef EC As Integer)
        Dim FE As New frmExc
        If EC > 0 Then
            FE.Text = "   Sales and Purchases"
            FE.lvExcs.Items.Clear()
            For I As Integer = 0 To EC - 1
                With FE.lvExcs.Items.Add(Es(I).R)
                    .Text = Es(I).R
                    .SubItems.Add(Es(I).Msg)
                End With
            Next
            FE.ShowDialog()
        End If
    End Sub
End Class
