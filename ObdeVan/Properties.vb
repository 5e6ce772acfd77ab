' Reads and writes settings stored in one XML file under the common application data folder,
' reached through a chain of path properties ending in UserSettingsFile. Two separate accessors
' work on that file. RootSetting handles single element names under the VATPRO root and ignores
' load and save errors through SettingsDoc and SaveSettingsDoc. UserSettings takes a full XPath,
' creates missing nodes through GetNode, and lets load and save exceptions reach the caller. Every
' get or set reloads the file from disk, and every set saves the whole document straight away.
Imports System.Xml
Imports LandaVio.GlobalProcs
Module Properties
    Public ReadOnly Property AppDataPath() As String
        Get
            ' A backslash is added only when missing, so the fixed subfolder is joined correctly
            ' whether or not the folder path already ends in one. The result has no trailing
            ' backslash.
            Dim path As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)
            If Not path.EndsWith("\") Then
                path += "\"
            End If
            path += "Valvatec Software\VAT Pro"
            Return path
        End Get
    End Property
    Public ReadOnly Property AppSettingsPath() As String
        Get
            ' AppDataPath never ends in a backslash, so the separator is supplied here.
            Return AppDataPath & "\Settings"
        End Get
    End Property
    Public ReadOnly Property xmlPath() As String
        Get
            Dim Dir As String = AppSettingsPath
            ' The returned path always ends in a backslash, so callers can append a file name
            ' directly, as UserSettingsFile does.
            If Right(Dir, 1) <> "\" Then Dir &= "\"
            Return Dir & "xml\"
        End Get
    End Property
    Public ReadOnly Property UserSettingsFile() As String
        Get
            'Returns the path and filename of the userSettings xml file on the client PC.
            Dim Fn As String = xmlPath & "UserSettings.xml"
            Return Fn
        End Get
    End Property
    Public Property IgnoreFormat() As Boolean
        Get
            ' The getter writes the value back, so the first read creates the IgnoreFormat node,
            ' and the VATPRO root if needed, and saves the file to disk.
            Dim Rtrn As String = RootSetting("IgnoreFormat")
            IgnoreFormat = SToB(Rtrn)
            RootSetting("IgnoreFormat") = Rtrn
        End Get
        Set(ByVal value As Boolean)
            ' Stored as "1" or "0".
            RootSetting("IgnoreFormat") = IIf(value, "1", "0")
        End Set
    End Property
    Public Property DateFormat() As String
        Get
            ' An absent or empty setting falls back to the default. Both the default and stored
            ' values come back upper-cased, so "yyyy-mm-dd" is returned as "YYYY-MM-DD".
            Dim S As String = RootSetting("DateFormat")
            If S <> "" Then
                DateFormat = UCase(S)
            Else
                DateFormat = UCase("yyyy-mm-dd")
            End If
        End Get
        Set(ByVal Value As String)
            RootSetting("DateFormat") = UCase(Value)
        End Set
    End Property
    Public Property DefaultIFT() As String
        Get
            ' Returns an empty string when the node is absent or the file cannot be loaded.
            Return RootSetting("DefFileType")
        End Get
        Set(ByVal Value As String)
            RootSetting("DefFileType") = Value
        End Set
    End Property
    ''' <summary>
    ''' N must be a single element name directly under VATPRO. The getter returns an empty string
    ''' when the file or the node is missing, because SettingsDoc hands back an empty document on
    ''' any load error.
    ''' </summary>
    Private Property RootSetting(ByVal N As String) As String
        Get
            Dim Doc As XmlDocument = SettingsDoc()
            Dim Node As XmlNode = Doc.SelectSingleNode("VATPRO/" & N)
            If Node Is Nothing Then Return ""
            Return Node.InnerText
        End Get
        Set(ByVal value As String)
            Dim Doc As XmlDocument = SettingsDoc()
            Dim XNRoot As XmlNode = Doc.SelectSingleNode("VATPRO")
            If XNRoot Is Nothing Then
                ' A document may hold only one root element. Any other root is removed, along with
                ' its content, before VATPRO is appended; without this, AppendChild would throw.
                If Doc.DocumentElement IsNot Nothing Then Doc.RemoveAll()
                XNRoot = Doc.CreateElement("VATPRO")
                Doc.AppendChild(XNRoot)
            End If


            Dim XNChild As XmlNode = XNRoot.SelectSingleNode(N)
            If XNChild Is Nothing Then
                XNChild = Doc.CreateElement(N)
                XNRoot.AppendChild(XNChild)
            End If
            XNChild.InnerText = value
            ' SaveSettingsDoc swallows save errors, so the setter never throws for a failed write.
            SaveSettingsDoc(Doc)
        End Set
    End Property
    ''' <summary>
    ''' Returns an empty XmlDocument when the file is missing or not well-formed, so callers never
    ''' receive Nothing.
    ''' </summary>
    Private Function SettingsDoc() As XmlDocument
        Dim Doc As XmlDocument
        Doc = New XmlDocument()
        Try
            Doc.Load(UserSettingsFile)
        Catch ex As Exception

        End Try
        SettingsDoc = Doc
    End Function
    ''' <summary>
    ''' No return type is declared, so the function returns the same document typed as Object.
    ''' </summary>
    Private Function SaveSettingsDoc(Doc As XmlDocument)
        Try
            Doc.Save(UserSettingsFile)
        Catch ex As Exception

        End Try
        SaveSettingsDoc = Doc
    End Function

    Public Property PRINTRETSINGLEDOC() As Boolean
        Get
            ' Like IgnoreFormat, this getter writes the value it read back to the file. Because it
            ' goes through UserSettings, a missing file makes that write throw.
            Dim S As String = UserSettings("VATPRO/PrintSettings/ReturnSingleDoc")
            PRINTRETSINGLEDOC = SToB(S)
            UserSettings("VATPRO/PrintSettings/ReturnSingleDoc") = S
        End Get
        Set(ByVal value As Boolean)
            ' False is stored as an empty string rather than "0".
            Dim S As String = IIf(value = True, "1", "")
            UserSettings("VATPRO/PrintSettings/ReturnSingleDoc") = S
        End Set
    End Property

    Public Property XOffSet(ByVal Typ As String) As Decimal
        Get
            ' Typ is upper-cased so any casing maps to the same node. For example, Typ "a4" reads
            ' VATPRO/Offsets/A4/X. An absent or empty node yields 0.
            Dim S As String = UserSettings("VATPRO/Offsets/" + UCase(Typ) + "/X")
            If S = "" Then
                XOffSet = 0
            Else
                XOffSet = CDec(S)
            End If
        End Get
        Set(ByVal value As Decimal)
            UserSettings("VATPRO/Offsets/" + UCase(Typ) + "/X") = CStr(value)
        End Set
    End Property
    Public Property YOffSet(ByVal Typ As String) As Decimal
        Get
            ' Same rules as XOffSet, using the Y child of the same Typ node.
            Dim S As String = UserSettings("VATPRO/Offsets/" + UCase(Typ) + "/Y")
            If S = "" Then
                YOffSet = 0
            Else
                YOffSet = CDec(S)
            End If
        End Get
        Set(ByVal value As Decimal)
            UserSettings("VATPRO/Offsets/" + UCase(Typ) + "/Y") = CStr(value)
        End Set
    End Property

    ''' <summary>
    ''' N is an XPath from the document root. The getter checks with Dir that the file exists and
    ''' returns an empty string if either the file or the node is missing. The setter calls Load
    ''' with no existence check, so it throws when the file is absent.
    ''' </summary>
    Private Property UserSettings(ByVal N As String) As String
        Get
            Dim RV As String = ""
            If Dir(UserSettingsFile) <> "" Then
                'if the file exists, read the current setting (if there is one)
                Dim Doc As XmlDocument = New XmlDocument()
                Doc.Load(UserSettingsFile)
                Dim Node As XmlNode = Doc.SelectSingleNode(N)
                If Node IsNot Nothing Then
                    RV = Node.InnerText
                End If
                Node = Nothing
            End If
            UserSettings = RV
        End Get
        Set(ByVal value As String)
            Dim Doc As XmlDocument = New XmlDocument()
            Doc.Load(UserSettingsFile)
            ' GetNode returns the existing node or builds every missing element along the path.
            Dim Nd As XmlElement = GetNode(Doc, N)
            Nd.InnerText = value
            Doc.Save(UserSettingsFile)
            Doc = Nothing
        End Set
    End Property

    ''' <summary>
    ''' Returns the node at the path N, creating any missing segments. For "VATPRO/Offsets/A4/X"
    ''' with only VATPRO present, VATPRO is found and then Offsets, A4 and X are created in that
    ''' order, each under the previous one, and X is returned.
    ''' </summary>
    Private Function GetNode(ByRef Doc As XmlDocument, ByRef N As String) As XmlElement
        Dim i As Integer
        Dim Nd As XmlElement = Nothing
        Dim PrevNd As XmlElement = Nothing
        Dim s() As String
        Nd = Doc.SelectSingleNode(N)
        If Nd Is Nothing Then
            s = Split(N, "/")
            For i = 0 To UBound(s)
                If PrevNd Is Nothing Then
                    ' At document level, the first segment matches only the root element. If the
                    ' root has a different name, appending a second root element throws.
                    Nd = Doc.SelectSingleNode(s(i))
                    If Nd Is Nothing Then
                        Nd = Doc.CreateElement(s(i))
                        Doc.AppendChild(Nd)
                    End If
                Else
                    Nd = PrevNd.SelectSingleNode(s(i))
                    If Nd Is Nothing Then
                        Nd = Doc.CreateElement(s(i))
                        PrevNd.AppendChild(Nd)
                    End If

                End If
                PrevNd = Nd
            Next
            PrevNd = Nothing
        End If
        Return Nd
    End Function


End Module
