' Supplies file-system locations and further user preferences to the same module, building each
' settings path in steps: AppDataPath, then Settings, then xml or Database, then the file names.
' Preferences are read and written through UserSettings and GetNode from the companion part.
' Folder and DefaultPth store paths without a trailing backslash and add one back when reading.
' The senders location is kept as a node with a Type attribute, and PayrollsFile consults it on
' each access to choose between the standard database and the alternative path.
Partial Module Properties

    ''' <summary>
    ''' Windows API that reports, in its last argument, the product type for the given version
    ''' numbers.
    ''' </summary>
    Private Declare Function GetProductInfo Lib "kernel32" (ByVal dwOSMajorVersion _
            As Integer, ByVal dwOSMinorVersion As Integer, ByVal _
            dwSpMajorVersion As Integer, ByVal dwSpMinorVersion As _
            Integer, ByRef pdwReturnedProductType As Integer) As Integer

    ''' <summary>
    ''' Edition codes that IsVista compares against the value GetProductInfo reports.
    ''' </summary>
    Private Const OS_STARTER = 11
    Private Const OS_HBASIC = 2
    Private Const OS_HBASICN = 5
    Private Const OS_HPREM = 3
    Private Const OS_HPREMN = 26
    Private Const OS_BUSI = 6
    Private Const OS_BUSIN = 16
    Private Const OS_ENT = 4
    Private Const OS_ENTN = 27
    Private Const OS_ULTIMATE = 1
    Private Const OS_ULTIMATEN = 28


    ''' <summary>
    ''' Only Windows NT version 6.0 is examined. An edition outside the list returns False, and any
    ''' other version also yields False, as the property's default value, because no Return is
    ''' reached.
    ''' </summary>
    Public ReadOnly Property IsVista() As Boolean
        Get
            Dim EditionType As Long

            If Environment.OSVersion.Platform = PlatformID.Win32NT AndAlso _
                Environment.OSVersion.Version.Major = 6 AndAlso _
                Environment.OSVersion.Version.Minor = 0 Then
                'This is some version of vista.  Now check edition...
                GetProductInfo(6, 0, 0, 0, EditionType)
                Select Case EditionType
                    Case OS_HBASIC, OS_HBASICN, OS_HPREM, OS_HPREMN, OS_BUSI, OS_BUSIN, OS_ENT, _
                        OS_ENTN, OS_ULTIMATE, OS_ULTIMATEN, OS_STARTER
                        Return True
                    Case Else
                        Return False
                End Select
            End If
        End Get
    End Property

    Public Property CheckIncludeCol() As String
        Get
            Return "HS Include"
        End Get
        Set(ByVal Value As String)
        End Set
    End Property

    ''' <summary>
    ''' For example, "HS Include" becomes "HSINCLUDE".
    ''' </summary>
    Public ReadOnly Property UCheckIncludeCol() As String
        Get
            'PFC # 210512134949
            'Replace(CheckIncludeCol, " ", "") added to remove extra white spaces.
            Return UCase(Replace(CheckIncludeCol, " ", ""))
        End Get
    End Property

    ''' <summary>
    ''' Per-machine folder under common application data, returned without a trailing backslash; the
    ''' properties below append their own separators.
    ''' </summary>
    Public ReadOnly Property AppDataPath() As String
        Get
            Dim Pth As String
            Pth = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)
            If Not Pth.EndsWith("\") Then Pth &= "\"
            Return Pth & "Valvatec Software\VAT Pro"
        End Get

    End Property
    Public ReadOnly Property AppSettingsPath() As String
        Get
            Return AppDataPath & "\Settings"

        End Get

    End Property
    Private ReadOnly Property ComputerName() As String
        Get
            Return SystemInformation.ComputerName
        End Get
    End Property
    Private ReadOnly Property UserName() As String
        Get
            Return SystemInformation.UserName
        End Get
    End Property
    Public ReadOnly Property AppPath() As String
        Get
            Dim Pth As String

            Pth = My.Application.Info.DirectoryPath
            If Right(Pth, 1) <> "\" Then Pth &= "\"
            Return Pth
        End Get

    End Property


    ''' <summary>
    ''' A backslash is added only when missing, so the result always ends in "\xml\" and the file
    ''' names below can be appended directly.
    ''' </summary>
    Public ReadOnly Property xmlPath() As String
        Get
            Dim Pth As String
            Pth = AppSettingsPath
            If Right(Pth, 1) <> "\" Then Pth &= "\"
            Return Pth & "xml\"
        End Get
    End Property

    Public ReadOnly Property UserSettingsFile() As String
        Get
            Return xmlPath & "UserSettings.xml"
        End Get
    End Property
    Public ReadOnly Property MappingsPath() As String
        Get
            Return xmlPath & "Mappings.xml"
        End Get
    End Property
    Public ReadOnly Property SettingsFile() As String
        Get
            Return xmlPath & "Settings.xml"
        End Get
    End Property

    ''' <summary>
    ''' Resolved on every access: the standard database file is used when no alternative path is
    ''' stored or the stored type is Std. A Senders node with Type "alt" and the text D:\Senders.xml
    ''' yields D:\Senders.xml.
    ''' </summary>
    Public ReadOnly Property PayrollsFile() As String
        Get
            Dim Typ As String = ""
            Dim P As String = ""

            GetAltSendersLoc(Typ, P)
            If P = "" Or Typ = "Std" Then
                Return StdSendersFile
            Else
                Return P
            End If
        End Get
    End Property


    Public ReadOnly Property StdSendersFile() As String
        Get
            Return DBPath & "VAT Pro.mdb"
        End Get
    End Property


    Public ReadOnly Property DBPath() As String
        Get
            Dim Pth As String
            Pth = AppSettingsPath
            If Right(Pth, 1) <> "\" Then Pth &= "\"
            Return Pth & "Database\"
        End Get
    End Property
    ''' <summary>
    ''' Outputs default to "Std" and "" when the file or node is missing. The Type attribute is
    ''' matched case-insensitively, so "a", "Alt" or "ALTERNATIVE" give "Alt" and any other value
    ''' gives "Std". The node text is returned even without the attribute, in which case Type stays
    ''' "Std" and PayrollsFile ignores the path.
    ''' </summary>
    Public Sub GetAltSendersLoc(ByRef Type As String, ByRef P As String)

        Type = "Std"
        P = ""
        If Dir(UserSettingsFile) <> "" Then
            Dim xmlDoc As New Xml.XmlDocument
            xmlDoc.Load(UserSettingsFile)
            Dim nd As Xml.XmlNode = xmlDoc.SelectSingleNode("VATPRO/Locations/Senders")
            If Not nd Is Nothing Then
                Dim nda As Xml.XmlNode = nd.SelectSingleNode("@Type")
                If Not nda Is Nothing Then
                    Select Case UCase(nda.Value)
                        Case "A", "ALT", "ALTERNATIVE"
                            Type = "Alt"
                        Case Else
                            Type = "Std"
                    End Select
                End If
                P = nd.InnerText
                nda = Nothing
            End If
            nd = Nothing
            xmlDoc = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Creates the Senders node and its Type attribute when needed and writes both. Type is stored
    ''' exactly as passed, so it reads back as Alt only if it is one of the values GetAltSendersLoc
    ''' recognises. The user settings file must already exist.
    ''' </summary>
    Public Sub SetAltSendersLoc(ByRef Type As String, ByRef P As String)

        Dim xmlDoc As New Xml.XmlDocument
        xmlDoc.Load(UserSettingsFile)
        Dim nd As Xml.XmlNode = GetNode(xmlDoc, "VATPRO/Locations/Senders")
        Dim nda As Xml.XmlNode = GetAttribute(nd, "@Type")
        nd.InnerText = P
        nda.Value = Type
        xmlDoc.Save(UserSettingsFile)
        nd = Nothing
        nda = Nothing
        xmlDoc = Nothing

    End Sub
    Private Function GetAttribute(ByVal Nd As Xml.XmlNode, ByVal N As String) As Xml.XmlNode
        Dim Nda As Xml.XmlAttribute = Nd.SelectSingleNode(N)
        If Nda Is Nothing Then
            Nda = Nd.OwnerDocument.CreateAttribute(N.Replace("@", ""))
            Nd.Attributes.Append(Nda)
        End If
        Return Nda
    End Function
    Public ReadOnly Property RegExpFile() As String
        Get
            Return xmlPath & "RegExps.xml"
        End Get
    End Property

    ''' <summary>
    ''' True only when the payrolls file exists, parses as XML, has a Payrolls root and has at least
    ''' one Payroll child; an XML parse error returns False instead of propagating.
    ''' </summary>
    Public ReadOnly Property HasPayrolls() As Boolean
        Get
            Dim Has As Boolean = False
            If Dir(PayrollsFile, FileAttribute.Hidden) <> "" Then
                Dim xmlDoc As New Xml.XmlDocument
                Try
                    xmlDoc.Load(PayrollsFile)
                Catch ex As Xml.XmlException
                    Return False
                End Try
                Dim nd As Xml.XmlNode = xmlDoc.SelectSingleNode("Payrolls")
                If Not nd Is Nothing Then
                    If nd.SelectNodes("Payroll").Count > 0 Then Has = True
                End If
                nd = Nothing
                xmlDoc = Nothing
            End If
            Return Has
        End Get
    End Property


    ''' <summary>
    ''' DOCSFolder and VATFolder both read and write the same folder through Folder("DOCS").
    ''' </summary>
    Public Property DOCSFolder() As String
        Get
            Return Folder("DOCS")
        End Get
        Set(ByVal Value As String)
            Folder("DOCS") = Value
        End Set
    End Property

    Public Property VATFolder() As String
        Get
            Return DOCSFolder
        End Get
        Set(ByVal Value As String)
            DOCSFolder = Value
        End Set
    End Property

    ''' <summary>
    ''' The stored path has no trailing backslash, and the getter adds one back when the value is
    ''' non-empty. Setting "C:\Docs\" stores "C:\Docs" and reads back as "C:\Docs\", while "C:\"
    ''' stores "C:" and reads back as "C:\"; an empty value stays empty.
    ''' </summary>
    Property Folder(ByVal Typ As String) As String
        Get
            Dim Pth As String

            Pth = UserSettings("VATPRO/Folders/DOCS")
            Return Pth & IIf(Pth <> "", IIf(Right(Pth, 1) = "\", "", "\"), "")

        End Get
        Set(ByVal Value As String)
            If Right(Value, 1) <> "\" And Not Value Like "[A-Za-z]:\" Then
                UserSettings("VATPRO/Folders/DOCS") = Value
            Else
                UserSettings("VATPRO/Folders/DOCS") = Left(Value, Len(Value) - 1)
            End If
        End Set

    End Property


    ''' <summary>
    ''' Same trailing-backslash handling as Folder, with one node for each Typ under DefaultImp.
    ''' </summary>
    Property DefaultPth(ByVal Typ As String) As String
        Get
            Dim Pth As String

            Pth = UserSettings("VATPRO/DefaultImp/" & Typ)
            Return Pth & IIf(Pth <> "", IIf(Right(Pth, 1) = "\", "", "\"), "")

        End Get
        Set(ByVal Value As String)
            If Right(Value, 1) <> "\" And Not Value Like "[A-Za-z]:\" Then
                UserSettings("VATPRO/DefaultImp/" & Typ) = Value
            Else
                UserSettings("VATPRO/DefaultImp/" & Typ) = Left(Value, Len(Value) - 1)
            End If
        End Set

    End Property

    Public Property IgnoreFormat() As Boolean
        Get
            Return SToB(UserSettings("VATPRO/IgnoreFormat"))
        End Get
        Set(ByVal Value As Boolean)
            UserSettings("VATPRO/IgnoreFormat") = IIf(Value, "1", "0")
        End Set
    End Property

    ''' <summary>
    ''' Stored and returned in upper case; when unset, the default reads as "YYYY-MM-DD".
    ''' </summary>
    Public Property DateFormat() As String
        Get
            Dim Fmt As String = UserSettings("VATPRO/DateFormat")
            If Fmt <> "" Then
                Return UCase(Fmt)
            Else
                Return UCase("yyyy-mm-dd")
            End If
        End Get
        Set(ByVal Value As String)
            UserSettings("VATPRO/DateFormat") = UCase(Value)
        End Set
    End Property

    ''' <summary>
    ''' Upper-cased on both write and read, so any stored casing reads back in upper case.
    ''' </summary>
    Public Property DefaultIFT() As String
        Get
            Dim V As String
            V = UCase(UserSettings("VATPRO/DefFileType"))
            Return V
        End Get
        Set(ByVal Value As String)
            UserSettings("VATPRO/DefFileType") = UCase(Value)
        End Set
    End Property

    ''' <summary>
    ''' The setter strips a trailing backslash from every value, not only from paths, so "D:\Data\"
    ''' is stored as "D:\Data"; the getter returns the text unchanged and adds nothing back.
    ''' </summary>
    Property MiscSettings(ByVal Typ As String) As String
        Get
            Dim V As String = UserSettings("VATPRO/Misc/" & Typ)
            Return V

        End Get
        Set(ByVal Value As String)
            If Right(Value, 1) <> "\" And Not Value Like "[A-Za-z]:\" Then
                UserSettings("VATPRO/Misc/" & Typ) = Value
            Else
                UserSettings("VATPRO/Misc/" & Typ) = Left(Value, Len(Value) - 1)
            End If
        End Set

    End Property

    ''' <summary>
    ''' Stored as "Yes" or "No" and read back through SToB.
    ''' </summary>
    Public Property DoNotViewReceipt() As Boolean
        Get
            Return SToB(MiscSettings("DoNotViewReceipt"))
        End Get
        Set(ByVal Value As Boolean)
            MiscSettings("DoNotViewReceipt") = IIf(Value, "Yes", "No")
        End Set
    End Property

    ''' <summary>
    ''' Inverse view of the same DoNotViewReceipt node.
    ''' </summary>
    Public Property ViewReceipt() As Boolean
        Get
            Return Not DoNotViewReceipt
        End Get
        Set(ByVal Value As Boolean)
            DoNotViewReceipt = Not Value
        End Set
    End Property


    ''' <summary>
    ''' Goes through MiscSettings, so a trailing backslash is removed when the location is stored.
    ''' </summary>
    Public Property DBLocation() As String
        Get
            Return Properties.MiscSettings("DBLocation")
        End Get
        Set(ByVal Value As String)
            Properties.MiscSettings("DBLocation") = Value
        End Set
    End Property
    ''' <summary>
    ''' Val turns a missing or non-numeric value into 0, and the Long is written in its string form.
    ''' </summary>
    Public Property NoRepolls() As Long
        Get
            Return Val(MiscSettings("NoRepolls"))
        End Get
        Set(ByVal Value As Long)
            MiscSettings("NoRepolls") = Value
        End Set
    End Property

    ''' <summary>
    ''' Never returns less than 1: a missing, non-numeric, zero or negative value reads as 1, so ""
    ''' gives Val 0 and then 1.
    ''' </summary>
    Public Property NoRecs() As Long
        Get
            Dim L As Long
            L = Val(MiscSettings("NoRecs"))
            If L <= 0 Then L = 1
            Return L
        End Get
        Set(ByVal Value As Long)
            MiscSettings("NoRecs") = Value
        End Set
    End Property

End Module
