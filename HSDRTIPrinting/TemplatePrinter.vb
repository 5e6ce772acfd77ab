Imports System.Xml
Imports LandaVioClass

''' <summary>
''' Prints documents (VAT returns, VAT number checks, submission receipts, transaction code lists)
''' from layout templates. The printer here is a file: each document is written as a PDF into the
''' Printouts folder under AppDataPathString, either one file per document or, in single-document
''' mode, one file holding a page for each.
''' </summary>
''' <remarks>
''' A template is "Settings\Print Templates\NAME.xml" under AppDataPathString: a Template element
''' holding Text (fixed text), Field (a value by Name), Line and Table (the rows of a list) elements,
''' placed by X and Y in millimetres from the page's top left corner, with optional Size (points),
''' Bold="1", Align="Right" (X is then the right edge) and Width (wraps the text).
''' </remarks>
Public Class TemplatePrinter

    Private m_AppData As String = ""
    Private m_SingleDoc As Boolean = False
    Private m_Template As XmlElement = Nothing
    Private m_TemplateName As String = ""
    Private m_XOff As Decimal = 0D
    Private m_YOff As Decimal = 0D
    Private m_Doc As PdfDoc = Nothing
    Private m_DocName As String = ""

    Public Property AppDataPathString As String
        Get
            Return m_AppData
        End Get
        Set(value As String)
            m_AppData = value
        End Set
    End Property

    ''' <summary>
    ''' True when PrepPrinter asked for all the documents in one.
    ''' </summary>
    Public ReadOnly Property SingleDoc As Boolean
        Get
            Return m_SingleDoc
        End Get
    End Property

    Private ReadOnly Property OutFolder As String
        Get
            Return Path.Combine(m_AppData, "Printouts")
        End Get
    End Property

    ''' <summary>
    ''' Readies the printer. False when the Printouts folder can't be made. A file printer needs
    ''' neither the number of documents nor a print dialog (ShowDialog).
    ''' </summary>
    Public Function PrepPrinter(ByVal SingleDocument As Boolean, ByVal NoOfDocs As Integer, ByVal ShowDialog As Boolean) As Boolean
        m_SingleDoc = SingleDocument
        m_Doc = Nothing
        Try
            Directory.CreateDirectory(OutFolder)
            Return True
        Catch ex As IOException
            Return False
        Catch ex As UnauthorizedAccessException
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Loads the named template; XOffset and YOffset (millimetres) move everything it places. False
    ''' when the template is missing or not readable XML.
    ''' </summary>
    Public Function LoadTemplate(ByVal TemplateName As String, ByVal XOffset As Decimal, ByVal YOffset As Decimal) As Boolean
        Dim FN As String = Path.Combine(m_AppData, "Settings", "Print Templates", TemplateName & ".xml")
        If Not File.Exists(FN) Then Return False
        Try
            Dim XD As New XmlDocument()
            XD.Load(FN)
            m_Template = XD.DocumentElement
        Catch ex As XmlException
            Return False
        End Try
        m_TemplateName = TemplateName
        m_XOff = XOffset
        m_YOff = YOffset
        Return True
    End Function

    ''' <summary>
    ''' Ends a print run: a single document not yet ended is dropped.
    ''' </summary>
    Public Sub ResetProg()
        m_Doc = Nothing
    End Sub

    '---------------------------------------------------------------- VAT returns

    Public Sub PrintVatRet(ByVal Data As IVR_PrintData)
        PrintOne(VatRetValues(Data), "VAT Return " & Data.VRN & " " & Data.ToDate)
    End Sub

    ''' <summary>
    ''' Starts one document (of NoOf pages); DocName "" names it after the template. Every
    ''' SingleDocPrint... call adds to it until SingleDocPrintVRetEnd writes it.
    ''' </summary>
    Public Sub SingleDocPrintVRetInit(ByVal NoOf As Integer, ByVal DocName As String)
        m_Doc = New PdfDoc()
        m_DocName = If(DocName = "", m_TemplateName, DocName)
    End Sub

    Public Sub SingleDocPrintVRet(ByVal Index As Integer, ByVal Data As IVR_PrintData)
        AddPage(VatRetValues(Data))
    End Sub

    Public Sub SingleDocPrintVRetEnd()
        EndDoc()
    End Sub

    Private Function VatRetValues(ByVal D As IVR_PrintData) As Dictionary(Of String, String)
        Dim V As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        V("CompanyName") = D.CompanyName
        V("Address") = JoinLines(D.Add1, D.Add2, D.Add3, D.Add4, D.Postcode)
        V("VRN") = D.VRN
        V("FromDate") = D.FromDate
        V("ToDate") = D.ToDate
        V("DueDate") = D.DueDate
        V("PrintedDate") = If(D.PrintedDate = "", Date.Today.ToString("dd/MM/yyyy"), D.PrintedDate)
        V("Box1") = Money(D.Box1_VATSalesandOP)
        V("Box2") = Money(D.Box2_VATAcqEC)
        V("Box3") = Money(D.Box3_VATTotal)
        V("Box4") = Money(D.Box4_VATRec)
        V("Box5") = Money(D.Box5_VATNet)
        V("Box6") = Money(D.Box6_NetSalesandOP)
        V("Box7") = Money(D.Box7_NetPurchase)
        V("Box8") = Money(D.Box8_NetSupplies)
        V("Box9") = Money(D.Box9_NetAcqEC)
        V("BalAmt") = Money(D.Box_BalAmt)
        V("Status") = If(D.IsSubmitted, "Submitted " & D.SubmittedDate, "Not submitted")
        Return V
    End Function

    '---------------------------------------------------------------- VAT number checks

    Public Sub PrintVRNCheck(ByVal TargetName As String, ByVal TargetVRN As String, ByVal Address As String, ByVal Postcode As String,
                             ByVal Country As String, ByVal Requester As String, ByVal Reference As String, ByVal ProcDate As String,
                             ByVal DocName As String)
        PrintOne(VRNValues(TargetName, TargetVRN, Address, Postcode, Country, Requester, Reference, ProcDate), DocName)
    End Sub

    Public Sub SingleDocPrintVRNCheck(ByVal Index As Integer, ByVal TargetName As String, ByVal TargetVRN As String, ByVal Address As String,
                                      ByVal Postcode As String, ByVal Country As String, ByVal Requester As String, ByVal Reference As String,
                                      ByVal ProcDate As String)
        AddPage(VRNValues(TargetName, TargetVRN, Address, Postcode, Country, Requester, Reference, ProcDate))
    End Sub

    Private Function VRNValues(ByVal TargetName As String, ByVal TargetVRN As String, ByVal Address As String, ByVal Postcode As String,
                               ByVal Country As String, ByVal Requester As String, ByVal Reference As String, ByVal ProcDate As String) As Dictionary(Of String, String)
        Dim V As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        V("Name") = TargetName
        V("VRN") = TargetVRN
        V("Address") = Address
        V("Postcode") = Postcode
        V("Country") = Country
        V("Requester") = Requester
        V("Reference") = Reference
        V("ProcDate") = ProcDate
        Return V
    End Function

    '---------------------------------------------------------------- Submission receipts

    Public Sub PrintVATREC(ByVal VRN As String, ByVal PeriodStart As String, ByVal PeriodEnd As String, ByVal PaymentDue As String,
                           ByVal Amount As String, ByVal Msg As String)
        PrintOne(RecValues(VRN, PeriodStart, PeriodEnd, PaymentDue, Amount, Msg), "VAT Receipt " & VRN & " " & PeriodEnd)
    End Sub

    Public Sub SingleDocPrintVATRECInit(ByVal NoOf As Integer)
        SingleDocPrintVRetInit(NoOf, "")
    End Sub

    Public Sub SingleDocPrintVATREC(ByVal Index As Integer, ByVal VRN As String, ByVal PeriodStart As String, ByVal PeriodEnd As String,
                                    ByVal PaymentDue As String, ByVal Amount As String, ByVal Msg As String)
        AddPage(RecValues(VRN, PeriodStart, PeriodEnd, PaymentDue, Amount, Msg))
    End Sub

    Public Sub SingleDocPrintVATRECEnd()
        EndDoc()
    End Sub

    Private Function RecValues(ByVal VRN As String, ByVal PeriodStart As String, ByVal PeriodEnd As String, ByVal PaymentDue As String,
                               ByVal Amount As String, ByVal Msg As String) As Dictionary(Of String, String)
        Dim V As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        V("VRN") = VRN
        V("PeriodStart") = PeriodStart
        V("PeriodEnd") = PeriodEnd
        V("PaymentDue") = PaymentDue
        V("Amount") = Amount
        V("Message") = Msg
        Return V
    End Function

    '---------------------------------------------------------------- Lists

    ''' <summary>
    ''' Prints the list's columns and rows in the template's Table, continuing on further pages.
    ''' </summary>
    Public Sub PrintTxnList(ByVal Title As String, ByVal LV As HSDVATControls.SortedLV, ByVal DocName As String)
        Dim V As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        V("Title") = Title
        V("PrintedDate") = Date.Today.ToString("dd/MM/yyyy")
        Dim Doc As New PdfDoc()
        Doc.NewPage()
        Draw(Doc, V)
        Dim T As XmlElement = CType(m_Template.SelectSingleNode("Table"), XmlElement)
        If T IsNot Nothing Then DrawTable(Doc, T, LV)
        Save(Doc, DocName)
    End Sub

    Private Sub DrawTable(ByVal Doc As PdfDoc, ByVal T As XmlElement, ByVal LV As ListView)
        Dim X As Decimal = Num(T, "X", 20D) + m_XOff
        Dim Y As Decimal = Num(T, "Y", 40D) + m_YOff
        Dim W As Decimal = Num(T, "Width", 170D)
        Dim RH As Decimal = Num(T, "RowHeight", 6D)
        Dim Sz As Decimal = Num(T, "Size", 9D)
        Dim Bottom As Decimal = Num(T, "Bottom", 280D)
        ' The columns share the table's width as they share the list's.
        Dim Tot As Integer = 0
        For Each C As ColumnHeader In LV.Columns
            Tot += Math.Max(C.Width, 0)
        Next
        Dim Xs As New List(Of Decimal)
        Dim cx As Decimal = X
        For Each C As ColumnHeader In LV.Columns
            Xs.Add(cx)
            cx += If(Tot > 0, W * Math.Max(C.Width, 0) / Tot, W / LV.Columns.Count)
        Next
        Dim Header = Sub()
                         For i As Integer = 0 To LV.Columns.Count - 1
                             Doc.Text(Xs(i), Y, Sz, True, LV.Columns(i).Text)
                         Next
                         Doc.Line(X, Y + 1.5D, X + W, Y + 1.5D)
                         Y += RH
                     End Sub
        Header()
        For Each Itm As ListViewItem In LV.Items
            If Y > Bottom Then
                Doc.NewPage()
                Y = 20D + m_YOff
                Header()
            End If
            For i As Integer = 0 To Math.Min(Itm.SubItems.Count, LV.Columns.Count) - 1
                Doc.Text(Xs(i), Y, Sz, False, Itm.SubItems(i).Text)
            Next
            Y += RH
        Next
    End Sub

    '---------------------------------------------------------------- Output

    Private Sub PrintOne(ByVal V As Dictionary(Of String, String), ByVal DocName As String)
        Dim Doc As New PdfDoc()
        Doc.NewPage()
        Draw(Doc, V)
        Save(Doc, DocName)
    End Sub

    ''' <summary>
    ''' Without SingleDocPrintVRetInit the page becomes a document of its own.
    ''' </summary>
    Private Sub AddPage(ByVal V As Dictionary(Of String, String))
        If m_Doc Is Nothing Then
            PrintOne(V, m_TemplateName)
            Exit Sub
        End If
        m_Doc.NewPage()
        Draw(m_Doc, V)
    End Sub

    Private Sub EndDoc()
        If m_Doc Is Nothing Then Exit Sub
        Save(m_Doc, m_DocName)
        m_Doc = Nothing
    End Sub

    ''' <summary>
    ''' Writes DocName.pdf, or DocName (2).pdf and so on when that name is taken. Characters a file
    ''' name can't hold become "-".
    ''' </summary>
    Private Sub Save(ByVal Doc As PdfDoc, ByVal DocName As String)
        Dim Nm As String = DocName
        For Each c As Char In Path.GetInvalidFileNameChars().Concat({"\"c, "/"c, ":"c})
            Nm = Nm.Replace(c, "-"c)
        Next
        Nm = Nm.Trim()
        If Nm = "" Then Nm = "Document"
        Dim FN As String = Path.Combine(OutFolder, Nm & ".pdf")
        Dim n As Integer = 1
        While File.Exists(FN)
            n += 1
            FN = Path.Combine(OutFolder, Nm & " (" & n & ").pdf")
        End While
        Doc.Save(FN)
    End Sub

    Private Sub Draw(ByVal Doc As PdfDoc, ByVal V As Dictionary(Of String, String))
        If m_Template Is Nothing Then Throw New InvalidOperationException("No print template is loaded.")
        For Each E As XmlNode In m_Template.ChildNodes
            Dim El As XmlElement = TryCast(E, XmlElement)
            If El Is Nothing Then Continue For
            Select Case El.Name
                Case "Text"
                    Place(Doc, El, El.InnerText)
                Case "Field"
                    Dim S As String = ""
                    If V.TryGetValue(El.GetAttribute("Name"), S) Then Place(Doc, El, S)
                Case "Line"
                    Doc.Line(Num(El, "X1", 0D) + m_XOff, Num(El, "Y1", 0D) + m_YOff, Num(El, "X2", 0D) + m_XOff, Num(El, "Y2", 0D) + m_YOff)
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Writes S line by line (at 1.2 times the size apart), wrapping at Width when it is given.
    ''' </summary>
    Private Sub Place(ByVal Doc As PdfDoc, ByVal El As XmlElement, ByVal S As String)
        If S Is Nothing Then Exit Sub
        Dim X As Decimal = Num(El, "X", 0D) + m_XOff
        Dim Y As Decimal = Num(El, "Y", 0D) + m_YOff
        Dim Sz As Decimal = Num(El, "Size", 10D)
        Dim Bold As Boolean = El.GetAttribute("Bold") = "1"
        Dim Right As Boolean = String.Equals(El.GetAttribute("Align"), "Right", StringComparison.OrdinalIgnoreCase)
        Dim W As Decimal = Num(El, "Width", 0D)
        For Each Ln As String In Wrap(S, W, Sz)
            Doc.Text(If(Right, X - PdfDoc.TextWidth(Ln, Sz), X), Y, Sz, Bold, Ln)
            Y += Sz * 1.2D * 25.4D / 72D
        Next
    End Sub

    Private Shared Function Wrap(ByVal S As String, ByVal W As Decimal, ByVal Sz As Decimal) As List(Of String)
        Dim R As New List(Of String)
        For Each Para As String In S.Replace(vbCrLf, vbLf).Replace(vbCr, vbLf).Split(CChar(vbLf))
            If W <= 0 Then
                R.Add(Para)
                Continue For
            End If
            Dim Cur As String = ""
            For Each Wd As String In Para.Split(" "c)
                Dim T As String = If(Cur = "", Wd, Cur & " " & Wd)
                If Cur <> "" AndAlso PdfDoc.TextWidth(T, Sz) > W Then
                    R.Add(Cur)
                    Cur = Wd
                Else
                    Cur = T
                End If
            Next
            R.Add(Cur)
        Next
        Return R
    End Function

    Private Shared Function Num(ByVal El As XmlElement, ByVal Att As String, ByVal Def As Decimal) As Decimal
        Dim S As String = El.GetAttribute(Att)
        Dim D As Decimal
        If Decimal.TryParse(S, Globalization.NumberStyles.Number, Globalization.CultureInfo.InvariantCulture, D) Then Return D
        Return Def
    End Function

    Private Shared Function Money(ByVal D As Decimal) As String
        Dim S As String = Math.Abs(D).ToString("#,##0.00", Globalization.CultureInfo.InvariantCulture)
        Return If(D < 0, "-£", "£") & S
    End Function

    Private Shared Function JoinLines(ParamArray Parts() As String) As String
        Return String.Join(vbLf, Parts.Where(Function(p) p IsNot Nothing AndAlso p.Trim() <> "").Select(Function(p) p.Trim()))
    End Function
End Class
