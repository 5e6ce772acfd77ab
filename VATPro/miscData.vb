' Moves values between WinForms controls and XML elements named after those controls, and reads
' text from XPath matches by joining or summing them. GovTalk VAT declaration responses are read
' in two ways. GetResData binds namespace prefixes from the xmlns attributes it finds at each
' level. ReadXML instead strips namespaces with regular expressions, so unprefixed paths work in
' GetIRMark and GetDataFromXML. PrintRecs filters receipt files down to those that exist, pulls
' fields from each one and passes them to a template printer. GetVRPrintDatFromObj maps a VAT
' return and its registration onto print data.
Imports LandaVio

Module miscData

    ''' <summary>
    ''' Only GroupBoxes are searched recursively; controls inside other containers are left
    ''' untouched. ucShrtFldr is reset only when it sits directly on the form, because ClearFormGB
    ''' does not handle it.
    ''' </summary>
    Public Sub ClearForm(ByRef frm As Form)
        For Each c As Control In frm.Controls
            If TypeOf c Is GroupBox Then ClearFormGB(DirectCast(c, GroupBox))
            If TypeOf c Is TextBox Then c.Text = ""
            ' SelectedIndex = -1 removes the current selection.
            If TypeOf c Is ComboBox Then DirectCast(c, ComboBox).SelectedIndex = -1
            If TypeOf c Is ucShrtFldr Then DirectCast(c, ucShrtFldr).Folder = ""
        Next
    End Sub

    Public Sub ClearFormGB(ByRef frm As GroupBox)
        For Each c As Control In frm.Controls
            If TypeOf c Is GroupBox Then ClearFormGB(DirectCast(c, GroupBox))
            If TypeOf c Is TextBox Then c.Text = ""
            If TypeOf c Is ComboBox Then DirectCast(c, ComboBox).SelectedIndex = -1
        Next
    End Sub

    Public Sub AddColumn(ByRef lc As List(Of ColumnHeader), ByVal Txt As String, ByVal Width As Integer, ByVal Alg As ListViewAlignment)
        Dim Col As New ColumnHeader

        Col.Text = Txt
        Col.Width = Width
        Col.TextAlign = Alg
        lc.Add(Col)
    End Sub

    ''' <summary>
    ''' The control's Name is used as a relative XPath under Node. If no element matches, InnerText
    ''' raises an error, which is skipped, so the TextBox keeps its old text.
    ''' </summary>
    Public Sub SetTextboxTest(ByRef Node As Xml.XmlNode, ByRef TB As TextBox)
        On Error Resume Next

        TB.Text = Node.SelectSingleNode(TB.Name).InnerText
    End Sub

    Public Sub SetCombobox(ByRef Node As Xml.XmlNode, ByRef TB As ComboBox)
        On Error Resume Next

        TB.Text = Node.SelectSingleNode(TB.Name).InnerText
    End Sub

    ''' <summary>
    ''' Finds or creates a child element named after the TextBox and writes its text, the reverse of
    ''' SetTextbox. Errors such as a Name that is not a valid XML name are skipped, and nothing is
    ''' written.
    ''' </summary>
    Public Sub SetNodeTest(ByRef Doc As Xml.XmlDocument, ByRef Node As Xml.XmlNode, ByRef TB As TextBox)
        On Error Resume Next

        Dim Nd As Xml.XmlElement

        Nd = Node.SelectSingleNode(TB.Name)
        If Nd Is Nothing Then
            Nd = Doc.CreateElement(TB.Name)
            Node.AppendChild(Nd)
        End If
        Nd.InnerText = TB.Text
    End Sub

    Public Sub SetNodeCB(ByRef Doc As Xml.XmlDocument, ByRef Node As Xml.XmlNode, ByRef TB As ComboBox)
        On Error Resume Next

        Dim Nd As Xml.XmlElement

        Nd = Node.SelectSingleNode(TB.Name)
        If Nd Is Nothing Then
            Nd = Doc.CreateElement(TB.Name)
            Node.AppendChild(Nd)
        End If
        Nd.InnerText = TB.Text
    End Sub

    ''' <summary>
    ''' Same find-or-create pattern with an explicit element name, for values that do not come from
    ''' a control.
    ''' </summary>
    Public Sub SetNodeText(ByRef Doc As Xml.XmlDocument, ByRef Node As Xml.XmlNode, ByRef Nm As String, ByRef V As String)
        On Error Resume Next

        Dim Nd As Xml.XmlElement

        Nd = Node.SelectSingleNode(Nm)
        If Nd Is Nothing Then
            Nd = Doc.CreateElement(Nm)
            Node.AppendChild(Nd)
        End If
        Nd.InnerText = V
    End Sub

    ''' <summary>
    ''' Joins the InnerText of every match with Sep, which defaults to a blank line. With Sep "  "
    ''' and matches "A" and "B", the result is "A  B". Trim removes only spaces, so line breaks at
    ''' the ends survive. Returns "" when nothing matches.
    ''' </summary>
    Public Function GetTextNMS(ByRef Node As Xml.XmlNode, ByRef N As String, NSM As Xml.XmlNamespaceManager, Optional ByVal Sep As String = vbCrLf & vbCrLf) As String
        Dim Nl As Xml.XmlNodeList, i As Integer, sRes As String = ""

        On Error Resume Next
        GetTextNMS = ""
        Nl = Node.SelectNodes(N, NSM)
        For i = 0 To Nl.Count - 1
            sRes &= IIf(i > 0, Sep, "") & Nl(i).InnerText
        Next i

        GetTextNMS = Trim(sRes)
    End Function

    ''' <summary>
    ''' Adds up ToCurrency of every match. If the values come out as 10.50 and 2.25, the result is
    ''' 12.75. The sum is turned into a string by Trim$ and converted back to Decimal on return, and
    ''' it stays 0 when nothing matches.
    ''' </summary>
    Public Function GetTextNMSDec(ByRef Node As Xml.XmlNode, ByRef N As String, NSM As Xml.XmlNamespaceManager) As Decimal
        Dim Nl As Xml.XmlNodeList, i As Integer, sRes As Decimal = 0D

        On Error Resume Next
        GetTextNMSDec = 0D
        Nl = Node.SelectNodes(N, NSM)
        For i = 0 To Nl.Count - 1
            sRes += ToCurrency(Nl(i).InnerText)
        Next i

        GetTextNMSDec = Trim$(sRes)
    End Function

    ''' <summary>
    ''' Joins matches like GetTextNMS, but a result that is blank or just "-" after trimming becomes
    ''' "0". This lets callers treat it as a number.
    ''' </summary>
    Public Function GetTextNMSOIfB(ByRef Node As Xml.XmlNode, ByRef N As String, NSM As Xml.XmlNamespaceManager, Optional ByVal Sep As String = vbCrLf & vbCrLf) As String
        Dim Nl As Xml.XmlNodeList, i As Integer, sRes As String = ""

        On Error Resume Next
        GetTextNMSOIfB = ""
        Nl = Node.SelectNodes(N, NSM)
        For i = 0 To Nl.Count - 1
            sRes &= IIf(i > 0, Sep, "") & Nl(i).InnerText
        Next i

        If Trim$(sRes) = "" Then sRes = "0"
        If Trim$(sRes) = "-" Then sRes = "0"
        GetTextNMSOIfB = Trim$(sRes)
    End Function

    ''' <summary>
    ''' Has no namespace manager, so only unprefixed names match; it is meant for documents whose
    ''' namespaces were removed by ReadXML.
    ''' </summary>
    Public Function GetText(ByRef Node As Xml.XmlNode, ByRef N As String, Optional ByVal Sep As String = vbCrLf & vbCrLf) As String
        Dim Nl As Xml.XmlNodeList, i As Integer, sRes As String = ""

        On Error Resume Next
        GetText = ""
        Nl = Node.SelectNodes(N)
        For i = 0 To Nl.Count - 1
            sRes &= IIf(i > 0, Sep, "") & Nl(i).InnerText
        Next i

        GetText = Trim$(sRes)
    End Function

    ''' <summary>
    ''' Same as the node overload, but the XPath is evaluated from the document root.
    ''' </summary>
    Public Function GetText(ByRef Doc As Xml.XmlDocument, ByRef N As String, Optional ByVal Sep As String = vbCrLf & vbCrLf) As String
        Dim Nl As Xml.XmlNodeList, i As Integer, sRes As String = ""

        On Error Resume Next
        GetText = ""
        Nl = Doc.SelectNodes(N)
        For i = 0 To Nl.Count - 1
            sRes &= IIf(i > 0, Sep, "") & Nl(i).InnerText
        Next i

        GetText = Trim$(sRes)
    End Function

    ''' <summary>
    ''' Has no error trap, so an invalid XPath throws instead of returning False.
    ''' </summary>
    Public Function DoesNodeExist(ByRef Node As Xml.XmlNode, ByRef N As String) As Boolean
        Return Not (Node.SelectSingleNode(N) Is Nothing)
    End Function

    Public Function DoesNodeExistNMS(ByRef Node As Xml.XmlNode, ByRef N As String, NMS As Xml.XmlNamespaceManager) As Boolean
        Return Not (Node.SelectSingleNode(N, NMS) Is Nothing)
    End Function

    Public Sub SetTextbox(ByRef Node As Xml.XmlNode, ByRef TB As TextBox)
        On Error Resume Next

        TB.Text = Node.SelectSingleNode(TB.Name).InnerText
    End Sub

    Public Sub SetNode(ByRef Doc As Xml.XmlDocument, ByRef Node As Xml.XmlNode, ByRef TB As TextBox)
        On Error Resume Next

        Dim Nd As Xml.XmlElement

        Nd = Node.SelectSingleNode(TB.Name)
        If Nd Is Nothing Then
            Nd = Doc.CreateElement(TB.Name)
            Node.AppendChild(Nd)
        End If
        Nd.InnerText = TB.Text
    End Sub

    ''' <summary>
    ''' ReadXML removes namespaces, which lets the plain GovTalkMessage path match; returns "" when
    ''' there is no IRmark.
    ''' </summary>
    Public Function GetIRMark(ByVal F As String) As String
        Dim Doc As Xml.XmlDocument, N As String
        GetIRMark = ""
        Doc = ReadXML(F)
        N = "GovTalkMessage/Body/IRenvelope/IRheader/IRmark"
        GetIRMark = GetText(Doc, N)
    End Function

    Public Function GetResData(ByVal F As String, ByVal IsFile As Boolean) As ResData

        GetResData = New ResData
        Dim Doc As New Xml.XmlDocument
        ' With no resolver, external DTDs and entities are not fetched while loading.
        Doc.XmlResolver = Nothing
        If IsFile Then
            Doc.Load(F)
        Else
            Doc.LoadXml(F)
        End If
        '<ns0:GovTalkMessage xmlns:ns0="http://www.govtalk.gov.uk/CM/envelope">
        'Set up NS manager
        Dim NMS As New Xml.XmlNamespaceManager(Doc.NameTable)

        '<xmlns="http://www.govtalk.gov.uk/taxation/vat/vatdeclarationresponse/3">

        NMS.AddNamespace("gms", Doc.DocumentElement.Attributes("xmlns").Value)

        ' The root must carry a default xmlns attribute; otherwise binding the gms prefix just
        ' above throws before this line.
        Dim Body As Xml.XmlElement = Doc.SelectSingleNode("gms:GovTalkMessage/gms:Body", NMS)
        Dim Sr As Xml.XmlElement
        Dim Rd As Xml.XmlElement
        Dim Vdr As Xml.XmlElement
        Dim Head As Xml.XmlElement

        ' Each level binds its prefix from the first child's xmlns attribute. If any level is
        ' missing, the remaining ResData fields keep their defaults.
        If Not (Body Is Nothing) Then
            'Get SuccessResponse
            AddToNMS(NMS, "sr", NameSpaceOf1stChild(Body))
            ' If the first child has no xmlns attribute, AddToNMS binds nothing and selecting with
            ' the unbound sr prefix throws.
            Sr = Body.SelectSingleNode("sr:SuccessResponse", NMS)
            If Not (Sr Is Nothing) Then
                'Get ResponseData
                Rd = Sr.SelectSingleNode("sr:ResponseData", NMS)
                If Not Rd Is Nothing Then
                    'Get VATDeclarationResponse
                    AddToNMS(NMS, "vdr", NameSpaceOf1stChild(Rd))
                    Vdr = Rd.SelectSingleNode("vdr:VATDeclarationResponse", NMS)
                    If Not Vdr Is Nothing Then
                        Head = Vdr.SelectSingleNode("vdr:Body", NMS)
                        If Not Head Is Nothing Then
                            GetResData.PaymentDueDate = GetTextNMS(Head, "vdr:PaymentDueDate", NMS)
                            GetResData.VATDeclarationReference = GetTextNMS(Head, "vdr:VATDeclarationReference", NMS)
                            GetResData.ReceiptTimestamp = GetTextNMS(Head, "vdr:ReceiptTimestamp", NMS)
                            GetResData.PaymentNotificationNarrative = GetTextNMS(Head, "vdr:PaymentNotification/vdr:Narrative", NMS)
                            GetResData.NetVAT = GetTextNMSDec(Head, "vdr:PaymentNotification/vdr:NetVAT", NMS)
                            ' The indicators are "Y" whenever the element is present, whatever its
                            ' content.
                            GetResData.NilPaymentIndicator = IIf(DoesNodeExistNMS(Head, "vdr:PaymentNotification/vdr:NilPaymentIndicator", NMS), "Y", "N")
                            GetResData.RepaymentIndicator = IIf(DoesNodeExistNMS(Head, "vdr:PaymentNotification/vdr:RepaymentIndicator", NMS), "Y", "N")
                            GetResData.DirectDebitCollectionDate = GetTextNMS(Head, "vdr:PaymentNotification/vdr:DirectDebitPaymentStatus/vdr:CollectionDate", NMS)
                            GetResData.PaymentRequestDirectDebitInstructionStatus = GetTextNMS(Head, "vdr:PaymentNotification/vdr:PaymentRequest/vdr:DirectDebitInstructionStatus", NMS)
                            GetResData.AASBalancingPayment = GetTextNMSDec(Head, "vdr:PaymentNotification/vdr:AASBalancingPayment", NMS)
                            ' Information narratives are joined with two spaces instead of the
                            ' default blank line.
                            GetResData.InformationNotificationNarrative = GetTextNMS(Head, "vdr:InformationNotification/vdr:Narrative", NMS, "  ")
                        End If
                    End If
                End If
            End If
        End If

    End Function

    ''' <summary>
    ''' Empty URLs are skipped, so the prefix stays unbound.
    ''' </summary>
    Private Sub AddToNMS(ByRef NMS As Xml.XmlNamespaceManager, ByVal Nm As String, ByVal URL As String)
        If URL <> "" Then NMS.AddNamespace(Nm, URL)
    End Sub

    ''' <summary>
    ''' Reads only a literal xmlns attribute on the first child, not an inherited or prefixed
    ''' namespace; returns "" when the node is Nothing, has no children, or has no such attribute.
    ''' </summary>
    Private Function NameSpaceOf1stChild(ByVal nd As Xml.XmlNode) As String
        Dim att As Xml.XmlAttribute

        NameSpaceOf1stChild = ""
        If Not nd Is Nothing AndAlso nd.HasChildNodes Then
            att = nd.FirstChild.Attributes("xmlns")
            If Not (att Is Nothing) Then NameSpaceOf1stChild = att.Value
        End If
    End Function

    ''' <summary>
    ''' Works on a namespace-stripped document, so plain paths are used. Every level up to Header
    ''' and Body must exist, or a null reference is raised, which PrintRecs catches. Msg collects up
    ''' to four messages, separated by blank lines.
    ''' </summary>
    Private Sub GetDataFromXML(ByVal File As String, ByRef VRN As String, ByRef PSD As String, ByRef PED As String, ByRef PDD As String, ByRef PA As String, ByRef Msg As String)
        Dim doc As System.Xml.XmlDocument
        Dim SuccessNode As Xml.XmlElement
        Dim RespData As Xml.XmlElement, VatDecRes As Xml.XmlElement, Header As Xml.XmlElement
        Dim Body As Xml.XmlElement

        doc = ReadXML(File)
        SuccessNode = doc.SelectSingleNode("GovTalkMessage/Body/SuccessResponse")
        RespData = SuccessNode.SelectSingleNode("ResponseData")
        VatDecRes = RespData.SelectSingleNode("VATDeclarationResponse")
        Header = VatDecRes.SelectSingleNode("Header")
        Body = VatDecRes.SelectSingleNode("Body")
        VRN = GetText(Body, "VATDeclarationReference")
        PSD = GetText(Header, "VATPeriod/PeriodStartDate")
        PED = GetText(Header, "VATPeriod/PeriodEndDate")
        PDD = GetText(Body, "PaymentDueDate")
        PA = GetText(Body, "PaymentNotification/NetVAT")
        Msg = AddtoStr("", GetText(SuccessNode, "IRmarkReceipt/Message"))
        Msg = AddtoStr(Msg, GetText(SuccessNode, "Message"))
        Msg = AddtoStr(Msg, GetText(Body, "PaymentNotification/Narrative"))
        Msg = AddtoStr(Msg, GetText(Body, "InformationNotification/Narrative"))

    End Sub

    ''' <summary>
    ''' A blank line is inserted only when both parts are non-empty: ("", "X") gives "X", while
    ''' ("A", "B") gives A, a blank line, then B.
    ''' </summary>
    Private Function AddtoStr(ByVal S1 As String, ByVal S2 As String) As String
        If S1 <> "" And S2 <> "" Then
            AddtoStr = S1 & vbNewLine & vbNewLine & S2
        Else
            AddtoStr = S1 & S2
        End If
    End Function

    ''' <summary>
    ''' F is a file path; StripOutNS reads the file and removes namespaces before parsing.
    ''' </summary>
    Private Function ReadXML(ByVal File As String) As Xml.XmlDocument
        Dim S As String = StripOutNS(File, True)
        ReadXML = New Xml.XmlDocument
        ReadXML.XmlResolver = Nothing
        ReadXML.LoadXml(S)
    End Function

    ''' <summary>
    ''' The argument is XML text, not a path.
    ''' </summary>
    Private Function ReadXMLFromString(ByVal File As String) As Xml.XmlDocument
        Dim S As String = StripOutNS(File, False)
        ReadXMLFromString = New Xml.XmlDocument
        ReadXMLFromString.XmlResolver = Nothing
        ReadXMLFromString.LoadXml(S)
    End Function

    ''' <summary>
    ''' The order matters. Declarations are removed first: `&lt;ns0:GovTalkMessage
    ''' xmlns:ns0="u"&gt;` becomes `&lt;ns0:GovTalkMessage&gt;`, then `&lt;GovTalkMessage&gt;`. If
    ''' prefixes were removed first, ` xmlns:ns0="u"` would survive as an ordinary ns0 attribute.
    ''' </summary>
    Private Function StripOutNS(ByVal File As String, ByVal IsFile As Boolean) As String
        Dim rd As IO.FileStream, sR As IO.StreamReader
        Dim S As String

        StripOutNS = ""
        If IsFile Then
            rd = New IO.FileStream(File, IO.FileMode.Open, IO.FileAccess.Read)
            sR = New IO.StreamReader(rd)

            S = sR.ReadToEnd()
            sR.Close()
            rd.Close()
        Else
            S = File
        End If

        S = Text.RegularExpressions.Regex.Replace(S, " xmlns:[^=]*=""[^""]*""", "")
        S = Text.RegularExpressions.Regex.Replace(S, " xmlns=""[^""=]*""", "")
        ' Drops prefixes on attributes; the two lines after it drop prefixes on opening and
        ' closing tags.
        S = Text.RegularExpressions.Regex.Replace(S, " [^/ ="":<>]*:", " ")
        S = Text.RegularExpressions.Regex.Replace(S, "<[^/ ="":<>]*:", "<")
        S = Text.RegularExpressions.Regex.Replace(S, "</[^/ ="":<>]*:", "</")

        StripOutNS = S
    End Function

    Public Sub PrintRecs(ByVal R() As String)
        Dim TP As HSDRTIPrinting.TemplatePrinter = Nothing

        Try
            ' Nothing is printed unless at least one listed file exists.
            If HasValidRec(R) Then
                Dim VATRecs() As String = CreatePths(R)

                TP = New HSDRTIPrinting.TemplatePrinter
                TP.AppDataPathString = AppDataPath
                ' The printer is prepared for the number of existing files; CreatePths keeps only
                ' those.
                If TP.PrepPrinter(False, UBound(VATRecs) + 1, True) Then
                    TP.LoadTemplate("VATREC", 0D, 0D)
                    ' UBound > 0 means two or more records. A single record always goes through
                    ' PrintVATREC, even for single-document templates.
                    If TP.SingleDoc AndAlso UBound(VATRecs) > 0 Then
                        'Is a single load template, so call new proc
                        TP.SingleDocPrintVATRECInit(UBound(VATRecs) + 1)
                        For i As Integer = 0 To UBound(VATRecs)
                            Dim VRN As String = "", PSD As String = "", PED As String = "", PDD As String = "", PA As String = "", Msg As String = ""
                            GetDataFromXML(VATRecs(i), VRN, PSD, PED, PDD, PA, Msg)
                            TP.SingleDocPrintVATREC(i, VRN, PSD, PED, PDD, PA, Msg)
                        Next
                        TP.SingleDocPrintVATRECEnd()
                    Else
                        For i As Integer = 0 To UBound(VATRecs)
                            Dim VRN As String = "", PSD As String = "", PED As String = "", PDD As String = "", PA As String = "", Msg As String = ""
                            GetDataFromXML(VATRecs(i), VRN, PSD, PED, PDD, PA, Msg)
                            TP.PrintVATREC(VRN, PSD, PED, PDD, PA, Msg)
                        Next
                    End If
                    TP.ResetProg()

                End If
            End If


        Catch ex As Exception
            ' Resets progress on failure too, then shows the message and stack trace instead of
            ' rethrowing.
            If Not (TP Is Nothing) Then TP.ResetProg()
            MsgBox(ex.Message)
            MsgBox(ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Keeps only non-empty paths that exist, growing the array one slot at a time. {"a.xml", "",
    ''' "gone.xml"}, with only a.xml present, gives {"a.xml"}. Returns Nothing when none qualify.
    ''' </summary>
    Private Function CreatePths(ByVal R() As String) As String()
        Dim Res() As String = Nothing, Pos As Integer = 0
        If Not (R Is Nothing) Then
            For i As Integer = 0 To UBound(R)
                If R(i) <> "" Then
                    If My.Computer.FileSystem.FileExists(R(i)) Then
                        ReDim Preserve Res(Pos)
                        Res(Pos) = R(i)
                        Pos += 1
                    End If
                End If
            Next
        End If
        Return Res
    End Function

    ''' <summary>
    ''' Returns True at the first existing path; it is False for Nothing or when no file exists.
    ''' </summary>
    Private Function HasValidRec(ByVal R() As String) As Boolean
        HasValidRec = False
        If Not (R Is Nothing) Then
            For i As Integer = 0 To UBound(R)
                If My.Computer.FileSystem.FileExists(R(i)) Then Return True
            Next
        End If
    End Function

    Public Function GetVRPrintDatFromObj(ByVal Ret As VATReturn) As LandaVioClass.VatRetData
        ' The registration is looked up by the return's vatRegistrationID and supplies the name,
        ' address and VRN; the return supplies the period and box values.
        Dim Dat As New LandaVioClass.VatRetData, Org As VATReg = My.Application.DataCon.GetVATReg(cLongS(Ret.vatRegistrationID))

        Dat.CompanyName = Org.CompanyName
        Dat.Add1 = Org.CompanyAddress1
        Dat.Add2 = Org.CompanyAddress2
        Dat.Add3 = Org.CompanyAddress3
        Dat.Add4 = Org.CompanyAddress4
        Dat.Postcode = Org.CompanyPostcode
        Dat.VRN = Org.VRN
        Dat.FromDate = Ret.periodStartDate
        Dat.ToDate = Ret.periodEndDate
        Dat.DueDate = Ret.returnDueDate
        Dat.PrintedDate = FormatXD(Now)
        Dat.Box1_VATSalesandOP = Ret.VATSales
        Dat.Box2_VATAcqEC = Ret.VATAquisitions
        Dat.Box3_VATTotal = Ret.VATTotal
        Dat.Box4_VATRec = Ret.VATPurchases
        Dat.Box5_VATNet = Ret.VATNet
        Dat.Box6_NetSalesandOP = Ret.totalSales
        Dat.Box7_NetPurchase = Ret.totalPurchases
        Dat.Box8_NetSupplies = Ret.totalSupplies
        Dat.Box9_NetAcqEC = Ret.totalAquisitions
        ' The balance is fixed at zero, the return is always marked submitted, and the printed
        ' date is the current time.
        Dat.Box_BalAmt = 0D
        Dat.IsSubmitted = True
        Dat.SubmittedDate = Ret.submittedDate

        Return Dat
    End Function

End Module
