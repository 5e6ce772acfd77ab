' Exposes the application's configuration as module properties backed by XML files. Product-wide
' values come from the settings file and per-user choices from the user settings file, each
' addressed by a slash-separated path under the VATPRO root. Every read opens and parses the file
' afresh and returns an empty string when the file or node is absent. Every write loads the file,
' creates any missing elements through GetNode and saves it back, so nothing is cached between
' calls. Typed properties convert the stored strings to booleans, decimals or dates, and two
' helpers build numbered output file names inside the folder returned by Folder.
Imports LandaVio.GlobalProcs

Partial Module Properties

    ''' <summary>
    ''' Product-wide value read from the settings file; it is empty when the file or the node is
    ''' missing.
    ''' </summary>
    Public ReadOnly Property VENDORID() As String
        Get
            Return Settings("VATPRO/ProductDetails/VendorID")
        End Get
    End Property
    Public ReadOnly Property PRODNM() As String
        Get
            Return My.Application.Info.ProductName
        End Get
    End Property

    Public ReadOnly Property PRODVER() As String
        Get
            Return My.Application.Info.Version.ToString()
        End Get
    End Property

    ''' <summary>
    ''' The connection's value is converted to a string before SToB, so whatever type
    ''' GetProcFuncEnabled returns is accepted; DATACOLS, NOT1ST and CELLNAME follow the same
    ''' pattern with their own keys.
    ''' </summary>
    Public ReadOnly Property DATAROWS() As Boolean
        Get
            'Check introduced on March 3rd 2020
            Return SToB(CStr(My.Application.DataCon.GetProcFuncEnabled("DATAROWS")))
        End Get
    End Property

    Public ReadOnly Property DATACOLS() As Boolean
        Get
            'Check introduced on March 3rd 2020
            Return SToB(CStr(My.Application.DataCon.GetProcFuncEnabled("DATACOLS")))
        End Get
    End Property

    Public ReadOnly Property NOT1ST() As Boolean
        Get
            'Check introduced on March 3rd 2020
            Return SToB(CStr(My.Application.DataCon.GetProcFuncEnabled("NOT1ST")))
        End Get
    End Property

    Public ReadOnly Property CELLNAME() As Boolean
        Get
            'Check introduced on March 3rd 2020
            Return SToB(CStr(My.Application.DataCon.GetProcFuncEnabled("CELLNAME")))
        End Get
    End Property

    ''' <summary>
    ''' The three ShowProcFunc switches store "1" for true and "0" for false in the user settings
    ''' file and are read back through SToB.
    ''' </summary>
    Public Property ProcFuncPurc() As Boolean
        Get
            Return SToB(UserSettings("VATPRO/ShowProcFunc/Purchases"))
        End Get
        Set(ByVal Value As Boolean)
            UserSettings("VATPRO/ShowProcFunc/Purchases") = IIf(Value, "1", "0")
        End Set
    End Property

    Public Property ProcFuncSale() As Boolean
        Get
            Return SToB(UserSettings("VATPRO/ShowProcFunc/Sales"))
        End Get
        Set(ByVal Value As Boolean)
            UserSettings("VATPRO/ShowProcFunc/Sales") = IIf(Value, "1", "0")
        End Set
    End Property

    Public Property ProcFuncVATRet() As Boolean
        Get
            Return SToB(UserSettings("VATPRO/ShowProcFunc/VATReturns"))
        End Get
        Set(ByVal Value As Boolean)
            UserSettings("VATPRO/ShowProcFunc/VATReturns") = IIf(Value, "1", "0")
        End Set
    End Property

    ''' <summary>
    ''' Normalised in both directions to "" or "1": any stored or supplied value other than "" or
    ''' "0" becomes "1", so a stored "yes" reads as "1" and SubServer then picks the test server.
    ''' </summary>
    Public Property SERVSTAT() As String
        Get
            Dim V As String = UserSettings("VATPRO/TestSettings/ServerStatus")
            If V = "" Or V = "0" Then
                V = ""
            Else
                V = "1"
            End If
            Return V
        End Get
        Set(ByVal Value As String)
            Dim V As String = IIf(Value = "" Or Value = "0", "", "1")
            UserSettings("VATPRO/TestSettings/ServerStatus") = V
        End Set
    End Property
    ''' <summary>
    ''' Stored and returned verbatim, with none of the normalising that SERVSTAT applies.
    ''' </summary>
    Public Property TESTINLIVE() As String
        Get
            Return UserSettings("VATPRO/TestSettings/TestInLive")
        End Get
        Set(ByVal Value As String)
            UserSettings("VATPRO/TestSettings/TestInLive") = Value
        End Set
    End Property

    Public ReadOnly Property TIMESTAMP() As String
        Get
            Return UserSettings("VATPRO/TestSettings/TimeStamp")
        End Get
    End Property


    ''' <summary>
    ''' These values sit under the NamesSpaces node of the settings file and are returned unchanged,
    ''' so the node name in the file must be spelled exactly that way.
    ''' </summary>
    Public ReadOnly Property VATNS() As String
        Get
            Return Settings("VATPRO/NamesSpaces/VAT")
        End Get
    End Property

    Public ReadOnly Property ECNS() As String
        Get
            Return Settings("VATPRO/NamesSpaces/ECSL")
        End Get
    End Property


    Public ReadOnly Property VATCORENS() As String
        Get
            Return Settings("VATPRO/NamesSpaces/VATCORE")

        End Get
    End Property

    Public ReadOnly Property ECVers() As String
        Get
            Return Settings("VATPRO/NamesSpaces/ECVers")

        End Get
    End Property
    Public ReadOnly Property ECSchemaLoc() As String
        Get
            Return Settings("VATPRO/NamesSpaces/schemaLocation")
        End Get
    End Property
    Public ReadOnly Property ECccts() As String
        Get
            Return Settings("VATPRO/NamesSpaces/ccts")

        End Get
    End Property
    Public ReadOnly Property ECxsi() As String
        Get
            Return Settings("VATPRO/NamesSpaces/xsi")

        End Get
    End Property
    Public ReadOnly Property ECn1() As String
        Get
            Return Settings("VATPRO/NamesSpaces/n1")

        End Get
    End Property

    Public ReadOnly Property ECUBLCurrencyCodelist() As String
        Get
            Return Settings("VATPRO/NamesSpaces/UBLCurrencyCodelist")

        End Get
    End Property

    ''' <summary>
    ''' Only the exact value "1" selects the Test entry, and SERVSTAT turns every stored value other
    ''' than "" or "0" into "1".
    ''' </summary>
    Public ReadOnly Property SubServer() As String
        Get
            If SERVSTAT = "1" Then
                Return Settings("VATPRO/Servers/Test")
            Else
                Return Settings("VATPRO/Servers/Main")
            End If
        End Get
    End Property

    Public ReadOnly Property StatServer() As String
        Get
            Return Settings("VATPRO/Servers/Stat")
        End Get
    End Property


    Public ReadOnly Property LicTestServer() As String
        Get
            Return Settings("VATPRO/Servers/LicTest")
        End Get
    End Property

    ''' <summary>
    ''' Reads one node of the settings file by an XPath relative to the document, such as
    ''' "VATPRO/Servers/Main", and reloads the whole file on every call.
    ''' </summary>
    Private Property Settings(ByVal N As String) As String
        Get
            Dim V As String = ""
            Dim xDoc As Xml.XmlDocument
            Dim xNd As Xml.XmlNode

            ' Passing the Hidden attribute to Dir lets a hidden settings file be found; a missing
            ' file yields "" instead of an exception.
            If Dir(SettingsFile, FileAttribute.Hidden) <> "" Then
                xDoc = New Xml.XmlDocument
                xDoc.Load(SettingsFile)
                xNd = xDoc.SelectSingleNode(N)
                ' A missing node also yields "", so callers cannot tell an absent setting from an
                ' empty one.
                If Not xNd Is Nothing Then
                    V = xNd.InnerText
                End If
                xNd = Nothing
                xDoc = Nothing
            End If

            Return V

        End Get
        Set(ByVal Value As String)
            ' The setter calls Load without the Dir check, so the file must already exist; GetNode
            ' creates any missing elements along the path before the text is written and the whole
            ' document is saved.
            Dim xNd As Xml.XmlNode
            Dim xDoc As Xml.XmlDocument
            xDoc = New Xml.XmlDocument
            xDoc.Load(SettingsFile)
            xNd = GetNode(xDoc, N)
            xNd.InnerText = Value
            xDoc.Save(SettingsFile)
            xNd = Nothing
            xDoc = Nothing

        End Set

    End Property

    ''' <summary>
    ''' Same read and write scheme against the per-user file; Dir is called without the Hidden
    ''' attribute here, so a hidden user settings file reads as absent.
    ''' </summary>
    Private Property UserSettings(ByVal N As String) As String
        Get
            Dim V As String = ""
            Dim xDoc As Xml.XmlDocument
            Dim xNd As Xml.XmlNode

            If Dir(UserSettingsFile) <> "" Then
                xDoc = New Xml.XmlDocument
                xDoc.Load(UserSettingsFile)
                xNd = xDoc.SelectSingleNode(N)
                If Not xNd Is Nothing Then
                    V = xNd.InnerText
                End If
                xNd = Nothing
                xDoc = Nothing
            End If


            Return V

        End Get

        Set(ByVal Value As String)
            Dim xNd As Xml.XmlNode
            Dim xDoc As Xml.XmlDocument
            xDoc = New Xml.XmlDocument
            xDoc.Load(UserSettingsFile)
            xNd = GetNode(xDoc, N)
            xNd.InnerText = Value
            xDoc.Save(UserSettingsFile)
            xNd = Nothing
            xDoc = Nothing
        End Set
    End Property

    ''' <summary>
    ''' Read-only lookup in the regular-expression file, following the same pattern as the getters
    ''' above.
    ''' </summary>
    Private ReadOnly Property RegExps(ByVal N As String) As String
        Get
            Dim V As String = ""
            Dim xDoc As Xml.XmlDocument
            Dim xNd As Xml.XmlNode

            If Dir(RegExpFile) <> "" Then
                xDoc = New Xml.XmlDocument
                xDoc.Load(RegExpFile)
                xNd = xDoc.SelectSingleNode(N)
                If Not xNd Is Nothing Then
                    V = xNd.InnerText
                End If
                xNd = Nothing
                xDoc = Nothing
            End If

            Return V

        End Get
    End Property

    'return the Filename of th next file to be created for the passed Output Format
    Public Function NextFileName(ByVal Typ As String, ByVal PN As String, Optional ByRef FN As String = "") As String
        'e.g. C:\VAT Return Docs\VAT<PayrollNum>-yyyymmdd.xml"
        'or C:\VAT Return Docs\VAT<PayrollNum>-yyyymmdd-001.xml", etc
        Dim Pth As String
        Dim N As String
        Dim nn As Integer, Mx As Integer
        Dim Nu As String


        ' The base name is the type, the PN value and today's date, for example "VAT-12-" followed
        ' by yyyyMMdd; FN returns the bare file name while the function result also includes the
        ' folder.
        FN = Typ & "-" & PN & "-" & Format(Today, "yyyyMMdd")
        Pth = Folder(Typ)
        ' The ".xml*" wildcard also treats a file whose extension merely starts with .xml as
        ' taken.
        If Dir(Pth & FN & ".xml*") = "" Then
            FN &= ".xml"
        Else
            Mx = 0
            ' Keeps the highest numeric suffix among the numbered siblings. For "…-003.xml" the
            ' text after the last "-" is "003.xml"; dropping four characters leaves "003", Val
            ' gives 3, and the next name ends in "-004.xml". Gaps are not reused, so with -001 and
            ' -003 present the result is still -004.
            N = Dir(Pth & FN & "-*.xml*")
            Do While N <> ""
                nn = InStrRev(N, "-")
                Nu = Mid(N, nn + 1)
                Nu = Left(Nu, Len(Nu) - 4)
                If Val(Nu) > Mx Then Mx = Val(Nu)
                ' Dir() with no argument continues the search started above, so no other Dir call
                ' may run inside this loop.
                N = Dir()
            Loop
            ' Format "000" pads the number to three digits; past 999 the number simply grows
            ' wider.
            FN &= "-" & Format(Mx + 1, "000") & ".xml"
        End If
        Return Pth & FN
    End Function

    ''' <summary>
    ''' Uses the same numbering scheme as NextFileName, but for .xls names without the PN part.
    ''' </summary>
    Public Function NextSSFileName(ByVal Typ As String, Optional ByRef FN As String = "") As String
        'e.g. C:\VAT Return Docs\VAT-yyyymmdd.xls"
        'or C:\VAT Return Docs\VAT-yyyymmdd-001.xls", etc
        Dim Pth As String
        Dim N As String
        Dim nn As Integer, Mx As Integer
        Dim Nu As String


        FN = Typ & "-" & Format(Today, "yyyyMMdd")
        Pth = Folder(Typ)
        If Dir(Pth & FN & ".xls") = "" Then
            FN &= ".xls"
        Else
            Mx = 0
            N = Dir(Pth & FN & "-*.xls")
            Do While N <> ""
                nn = InStrRev(N, "-")
                Nu = Mid(N, nn + 1)
                Nu = Left(Nu, Len(Nu) - 4)
                If Val(Nu) > Mx Then Mx = Val(Nu)
                N = Dir()
            Loop
            FN &= "-" & Format(Mx + 1, "000") & ".xls"
        End If
        Return Pth & FN
    End Function

    Public ReadOnly Property XMLComsFldr(ByVal Typ As String) As String
        Get
            Return ""
        End Get
    End Property


    ''' <summary>
    ''' Builds a ComsFldr subfolder under the type's folder, or under the application directory when
    ''' Typ is empty, and creates it on first use; the returned path has no trailing backslash.
    ''' </summary>
    Public ReadOnly Property ComsFldr(Optional ByVal Typ As String = "") As String
        Get
            Dim Pth As String
            If Typ <> "" Then
                Pth = Folder(Typ)
            Else
                Pth = My.Application.Info.DirectoryPath
            End If
            If Right(Pth, 1) <> "\" Then Pth &= "\"
            Pth &= "ComsFldr"
            If Dir(Pth, FileAttribute.Directory) = "" Then MkDir(Pth)
            Return Pth
        End Get
    End Property

    ''' <summary>
    ''' Returns the element at a slash-separated path and creates each missing level. For
    ''' "VATPRO/Misc/NoRecs" in a file holding only VATPRO, it finds VATPRO, then creates Misc under
    ''' it and NoRecs under Misc. The first segment is looked up at document level, so it must equal
    ''' the existing root's name, because an XmlDocument accepts only one root element.
    ''' </summary>
    Private Function GetNode(ByRef Doc As Xml.XmlDocument, ByRef N As String) As Xml.XmlElement
        Dim xElm, xParElm As Xml.XmlElement
        Dim nds() As String
        Dim i As Integer

        xElm = Nothing
        xParElm = Nothing

        xElm = Doc.SelectSingleNode(N)
        If xElm Is Nothing Then
            nds = Split(N, "/")
            For i = 0 To UBound(nds)
                If xParElm Is Nothing Then
                    xElm = Doc.SelectSingleNode(nds(i))
                    If xElm Is Nothing Then
                        xElm = Doc.CreateElement(nds(i))
                        Doc.AppendChild(xElm)
                    End If
                Else
                    'add node to parent Node
                    xElm = xParElm.SelectSingleNode(nds(i))
                    If xElm Is Nothing Then
                        xElm = Doc.CreateElement(nds(i))
                        xParElm.AppendChild(xElm)
                    End If
                End If
                ' Each element that is found or created becomes the parent for the next segment.
                xParElm = xElm
            Next
            xParElm = Nothing
        End If
        Return xElm
    End Function

    ''' <summary>
    ''' Works on a document the caller has already loaded: it returns the inner text at path N, or
    ''' "" when no node matches.
    ''' </summary>
    Public Function GetValue(ByRef D As Xml.XmlDocument, ByRef N As String) As String
        Dim nd As Xml.XmlNode
        nd = D.SelectSingleNode(N)
        GetValue = ""
        If Not nd Is Nothing Then GetValue = nd.InnerText
        nd = Nothing
    End Function

    ''' <summary>
    ''' False is stored as an empty string here rather than as "0".
    ''' </summary>
    Public Property PRINTRETSINGLEDOC() As Boolean
        Get
            Return SToB(UserSettings("VATPRO/PrintSettings/ReturnSingleDoc"))
        End Get
        Set(ByVal Value As Boolean)
            Dim S As String = IIf(Value, "1", "")
            UserSettings("VATPRO/PrintSettings/ReturnSingleDoc") = S
        End Set
    End Property

    'offsets for Normal and Mini
    Property XOffSet(ByVal Typ As String) As Decimal
        Get
            ' Typ is upper-cased into the path, so "Mini" and "MINI" share the node
            ' VATPRO/Offsets/MINI/X; a missing value reads as 0, and stored text is converted to
            ' Decimal implicitly.
            Dim V As String = UserSettings("VATPRO/Offsets/" & UCase(Typ) & "/X")
            If V = "" Then
                Return CDec(0)
            Else
                Return V
            End If
        End Get
        Set(ByVal Value As Decimal)
            ' The Decimal is written in its string form through implicit conversion.
            UserSettings("VATPRO/Offsets/" & UCase(Typ) & "/X") = Value
        End Set
    End Property

    'offsets for Normal and Mini
    Property YOffSet(ByVal Typ As String) As Decimal
        Get
            Dim V As String = UserSettings("VATPRO/Offsets/" & UCase(Typ) & "/Y")
            If V = "" Then
                Return CDec(0)
            Else
                Return V
            End If
        End Get
        Set(ByVal Value As Decimal)
            UserSettings("VATPRO/Offsets/" & UCase(Typ) & "/Y") = Value
        End Set
    End Property
    ''' <summary>
    ''' Takes the path of the user settings file as an argument, and Load throws when that file is
    ''' missing; an empty or absent Backup node falls back to the fixed default folder.
    ''' </summary>
    Public Function GetBackupLocation(ByVal US As String) As String
        Dim xDoc As Xml.XmlDocument
        Dim D As String

        xDoc = New Xml.XmlDocument
        xDoc.Load(US)

        D = GetText(xDoc, "VATPRO/Locations/Backup", vbCrLf & vbCrLf)
        If D <> "" Then Return D
        Return "C:\VAT Backup\"

    End Function

    ''' <summary>
    ''' FileShare.None holds the file exclusively while it is read and rewritten, and OpenOrCreate
    ''' lets a missing file start as an empty document.
    ''' </summary>
    Public Sub SetBackupLocation(ByVal US As String, ByVal Pth As String)
        Dim F As IO.FileStream = Nothing
        Try
            F = New IO.FileStream(US, IO.FileMode.OpenOrCreate, IO.FileAccess.ReadWrite, IO.FileShare.None)

            Dim Doc As New Xml.XmlDocument
            Dim Root As Xml.XmlNode
            Dim Locs, Loc As Xml.XmlNode

            ' An empty file is not loaded, which leaves a document with no root; the next step
            ' then adds a new VATPRO element.
            If F.Length > 0 Then Doc.Load(F)
            Root = Doc.DocumentElement
            If Root Is Nothing Then
                Root = Doc.CreateElement("VATPRO")
                Doc.AppendChild(Root)
            ElseIf Doc.DocumentElement.Name <> "VATPRO" Then
                Throw New Exception("Invalid User Settings File")
            End If

            Locs = Root.SelectSingleNode("Locations")
            If Locs Is Nothing Then
                Locs = Doc.CreateElement("Locations")
                Root.AppendChild(Locs)
            End If

            Loc = Locs.SelectSingleNode("Backup")
            If Loc Is Nothing Then
                Loc = Doc.CreateElement("Backup")
                Locs.AppendChild(Loc)
            End If
            Loc.InnerText = Pth

            ' Truncating first removes leftover bytes when the new XML is shorter than the old,
            ' and it moves the stream position back to the start, where Save then writes.
            F.SetLength(0)
            Doc.Save(F)
            F.Close()

        Catch ex As Exception
            ' Any failure, including a root element with another name, is shown in a message box
            ' and not rethrown, so callers cannot detect it.
            If Not F Is Nothing Then
                F.Close()
            End If
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "   Error Occurred")
        End Try
    End Sub

    ''' <summary>
    ''' Returns the connection's value with an implicit conversion to Boolean, whereas DATAROWS and
    ''' its neighbours go through SToB.
    ''' </summary>
    Public ReadOnly Property DB_UseTxnCode() As Boolean
        Get
            Return My.Application.DataCon.GetProcFuncEnabled("TXNCODE")
        End Get
    End Property

    ''' <summary>
    ''' Dates round-trip through text. The setter stores FormatXD of the parsed date, or "" when
    ''' parsing fails; the getter parses the stored text again and returns FormatDt of it, or ""
    ''' when it cannot be parsed.
    ''' </summary>
    Public Property Default_FromDt() As String
        Get
            Dim V As String = UserSettings("VATPRO/Default/FromDt")
            Dim D As Date
            If Date.TryParse(V, D) Then
                V = FormatDt(D)
            Else
                V = ""
            End If
            Return V
        End Get
        Set(ByVal Value As String)
            Dim V As String = ""
            Dim D As Date
            If Date.TryParse(Value, D) Then
                ' CStr of the Date produces the current culture's date text, and FormatXD receives
                ' that text.
                V = FormatXD(CStr(D))
            End If
            UserSettings("VATPRO/Default/FromDt") = V
        End Set
    End Property

    ''' <summary>
    ''' Same scheme as Default_FromDt, under the ToDt node.
    ''' </summary>
    Public Property Default_ToDt() As String
        Get
            Dim V As String = UserSettings("VATPRO/Default/ToDt")
            Dim D As Date
            If Date.TryParse(V, D) Then
                V = FormatDt(D)
            Else
                V = ""
            End If
            Return V
        End Get
        Set(ByVal Value As String)
            Dim V As String = ""
            Dim D As Date
            If Date.TryParse(Value, D) Then
                V = FormatXD(CStr(D))
            End If
            UserSettings("VATPRO/Default/ToDt") = V
        End Set
    End Property

End Module
