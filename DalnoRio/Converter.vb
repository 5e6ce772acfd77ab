' Upgrades the program's Jet database files and imports sender data from an older XML file into
' them, with the data folder, database password and test flag given to the constructor. Begin and
' BeginDBOnly are the public entry points: each reads the user settings XML to choose the standard
' database or an alternative file, then runs the schema upgrade, and Begin also runs the XML
' import. Upgrades run one version step after another on one shared open connection, and the
' version number stored in the database decides where the chain starts. The import loads each
' Sender element, writes a sender record and then a VAT registration linked to it, and updates a
' splash-screen progress bar along the way. Every XML location and database file path is derived
' from the data folder.
Imports System.Data.OleDb
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Xml

Imports LandaVio
Imports System.Windows.Forms

Public Class Converter
    Dim fg As Boolean = False

#Region "Declarations"

    ''' <summary>
    ''' Used by BuildConStr and passed to DataConnection; an empty string means no database password
    ''' is added to the connection string.
    ''' </summary>
    Protected m_Password As String = ""
    Public Property Password() As String
        Get
            Password = m_Password
        End Get
        Set(ByVal Val As String)
            m_Password = Val
        End Set
    End Property

    ''' <summary>
    ''' Splash screen shared by _ShowPB, _IncPB and _ClosePB; it stays Nothing until a progress
    ''' display is shown and is set back to Nothing when it closes.
    ''' </summary>
    Protected SS As SplashScreen1
    ''' <summary>
    ''' Copied into every VATReg built by GetVatRegRec and into the DataConnection used for the
    ''' import.
    ''' </summary>
    Protected m_TestMode As Boolean = False
    ''' <summary>
    ''' Root folder for every derived path below; ConvertXMLtoMDB and ConvertDBOnly refuse to run
    ''' while it is empty.
    ''' </summary>
    Protected m_DataFiles As String = ""
    Public Property DataFiles() As String
        Get
            DataFiles = m_DataFiles
        End Get
        Set(ByVal Val As String)
            m_DataFiles = Val
        End Set
    End Property
    Public Property TestMode() As Boolean
        Get
            TestMode = m_TestMode
        End Get
        Set(ByVal Val As Boolean)
            m_TestMode = Val
        End Set
    End Property

    Protected ReadOnly Property UserSettingsFile() As String
        Get
            Dim Pth As String
            Pth = m_DataFiles
            If Pth <> "" And Not Pth.EndsWith("\") Then Pth = Pth & "\"
            Pth = Pth & "Settings\xml\usersettings.xml"
            UserSettingsFile = Pth
        End Get
    End Property
    Protected ReadOnly Property DefaultDB() As String
        Get
            Dim Pth As String
            Pth = m_DataFiles
            If Pth <> "" And Not Pth.EndsWith("\") Then Pth = Pth & "\"
            Pth = Pth & "Settings\Database\VAT Pro.mdb"
            DefaultDB = Pth
        End Get
    End Property
    ''' <summary>
    ''' Template database that is copied whenever a target database file does not exist yet.
    ''' </summary>
    Protected ReadOnly Property BlankDB() As String
        Get
            Dim Pth As String
            Pth = m_DataFiles
            If Pth <> "" And Not Pth.EndsWith("\") Then Pth = Pth & "\"
            Pth = Pth & "Settings\Database\Blank VAT Pro.mdb"
            BlankDB = Pth
        End Get
    End Property
    Protected ReadOnly Property DefaultXML() As String
        Get
            Dim Pth As String
            Pth = m_DataFiles
            If Pth <> "" And Not Pth.EndsWith("\") Then Pth = Pth & "\"
            Pth = Pth & "Settings\xml\Senders.xml"
            DefaultXML = Pth
        End Get
    End Property
    ''' <summary>
    ''' Uses the folder stored in the user settings when there is one, and otherwise the UserDocs
    ''' folder under the data folder. The result always ends in a backslash, so callers can append a
    ''' name straight onto it.
    ''' </summary>
    Protected ReadOnly Property DocsFolder() As String
        Get
            Dim Pth, DocsFld As String

            Pth = m_DataFiles
            If Pth <> "" And Not Pth.EndsWith("\") Then Pth = Pth & "\"

            DocsFld = UserSetting("HSDRTI/Folders/DOCS")
            If DocsFld = "" Then DocsFld = Pth & "UserDocs"
            If Right(DocsFld, 1) <> "\" Then DocsFld = DocsFld & "\"
            DocsFolder = DocsFld
        End Get
    End Property
    ''' <summary>
    ''' Reading this property creates the folder when it is missing, so it has a side effect on disk
    ''' as well as returning a path.
    ''' </summary>
    Protected ReadOnly Property SubHistFolder() As String
        Get
            Dim sf As String
            sf = DocsFolder & "Submission History"
            If Not My.Computer.FileSystem.DirectoryExists(sf) Then My.Computer.FileSystem.CreateDirectory(sf)
            SubHistFolder = sf & "\"
        End Get
    End Property
    ''' <summary>
    ''' Loads the settings file again on every read and evaluates P as an XPath from the document
    ''' root. An attribute match returns its value, an element match returns its inner text, and no
    ''' match returns "". The file must exist, or Load throws.
    ''' </summary>
    Protected ReadOnly Property UserSetting(ByVal P As String) As String
        Get
            Dim XDoc As XmlDocument
            XDoc = New XmlDocument
            XDoc.Load(UserSettingsFile)

            Dim xnd As XmlNode = XDoc.SelectSingleNode(P)
            Dim RV As String = ""

            If xnd IsNot Nothing Then
                If xnd.NodeType = XmlNodeType.Attribute Then
                    RV = xnd.Value
                Else
                    RV = xnd.InnerText
                End If
            End If
            UserSetting = RV

            xnd = Nothing
            XDoc = Nothing
        End Get
    End Property
    ''' <summary>
    ''' Resolving this path goes through SubHistFolder, so it creates the Submission History folder
    ''' if it is missing.
    ''' </summary>
    Protected ReadOnly Property DataFile() As String
        Get
            DataFile = SubHistFolder & "SubData.xml"
        End Get
    End Property

    ''' <summary>
    ''' Always returns "Std" and "" when the settings file is missing or has no
    ''' VATPRO/Locations/Senders element. A Type attribute of A, ALT or ALTERNATIVE, in any case,
    ''' gives "Alt", and any other value gives "Std". When the element has no Type attribute, Type
    ''' stays "Std" but P still takes the element's text.
    ''' </summary>
    Protected Sub GetAltDataFileLoc(ByRef Type As String, ByRef P As String)
        'This is the to allow us to have a data file located elsewhere.
        'It is stored in the user settings
        Type = "Std"
        P = ""
        Dim XDoc As XmlDocument

        If Dir(UserSettingsFile, vbNormal) <> "" Then

            XDoc = New XmlDocument
            XDoc.Load(UserSettingsFile)

            Dim xnd As XmlNode

            xnd = XDoc.SelectSingleNode("VATPRO/Locations/Senders")

            If xnd IsNot Nothing Then
                Dim xatt As XmlNode

                xatt = xnd.SelectSingleNode("@Type")
                If xatt IsNot Nothing Then
                    Dim typ As String = UCase(xatt.Value)
                    If typ = "A" OrElse typ = "ALT" OrElse typ = "ALTERNATIVE" Then
                        Type = "Alt"
                    Else
                        Type = "Std"
                    End If
                End If
                P = xnd.InnerText

                xatt = Nothing
            End If
            xnd = Nothing
        End If

    End Sub
    ''' <summary>
    ''' Writes the location back to the settings file, creating the Senders element path and its
    ''' Type attribute when they are missing. The settings file must already exist, because it is
    ''' loaded first.
    ''' </summary>
    Protected Sub SetAltDataFileLoc(ByRef Type As String, ByRef P As String)
        Dim XDoc As XmlDocument = New XmlDocument
        XDoc.Load(UserSettingsFile)

        Dim xnd As XmlNode
        xnd = GetNode(XDoc, "VATPRO/Locations/Senders")

        Dim xatt As XmlNode
        xatt = GetAttribute(xnd, "@Type")

        xnd.InnerText = P
        xatt.Value = Type

        XDoc.Save(UserSettingsFile)

        xnd = Nothing
        XDoc = Nothing
    End Sub
    Protected Function GetAttribute(ByVal Nd As XmlNode, ByVal N As String) As XmlNode
        Dim RV As XmlAttribute
        RV = Nd.SelectSingleNode(N)
        If RV Is Nothing Then
            RV = Nd.OwnerDocument.CreateAttribute(N.Replace("@", ""))
            Nd.Attributes.Append(RV)
        End If
        Return RV
    End Function
    ''' <summary>
    ''' Returns the element at path N, building any missing part of it. Example: for
    ''' "VATPRO/Locations/Senders" where only VATPRO exists, VATPRO is found at the document level,
    ''' Locations is created under it, and Senders is created under Locations. xnd2 holds the parent
    ''' for the next segment; while it is Nothing, the segment is looked up and appended at the
    ''' document level.
    ''' </summary>
    Protected Function GetNode(ByRef Doc As XmlDocument, ByRef N As String) As XmlElement
        Dim RV As XmlElement
        Dim xnd As XmlElement = Nothing
        Dim xnd2 As XmlElement = Nothing
        'Check if it exists
        xnd = Doc.SelectSingleNode(N)
        If xnd Is Nothing Then
            Dim nds() As String
            Dim idx As Integer
            'Does not exist so create some
            nds = Split(N, "/")
            For idx = 0 To UBound(nds)

                If xnd2 Is Nothing Then
                    xnd = Doc.SelectSingleNode(nds(idx))
                    If xnd Is Nothing Then
                        xnd = Doc.CreateElement(nds(idx))
                        Doc.AppendChild(xnd)
                    End If
                Else
                    xnd = xnd2.SelectSingleNode(nds(idx))
                    If xnd Is Nothing Then
                        xnd = Doc.CreateElement(nds(idx))
                        xnd2.AppendChild(xnd)
                    End If
                End If
                xnd2 = xnd

            Next
            xnd2 = Nothing
        End If
        GetNode = xnd
    End Function
    ''' <summary>
    ''' Returns "" when the XPath matches nothing.
    ''' </summary>
    Protected Function GetValue(ByRef D As XmlDocument, ByRef N As String) As String
        Dim rv As String
        Dim xnd As XmlNode
        xnd = D.SelectSingleNode(N)
        rv = ""
        If xnd IsNot Nothing Then rv = xnd.InnerText
        xnd = Nothing
        GetValue = rv
    End Function
    ''' <summary>
    ''' "Std" selects DefaultDB. Any other type returns the path stored in the settings, which may
    ''' be empty.
    ''' </summary>
    Protected ReadOnly Property VATDataFile() As String
        Get
            Dim Dt, Typ As String
            Dt = ""
            Typ = ""
            GetAltDataFileLoc(Typ, Dt)
            If UCase(Typ) = "STD" Then
                VATDataFile = DefaultDB
            Else
                VATDataFile = Dt
            End If
        End Get
    End Property


#End Region


    Public Sub New()

    End Sub
    ''' <summary>
    ''' Stores the three settings that every path, connection and import below depends on.
    ''' </summary>
    Public Sub New(ByVal f_DataFiles As String, ByVal f_TestMode As Boolean, ByVal f_password As String)
        m_DataFiles = f_DataFiles
        m_TestMode = f_TestMode
        m_Password = f_password
    End Sub

    ''' <summary>
    ''' Runs only the schema upgrade. An InvalidVersion error and any other exception are shown in a
    ''' message box, and the caller gets False. Jet reports a read-only file with the message
    ''' "Operation must use an updateable query.", so that text is matched without regard to case
    ''' and replaced with a hint about write access.
    ''' </summary>
    Public Function BeginDBOnly() As Boolean
        Dim RV As Boolean = False
        Try
            ConvertDBOnly()
            RV = True

        Catch ex As InvalidVersion
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Invalid Version")
            RV = False
        Catch ex As Exception
            Dim msg As String = ex.Message
            If UCase(msg) = UCase("operation must use an updateable query.") Then msg = "Please make sure that you have write access to your data file."
            MsgBox(msg, MsgBoxStyle.Exclamation, "Error Upgrading Datafile")
            RV = False
        End Try
        BeginDBOnly = RV
    End Function
    ''' <summary>
    ''' Same error handling as BeginDBOnly, but it runs the full upgrade plus XML import.
    ''' </summary>
    Public Function Begin() As Boolean
        Dim RV As Boolean = False
        Try
            ConvertXMLtoMDB()
            RV = True

        Catch ex As InvalidVersion
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Invalid Version")
            RV = False
        Catch ex As Exception
            Dim msg As String = ex.Message
            If UCase(msg) = UCase("operation must use an updateable query.") Then msg = "Please make sure that you have write access to your data file."
            MsgBox(msg, MsgBoxStyle.Exclamation, "Error Upgrading Datafile")
            RV = False
        End Try
        Begin = RV
    End Function


    ''' <summary>
    ''' Both checks run before any file is touched. For the standard location, the default database
    ''' is created from the blank template if it is missing, or otherwise upgraded. The Senders XML
    ''' is then imported only if it exists.
    ''' </summary>
    Protected Sub ConvertXMLtoMDB()
        Dim Src, Dt, Type As String

        If m_DataFiles = "" Then Throw New Exception("The data files location has not been set.")

        If Not My.Computer.FileSystem.FileExists(UserSettingsFile) Then Throw New Exception("The Users Settings File is missing.")

        Dt = ""
        Type = ""
        GetAltDataFileLoc(Type, Dt)

        Select Case UCase(Type)
            Case "STD"
                'Do for default data file
                If My.Computer.FileSystem.FileExists(DefaultXML) Then
                    If Not My.Computer.FileSystem.FileExists(DefaultDB) Then
                        My.Computer.FileSystem.CopyFile(BlankDB, DefaultDB)
                    Else
                        UpgradeDB(DefaultDB)
                    End If
                    ConvertFiles(DefaultXML, DefaultDB)
                Else
                    If Not My.Computer.FileSystem.FileExists(DefaultDB) Then
                        My.Computer.FileSystem.CopyFile(BlankDB, DefaultDB)
                    Else
                        UpgradeDB(DefaultDB)
                    End If
                End If
            ' Any type other than STD or ALT matches no case, so nothing happens;
            ' GetAltDataFileLoc only returns "Std" or "Alt".
            Case "ALT"
                'Do for other data file
                If Dt = "" Then Throw New Exception("Data file has not been set")

                ' A path that ends in neither .mdb nor .xml is left alone.
                If Dt.ToUpper.EndsWith(".MDB") Then
                    UpgradeDB(Dt)
                ElseIf Dt.ToUpper.EndsWith(".XML") Then
                    ' Swaps the last three characters for "mdb", so "D:\Files\senders.xml" becomes
                    ' "D:\Files\senders.mdb" beside the XML file.
                    Src = Mid(Dt, 1, Dt.Length - 3) & "mdb"
                    If Not My.Computer.FileSystem.FileExists(Src) Then
                        My.Computer.FileSystem.CopyFile(BlankDB, Src)
                    Else
                        UpgradeDB(Src)
                    End If
                    ' Points the settings at the new .mdb before the import, so later runs take
                    ' the .mdb branch and upgrade that file directly. Type here is "Alt", as
                    ' GetAltDataFileLoc normalises it.
                    SetAltDataFileLoc(Type, Src)
                    ConvertFiles(Dt, Src)
                End If
        End Select
    End Sub
    ''' <summary>
    ''' Same precondition checks as ConvertXMLtoMDB, but it never imports XML or copies a blank
    ''' database itself; UpgradeDB creates the file from the template if it is missing.
    ''' </summary>
    Protected Sub ConvertDBOnly()
        Dim Typ As String
        Dim Dt As String

        If m_DataFiles = "" Then Throw New Exception("The data files location has not been set.")
        If Not My.Computer.FileSystem.FileExists(UserSettingsFile) Then Throw New Exception("The Users Settings File is missing.")

        Dt = ""
        Typ = ""
        GetAltDataFileLoc(Typ, Dt)

        Select Case UCase(Typ)
            Case "STD"
                'Do for default data file
                UpgradeDB(DefaultDB)
            Case "ALT"
                'Do for other data file
                UpgradeDB(Dt)
        End Select
    End Sub

    ''' <summary>
    ''' MAX over an empty Version table gives NULL, which GetLong turns into 0.
    ''' </summary>
    Protected Function GetVersion(ByVal Con As OleDbConnection) As Long
        Dim RV As Long = 0
        Dim DR As OleDbDataReader = GetRecordset(Con, "SELECT MAX(Number) AS Vers FROM Version;")

        If DR.Read Then RV = GetLong(DR, "Vers")
        DR.Close()
        DR = Nothing

        GetVersion = RV
    End Function
    ''' <summary>
    ''' The UPDATE has no WHERE clause, so every row of Version gets the number. If the table has no
    ''' rows, nothing is written.
    ''' </summary>
    Protected Sub SetVersion(ByVal Con As OleDbConnection, ByVal v As Long)
        Dim Cmd As OleDbCommand = GetCommand(Con, "UPDATE Version SET [Number]=?;", "Vers", v)
        Cmd.ExecuteNonQuery()
        Cmd = Nothing
    End Sub
    ''' <summary>
    ''' Returns True only when the database was not yet marked as initialised, and it always leaves
    ''' the mark set. So the first call on a database gives True and every later call gives False.
    ''' </summary>
    Protected Function OkToProcess(ByVal Con As OleDbConnection) As Boolean
        Dim RV As Boolean = False
        If Not IsInit(Con) Then
            RV = True
        End If
        SetInit(Con)
        OkToProcess = RV
    End Function
    Protected Function IsInit(Con As OleDbConnection) As Boolean
        Dim RV As Boolean = False
        ' Matches either a Boolean True or the number 1, because SetInit stores 1.
        Dim DR As OleDbDataReader = GetRecordset(Con, "SELECT DataInitialised.IsInit FROM DataInitialised WHERE (((DataInitialised.IsInit)=True)) OR (((DataInitialised.IsInit)=1));")

        If DR.Read Then RV = GetBoolean(DR, "IsInit")
        DR.Close()
        IsInit = RV
    End Function
    ''' <summary>
    ''' Clears the table first, so exactly one row remains after the insert.
    ''' </summary>
    Protected Sub SetInit(Con As OleDbConnection)
        Execute(Con, "DELETE DataInitialised.* FROM DataInitialised;")
        Execute(Con, "INSERT INTO DataInitialised (IsInit) SELECT 1 AS Expr1;")
    End Sub
    ''' <summary>
    ''' Builds a Jet 4.0 connection string. The password is added only when it is set, and SE asks
    ''' for exclusive sharing mode. Every caller in this class passes False.
    ''' </summary>
    Protected Function BuildConStr(ByVal pth As String, ByVal SE As Boolean) As String
        Dim RV As String
        Dim ConStrSB As New OleDbConnectionStringBuilder

        ConStrSB.DataSource = pth
        ConStrSB.Provider = "Microsoft.Jet.Oledb.4.0"

        If m_Password <> "" Then ConStrSB("Jet OLEDB:Database Password") = m_Password
        If SE Then ConStrSB("Mode") = "Share Exclusive"

        RV = ConStrSB.ConnectionString
        BuildConStr = RV
    End Function
    Protected Function GetCommand(ByVal Con As OleDbConnection, ByVal Q As String, ByVal ParamArray P() As Object) As OleDbCommand
        GetCommand = GetCommandA(Con, Q, P)
    End Function
    ''' <summary>
    ''' P holds name and value pairs, such as ("cdRef", "X", "cdDesc", "Y"). With UBound 3 the loop
    ''' visits idx 0 and 2, and the idx &lt; UB test skips a final name that has no value. OleDb
    ''' binds parameters by position, not by name, so the pairs must be in the same order as the ?
    ''' markers or PARAMETERS list in the query.
    ''' </summary>
    Protected Function GetCommandA(ByVal Con As OleDbConnection, ByVal Q As String, ByVal P() As Object) As OleDbCommand
        Dim Cmd As OleDbCommand
        Cmd = New OleDbCommand(Q, Con)

        'Add the parameters in - match up param name to value
        If Not P Is Nothing AndAlso UBound(P) >= 0 Then
            Dim UB As Integer = UBound(P)
            Dim idx As Integer
            For idx = 0 To UB Step 2
                If idx < UB Then Cmd.Parameters.AddWithValue(P(idx), P(idx + 1))
            Next
        End If

        Return Cmd
    End Function
    ''' <summary>
    ''' Returns an open reader. The caller must close it before running any other command on the
    ''' same connection.
    ''' </summary>
    Protected Function GetRecordset(ByVal Con As OleDbConnection, ByVal Q As String, ByVal ParamArray P() As Object) As OleDbDataReader
        Dim Cmd As OleDbCommand, DR As OleDbDataReader
        Cmd = GetCommandA(Con, Q, P)

        DR = Cmd.ExecuteReader()
        Return DR
    End Function
    ''' <summary>
    ''' A DBNull column gives "" here, False in GetBoolean and 0 in GetLong, so callers never see
    ''' DBNull. GetOrdinal throws if the column name does not exist.
    ''' </summary>
    Protected Function GetString(ByVal DR As OleDbDataReader, ByVal Nm As String) As String
        Dim RV As String = ""
        Dim idx As Integer = DR.GetOrdinal(Nm)
        If Not DR.IsDBNull(idx) Then RV = DR(idx)
        GetString = RV
    End Function
    Protected Function GetBoolean(ByVal DR As OleDbDataReader, ByVal Nm As String) As Boolean
        Dim RV As Boolean = False
        Dim idx As Integer = DR.GetOrdinal(Nm)
        If Not DR.IsDBNull(idx) Then RV = DR.GetBoolean(idx)
        GetBoolean = RV
    End Function
    Protected Function GetLong(ByVal DR As OleDbDataReader, ByVal Nm As String) As Long
        Dim RV As Long = 0
        Dim idx As Integer = DR.GetOrdinal(Nm)
        If Not DR.IsDBNull(idx) Then RV = DR(idx)
        GetLong = RV
    End Function
    Protected Sub Execute(ByVal Con As OleDbConnection, ByVal Q As String, ByVal ParamArray P() As Object)
        Dim Cmd As OleDbCommand = GetCommandA(Con, Q, P)
        Cmd.ExecuteNonQuery()
        Cmd = Nothing
    End Sub
    ''' <summary>
    ''' Discards every error, so an upgrade step can repeat an ALTER or CREATE on a database that
    ''' already has that column or table and still carry on.
    ''' </summary>
    Protected Sub ExecuteNoErr(ByVal Con As OleDbConnection, ByVal Q As String, ByVal ParamArray P() As Object)
        Try
            Dim Cmd As OleDbCommand = GetCommandA(Con, Q, P)
            Cmd.ExecuteNonQuery()
            Cmd = Nothing
        Catch ex As Exception
            'Suck it and see
        End Try
    End Sub

#Region "Upgrades"

    ''' <summary>
    ''' Upgrades whichever file VATDataFile resolves to from the user settings.
    ''' </summary>
    Protected Sub UpgradeDB()
        UpgradeDB(VATDataFile)
    End Sub
    ''' <summary>
    ''' When the target is missing, it is created from the blank template only if the template
    ''' exists; otherwise Open fails and the error is rethrown.
    ''' </summary>
    Protected Sub UpgradeDB(ByVal Dest As String)

        Dim DC As OleDbConnection = Nothing
        Dim Vers As Long

        Try

            'Try to create blank if not exists
            If Not My.Computer.FileSystem.FileExists(Dest) Then
                If My.Computer.FileSystem.FileExists(BlankDB) Then My.Computer.FileSystem.CopyFile(BlankDB, Dest)
            End If

            DC = New OleDbConnection
            DC.ConnectionString = BuildConStr(Dest, False)
            DC.Open()

            Vers = GetVersion(DC)

            ' A stored version above the newest step this code knows raises InvalidVersion, which
            ' the entry points report as "Invalid Version".
            If Vers > 21 Then Throw New InvalidVersion

            ' Each test sees the number the previous step raised, so one call climbs as far as it
            ' can. Example: a database at 16 runs 16to17, 17to18 (where 18 is saved), 18to19,
            ' 19to20 and 20to21, then saves 21. At 21 no step runs. At 0, such as for an empty
            ' Version table, no step matches and 0 is written back.
            If Vers = 1 Then
                Vers1to2(DC)
                Vers += 1
            End If
            If Vers = 2 Then
                Vers2to3(DC)
                Vers += 1
            End If
            If Vers = 3 Then
                Vers3to4(DC)
                Vers += 1
            End If
            If Vers = 4 Then
                Vers4to5(DC)
                Vers += 1
            End If
            If Vers = 5 Then
                Vers5to6(DC)
                Vers += 1
            End If
            If Vers = 6 Then
                Vers6to7(DC)
                Vers += 1
            End If
            If Vers = 7 Then
                Vers7to8(DC)
                Vers += 1
            End If
            If Vers = 8 Then
                Vers8to9(DC)
                Vers += 1
            End If
            If Vers = 9 Then
                Vers9to10(DC)
                Vers += 1
            End If
            If Vers = 10 Then
                Vers10to11(DC)
                Vers += 1
            End If
            If Vers = 11 Then
                Vers11to12(DC)
                Vers += 1
            End If
            If Vers = 12 Then
                Vers12to13(DC)
                Vers += 1
            End If
            If Vers = 13 Then
                Vers13to14(DC)
                Vers += 1
            End If
            If Vers = 14 Then
                Vers14to15(DC)
                Vers += 1
            End If
            If Vers = 15 Then
                Vers15to16(DC)
                Vers += 1
            End If
            If Vers = 16 Then
                Vers16to17(DC)
                Vers += 1
            End If
            If Vers = 17 Then
                Vers17to18(DC)
                Vers += 1
                SetVersion(DC, Vers)
            End If
            If Vers = 18 Then
                Vers18to19(DC)
                Vers += 1
            End If
            If Vers = 19 Then
                Vers19to20(DC)
                Vers += 1
            End If
            If Vers = 20 Then
                Vers20to21(DC)
                Vers += 1
            End If

            ' This is written after every step has returned. Version 18 is also written as soon as
            ' Vers17to18 returns. If a step throws, the next run starts from the last stored version.
            SetVersion(DC, Vers)
            DC.Close()

        Catch ex As Exception
            If Not DC Is Nothing Then
                If DC.State <> ConnectionState.Closed Then DC.Close()
                DC = Nothing
            End If
            Throw ex
        End Try

    End Sub
    ''' <summary>
    ''' This step and most of those below run through ExecuteNoErr, so a statement that fails is
    ''' skipped without stopping the chain or the version update.
    ''' </summary>
    Protected Sub Vers1to2(ByVal Con As OleDbConnection)
        ExecuteNoErr(Con, "ALTER TABLE VatRegs ADD COLUMN InActive BIT;")
    End Sub
    Protected Sub Vers2to3(ByVal Con As OleDbConnection)
        ExecuteNoErr(Con, "ALTER TABLE submission ADD COLUMN flatRate BIT;")
        ExecuteNoErr(Con, "ALTER TABLE submission ADD COLUMN cashAcc BIT;")
        ExecuteNoErr(Con, "ALTER TABLE submission ADD COLUMN retailSchm BIT;")
        ExecuteNoErr(Con, "ALTER TABLE submission ADD COLUMN marginSchm BIT;")
        ExecuteNoErr(Con, "ALTER TABLE submission ADD COLUMN partialExmpt BIT;")
        ExecuteNoErr(Con, "ALTER TABLE submission ADD COLUMN goldSpecAccShm BIT;")

        ExecuteNoErr(Con, "ALTER TABLE Purchases ADD COLUMN PaytDate DATETIME;")
        ExecuteNoErr(Con, "ALTER TABLE Sales ADD COLUMN PaytDate DATETIME;")

        ExecuteNoErr(Con, "ALTER TABLE VatRegs ADD COLUMN ReportPeriod TEXT(50);")
        ExecuteNoErr(Con, "ALTER TABLE VatRegs ADD COLUMN StartMonth LONG;")
    End Sub
    Protected Sub Vers3to4(ByVal Con As OleDbConnection)
        ExecuteNoErr(Con, "ALTER TABLE Senders ADD COLUMN IsDeleted BIT;")
        ' Creates submission with every flag column that Vers2to3 adds. When the table already
        ' exists, the CREATE fails and its error is discarded.
        ExecuteNoErr(Con, "CREATE TABLE submission([subID] COUNTER PRIMARY KEY, [vatRetID] LONG, [VRN] TEXT(9), [vatRegID] LONG, [sndrID] LONG, [SenderName] TEXT(50), [encCorrID] MEMO, [encRecID] MEMO, [subTimeStamp] DATE, [subSignature] MEMO, [ErrorMsg] MEMO, [IsSuccess] BIT, [IsTest] BIT, [flatRate] BIT, [cashAcc] BIT, [retailSchm] BIT, [marginSchm] BIT, [partialExmpt] BIT, [goldSpecAccShm] BIT)")

    End Sub
    Protected Sub Vers4to5(ByVal Con As OleDbConnection)
        ExecuteNoErr(Con, "ALTER TABLE VATReturns ADD COLUMN IsMTDSub Bit;")
        ExecuteNoErr(Con, "ALTER TABLE VATReturns ADD COLUMN PaytDueDate Date;")
        ExecuteNoErr(Con, "ALTER TABLE VATReturns ADD COLUMN VATDecRef Text(50);")
        ExecuteNoErr(Con, "ALTER TABLE VATReturns ADD COLUMN PaytNotNarr Memo;")
        ExecuteNoErr(Con, "ALTER TABLE VATReturns ADD COLUMN NetVATDue Currency;")
        ExecuteNoErr(Con, "ALTER TABLE VATReturns ADD COLUMN NilPaytInd Bit;")
        ExecuteNoErr(Con, "ALTER TABLE VATReturns ADD COLUMN RepaytInd Bit;")
        ExecuteNoErr(Con, "ALTER TABLE VATReturns ADD COLUMN DDColDate Date;")
        ExecuteNoErr(Con, "ALTER TABLE VATReturns ADD COLUMN DDInstrStat Text(255);")
        ExecuteNoErr(Con, "ALTER TABLE VATReturns ADD COLUMN AASBalPayt Currency;")
        ExecuteNoErr(Con, "ALTER TABLE VATReturns ADD COLUMN InfNotNarr Memo;")
        ExecuteNoErr(Con, "ALTER TABLE submission ADD COLUMN RecFile Text(255);")
    End Sub
    Protected Sub Vers5to6(ByVal Con As OleDbConnection)
        ExecuteNoErr(Con, "CREATE TABLE Import([impID] COUNTER PRIMARY KEY, [ImpFileName] TEXT(255), [ImpType] TEXT(10), [ImpDate] DATE)")
        ExecuteNoErr(Con, "ALTER TABLE VATReturns ADD COLUMN ImportID LONG;")
        ExecuteNoErr(Con, "ALTER TABLE Purchases ADD COLUMN ImportID LONG;")
        ExecuteNoErr(Con, "ALTER TABLE Sales ADD COLUMN ImportID LONG;")
    End Sub
    Protected Sub Vers6to7(ByVal Con As OleDbConnection)
        ExecuteNoErr(Con, "CREATE TABLE ProcFuncs([pfID] COUNTER PRIMARY KEY, [pfRef] TEXT(50), [pfDesc] TEXT(255), [pfEnabled] Bit)")
    End Sub
    Protected Sub Vers7to8(ByVal Con As OleDbConnection)
        ExecuteNoErr(Con, "ALTER TABLE VatRegs ADD COLUMN LastMissInvNo LONG;")
    End Sub
    Protected Sub Vers8to9(ByVal Con As OleDbConnection)
        ExecuteNoErr(Con, "ALTER TABLE Senders ADD COLUMN AuthDate Date;")
    End Sub
    Protected Sub Vers9to10(ByVal Con As OleDbConnection)
        ExecuteNoErr(Con, "ALTER TABLE Senders ADD COLUMN ExtRef TEXT(50);")
    End Sub
    Protected Sub Vers10to11(ByVal Con As OleDbConnection)
        ' Creates the code table and adds TxnCode columns, then seeds it with the entries tagged
        ' version 11 in Queries.GetTxnCodes().
        ExecuteNoErr(Con, "CREATE TABLE TxnCodes([tcID] COUNTER PRIMARY KEY, [tcRef] TEXT(10), [tcDesc] TEXT(100), [tcAltRef] TEXT(100), tcPorS TEXT(1), [tcNotes] TEXT(255), [tcVATRetEntry] TEXT(255))")
        ExecuteNoErr(Con, "ALTER TABLE Purchases ADD COLUMN TxnCode TEXT(10);")
        ExecuteNoErr(Con, "ALTER TABLE Sales ADD COLUMN TxnCode TEXT(10);")
        InsertTCodes(Con, 11)
    End Sub
    Protected Sub Vers11to12(ByVal Con As OleDbConnection)
        ExecuteNoErr(Con, "ALTER TABLE Senders ADD COLUMN encARN TEXT(50);")
        ExecuteNoErr(Con, "ALTER TABLE VatRegs ADD COLUMN encVatRegDate TEXT(50);")
        ExecuteNoErr(Con, "ALTER TABLE VatRegs ADD COLUMN ClientType TEXT(1);")
        ExecuteNoErr(Con, "ALTER TABLE VatRegs ADD COLUMN encInvID TEXT(200);")
    End Sub
    Protected Sub Vers12to13(ByVal Con As OleDbConnection)
        ' Changes the column type in place; any error, for example from an absent column, is
        ' discarded.
        ExecuteNoErr(Con, "ALTER TABLE Senders ALTER COLUMN EncSenderPassword MEMO;")
    End Sub
    Protected Sub Vers13to14(ByVal Con As OleDbConnection)
        ExecuteNoErr(Con, "ALTER TABLE VATReturns ADD COLUMN EncAdjReason MEMO;")
    End Sub
    ''' <summary>
    ''' Repeats the statements of Vers11to12 and Vers12to13. The ALTERs that fail, such as adding a
    ''' column that already exists, are discarded by ExecuteNoErr.
    ''' </summary>
    Protected Sub Vers14to15(ByVal Con As OleDbConnection)
        ExecuteNoErr(Con, "ALTER TABLE Senders ADD COLUMN encARN TEXT(50);")
        ExecuteNoErr(Con, "ALTER TABLE VatRegs ADD COLUMN encVatRegDate TEXT(50);")
        ExecuteNoErr(Con, "ALTER TABLE VatRegs ADD COLUMN ClientType TEXT(1);")
        ExecuteNoErr(Con, "ALTER TABLE VatRegs ADD COLUMN encInvID TEXT(200);")
        ExecuteNoErr(Con, "ALTER TABLE Senders ALTER COLUMN EncSenderPassword MEMO;")
    End Sub
    Protected Sub Vers15to16(ByVal Con As OleDbConnection)
        ' Refreshes only the Notes of code RCS, taking the text from its version 11 entry.
        UpdateTCodes(Con, 11, "RCS", "N")
    End Sub
    Protected Sub Vers16to17(ByVal Con As OleDbConnection)

    End Sub
    ''' <summary>
    ''' Rewrites every amount in VATReturns, Purchases and Sales as the encrypted pence string from
    ''' GetDBTextEnc. This must run only once per database, because a second pass would read "1250"
    ''' as pounds and store "125000". It is reached only through the version ladder, which records
    ''' version 18 as soon as this step returns.
    ''' </summary>
    Protected Sub Vers17to18(ByVal Con As OleDbConnection)

        Dim Enc As New Encryptor("ENCRYPTION_KEY_PLACEHOLDER")

        VatRets_18(Con, Enc)
        Purchases_18(Con, Enc)
        Sales_18(Con, Enc)

    End Sub

    Protected Sub Vers18to19(ByVal Con As OleDbConnection)
        ' Creates the Invitation table; if it already exists, the error is discarded.
        ExecuteNoErr(Con, "CREATE TABLE Invitation([InvID] COUNTER PRIMARY KEY, [vatRegID] Long, [SndrID] Long, [InvitationID] TEXT(255))")
    End Sub

    Protected Sub Vers19to20(ByVal Con As OleDbConnection)
        ' Updates or inserts every code tagged version 20.
        UpdateTCodesDandN(Con, 20)
    End Sub

    Protected Sub Vers20to21(ByVal Con As OleDbConnection)
        Dim Enc As New Encryptor("ENCRYPTION_KEY_PLACEHOLDER")

        VatRets_21(Con, Enc)
    End Sub

    ''' <summary>
    ''' Rows are first buffered in a list and the reader is closed before any UPDATE runs, because
    ''' the connection cannot run other commands while a reader is open on it. GetDBTextEnc turns
    ''' each amount into a pence digit string, and AddToQry encrypts it again for the write.
    ''' </summary>
    Protected Sub VatRets_18(ByVal Con As OleDbConnection, ByVal Enc As Encryptor)

        Dim Dt As New List(Of VATReturns)
        Dim DR As OleDbDataReader = GetRecordset(Con, "SELECT * FROM VATReturns")

        While DR.Read
            Dim VR As New VATReturns

            ' Concatenating with "" turns a DBNull ID into "" before CLongS sees it.
            VR.RecID = GlobalProcs.CLongS("" & DR("vatRetID"))

            VR.encVATSales = GetDBTextEnc(DR, "encVATSales", Enc)
            VR.encVATAquisitions = GetDBTextEnc(DR, "encVATAquisitions", Enc)
            VR.encVATTotal = GetDBTextEnc(DR, "encVATTotal", Enc)
            VR.encVATPurchases = GetDBTextEnc(DR, "encVATPurchases", Enc)
            VR.encVATNet = GetDBTextEnc(DR, "encVATNet", Enc)
            VR.enctotalSales = GetDBTextEnc(DR, "enctotalSales", Enc)
            VR.enctotalPurchases = GetDBTextEnc(DR, "enctotalPurchases", Enc)
            VR.enctotalSupplies = GetDBTextEnc(DR, "enctotalSupplies", Enc)
            VR.enctotalAquisitions = GetDBTextEnc(DR, "enctotalAquisitions", Enc)
            VR.encAdjVATSales = GetDBTextEnc(DR, "encAdjVATSales", Enc)
            VR.encAdjVATPurchases = GetDBTextEnc(DR, "encAdjVATPurchases", Enc)
            VR.encAdjTotalSales = GetDBTextEnc(DR, "encAdjTotalSales", Enc)
            VR.encAdjTotalPurchases = GetDBTextEnc(DR, "encAdjTotalPurchases", Enc)
            VR.encActVATSales = GetDBTextEnc(DR, "encActVATSales", Enc)
            VR.encActVATPurchases = GetDBTextEnc(DR, "encActVATPurchases", Enc)
            VR.encActTotalSales = GetDBTextEnc(DR, "encActTotalSales", Enc)
            VR.encActTotalPurchases = GetDBTextEnc(DR, "encActTotalPurchases", Enc)

            Dt.Add(VR)
        End While
        DR.Close()

        For Each VR As VATReturns In Dt
            Dim Qry As String = "UPDATE VATReturns SET "
            ' The ID is a number from CLongS, so it is put straight into the SQL text. The values
            ' go in as quoted literals built by AddToQry, not as parameters.
            Dim Whr As String = " WHERE vatRetID=" & VR.RecID
            Dim Vals As String = ""

            AddToQry(Vals, "encVATSales", VR.encVATSales, Enc)
            AddToQry(Vals, "encVATAquisitions", VR.encVATAquisitions, Enc)
            AddToQry(Vals, "encVATTotal", VR.encVATTotal, Enc)
            AddToQry(Vals, "encVATPurchases", VR.encVATPurchases, Enc)
            AddToQry(Vals, "encVATNet", VR.encVATNet, Enc)
            AddToQry(Vals, "enctotalSales", VR.enctotalSales, Enc)
            AddToQry(Vals, "enctotalPurchases", VR.enctotalPurchases, Enc)
            AddToQry(Vals, "enctotalSupplies", VR.enctotalSupplies, Enc)
            AddToQry(Vals, "enctotalAquisitions", VR.enctotalAquisitions, Enc)
            AddToQry(Vals, "encAdjVATSales", VR.encAdjVATSales, Enc)
            AddToQry(Vals, "encAdjVATPurchases", VR.encAdjVATPurchases, Enc)
            AddToQry(Vals, "encAdjTotalSales", VR.encAdjTotalSales, Enc)
            AddToQry(Vals, "encAdjTotalPurchases", VR.encAdjTotalPurchases, Enc)
            AddToQry(Vals, "encActVATSales", VR.encActVATSales, Enc)
            AddToQry(Vals, "encActVATPurchases", VR.encActVATPurchases, Enc)
            AddToQry(Vals, "encActTotalSales", VR.encActTotalSales, Enc)
            AddToQry(Vals, "encActTotalPurchases", VR.encActTotalPurchases, Enc)

            ' Each row is updated on its own. A row whose UPDATE fails keeps its old value, and
            ' the loop carries on.
            ExecuteNoErr(Con, Qry & Vals & Whr)
        Next

        fg = True

    End Sub
    ''' <summary>
    ''' Same buffer-then-update pattern as VatRets_18, over the four amount columns of Purchases
    ''' keyed by PurchaseID.
    ''' </summary>
    Protected Sub Purchases_18(ByVal Con As OleDbConnection, ByVal Enc As Encryptor)
        Dim Dt As New List(Of Purchases)
        Dim DR As OleDbDataReader = GetRecordset(Con, "SELECT * FROM Purchases")

        While DR.Read
            Dim VR As New Purchases

            VR.RecID = GlobalProcs.CLongS("" & DR("PurchaseID"))

            VR.encnetAmt = GetDBTextEnc(DR, "encnetAmt", Enc)
            VR.encgrossAmt = GetDBTextEnc(DR, "encgrossAmt", Enc)
            VR.encRecVAT = GetDBTextEnc(DR, "encRecVAT", Enc)
            VR.encNonRecVAT = GetDBTextEnc(DR, "encNonRecVAT", Enc)

            Dt.Add(VR)
        End While
        DR.Close()

        For Each VR As Purchases In Dt
            Dim Qry As String = "UPDATE Purchases SET "
            Dim Whr As String = " WHERE PurchaseID=" & VR.RecID
            Dim Vals As String = ""

            AddToQry(Vals, "encnetAmt", VR.encnetAmt, Enc)
            AddToQry(Vals, "encgrossAmt", VR.encgrossAmt, Enc)
            AddToQry(Vals, "encRecVAT", VR.encRecVAT, Enc)
            AddToQry(Vals, "encNonRecVAT", VR.encNonRecVAT, Enc)

            ExecuteNoErr(Con, Qry & Vals & Whr)
        Next
    End Sub
    ''' <summary>
    ''' Same buffer-then-update pattern as VatRets_18, over the three amount columns of Sales keyed
    ''' by salesID.
    ''' </summary>
    Protected Sub Sales_18(ByVal Con As OleDbConnection, ByVal Enc As Encryptor)
        Dim Dt As New List(Of Sales)
        Dim DR As OleDbDataReader = GetRecordset(Con, "SELECT * FROM Sales")

        While DR.Read
            Dim VR As New Sales

            VR.RecID = GlobalProcs.CLongS("" & DR("salesID"))

            VR.encnetAmt = GetDBTextEnc(DR, "encnetAmt", Enc)
            VR.encvatAmt = GetDBTextEnc(DR, "encvatAmt", Enc)
            VR.encgrossAmt = GetDBTextEnc(DR, "encgrossAmt", Enc)

            Dt.Add(VR)
        End While
        DR.Close()

        For Each VR As Sales In Dt
            Dim Qry As String = "UPDATE Sales SET "
            Dim Whr As String = " WHERE salesID=" & VR.RecID
            Dim Vals As String = ""

            AddToQry(Vals, "encnetAmt", VR.encnetAmt, Enc)
            AddToQry(Vals, "encvatAmt", VR.encvatAmt, Enc)
            AddToQry(Vals, "encgrossAmt", VR.encgrossAmt, Enc)

            ExecuteNoErr(Con, Qry & Vals & Whr)

        Next
    End Sub

    Protected Sub VatRets_21(ByVal Con As OleDbConnection, ByVal Enc As Encryptor)

    End Sub


    ''' <summary>
    ''' Appends one "column = value" item to qury, with ", " before every item except the first.
    ''' Example: starting from "", two calls give "encnetAmt = '&lt;enc&gt;', encgrossAmt = NULL".
    ''' An empty value becomes NULL without encrypting. A non-empty one is encrypted, and any single
    ''' quote in the result is doubled so it stays inside the SQL string literal.
    ''' </summary>
    Protected Sub AddToQry(ByRef qury As String, ByVal Nm As String, ByVal val As String, ByVal Enc As Encryptor)


        If qury <> "" Then qury = qury & ", "
        Dim Vl As String = Nm & " = "
        If val <> "" Then
            Vl = Vl & "'" & Enc.EncryptString(val).Replace("'", "''") & "'"
        Else
            Vl = Vl & "NULL"
        End If
        qury = qury & Vl

    End Sub

    ''' <summary>
    ''' Selects the Txn nodes whose Vers child equals the given number and inserts each one. The
    ''' name and value pairs are in the same order as the PARAMETERS list, which is how OleDb binds
    ''' them. A row that fails to insert is skipped.
    ''' </summary>
    Protected Sub InsertTCodes(ByVal Con As OleDbConnection, ByVal Vers As Integer)
        Dim xNds As XmlNodeList = Queries.GetTxnCodes().SelectNodes("Txns/Txn[Vers='" & Vers & "']")
        Dim xnd As XmlNode

        For Each xnd In xNds

            Dim Ref As String = GetText(xnd, "Code")
            Dim Desc As String = GetText(xnd, "Desc")
            Dim PorS As String = GetText(xnd, "PorS")
            Dim Notes As String = GetText(xnd, "Notes")
            Dim Entry As String = GetText(xnd, "Entry")
            ExecuteNoErr(Con, "PARAMETERS cdRef Text(10), cdDesc Text(100), cdPorS Text(100), cdNotes Text(255), cdVATRetEntry Text(255); INSERT INTO TxnCodes (tcRef, tcDesc, tcPorS, tcNotes, tcVATRetEntry) SELECT cdRef AS Expr1, cdDesc AS Expr2, cdPorS AS Expr3, cdNotes as Expr4, cdVATRetEntry as Expr5;", "cdRef", Ref, "cdDesc", Desc, "cdPorS", PorS, "cdNotes", Notes, "cdVATRetEntry", Entry)
        Next
    End Sub
    ''' <summary>
    ''' Finds the single entry for this version and code, and does nothing when there is none. Typ
    ''' picks the one column to refresh: D for the description, N for the notes, E for the return
    ''' entry. Any other letter changes nothing.
    ''' </summary>
    Protected Sub UpdateTCodes(ByVal Con As OleDbConnection, ByVal Vers As Integer, ByVal REf As String, ByVal Typ As String)

        Dim xnd As XmlNode = Queries.GetTxnCodes().SelectSingleNode("Txns/Txn[Vers='" & Vers & "' and Code='" & REf & "']")
        If xnd Is Nothing Then Return
        Dim Notes As String
        Dim Desc As String
        Dim Entry As String

        Select Case UCase(Typ)
            Case "D"
                Desc = GetText(xnd, "Desc")
                ExecuteNoErr(Con, "PARAMETERS cdRef Text(10), cdDesc Text(100); UPDATE TxnCodes SET tcDesc=cdDesc WHERE tcREf=cdRef;", "cdRef", REf, "cdDesc", Desc)
            Case "N"
                Notes = GetText(xnd, "Notes")
                ExecuteNoErr(Con, "PARAMETERS cdRef Text(10), cdNotes Text(255); UPDATE TxnCodes SET tcNotes=cdNotes WHERE tcREf=cdRef;", "cdRef", REf, "cdNotes", Notes)
            Case "E"
                Entry = GetText(xnd, "Entry")
                ExecuteNoErr(Con, "PARAMETERS cdRef Text(10), cdVATRetEntry Text(255); UPDATE TxnCodes SET tcVATRetEntry=cdVATRetEntry WHERE tcREf=cdRef;", "cdRef", REf, "cdVATRetEntry", Entry)
            Case Else

        End Select
        xnd = Nothing
    End Sub

    ''' <summary>
    ''' Returns True when at least one row has the code. A failed query also returns True, so the
    ''' caller takes the UPDATE path rather than inserting a possible duplicate.
    ''' </summary>
    Private Function DoesCodeExist(con As OleDbConnection, Ref As String) As Boolean
        Dim RV As Boolean = False
        Try
            Dim DR As OleDbDataReader = GetRecordset(con, "PARAMETERS cdRef Text(10); SELECT  tcDesc FROM TxnCodes WHERE tcREf=cdRef;", "cdRef", Ref)
            If DR.Read Then RV = True
            DR.Close()
        Catch ex As Exception
            RV = True
        End Try
        Return RV
    End Function
    ''' <summary>
    ''' Existing codes get only their description and notes refreshed, so their PorS and return
    ''' entry stay as they are. Missing codes are inserted with all five fields.
    ''' </summary>
    Protected Sub UpdateTCodesDandN(ByVal Con As OleDbConnection, ByVal Vers As Integer)

        Dim xNds As XmlNodeList = Queries.GetTxnCodes().SelectNodes("Txns/Txn[Vers='" & Vers & "']")
        Dim xnd As XmlNode

        For Each xnd In xNds

            Dim Ref As String = GetText(xnd, "Code")
            Dim Desc As String = GetText(xnd, "Desc")
            Dim PorS As String = GetText(xnd, "PorS")
            Dim Notes As String = GetText(xnd, "Notes")
            Dim Entry As String = GetText(xnd, "Entry")
            If DoesCodeExist(Con, Ref) Then
                ExecuteNoErr(Con, "PARAMETERS cdRef Text(10), cdDesc Text(100), cdNotes Text(255); UPDATE TxnCodes SET tcDesc=cdDesc, tcNotes=cdNotes WHERE tcREf=cdRef;", "cdRef", Ref, "cdDesc", Desc, "cdNotes", Notes)
            Else
                ExecuteNoErr(Con, "PARAMETERS cdRef Text(10), cdDesc Text(100), cdPorS Text(100), cdNotes Text(255), cdVATRetEntry Text(255); INSERT INTO TxnCodes (tcRef, tcDesc, tcPorS, tcNotes, tcVATRetEntry) SELECT cdRef AS Expr1, cdDesc AS Expr2, cdPorS AS Expr3, cdNotes as Expr4, cdVATRetEntry as Expr5;", "cdRef", Ref, "cdDesc", Desc, "cdPorS", PorS, "cdNotes", Notes, "cdVATRetEntry", Entry)
            End If

        Next
    End Sub
#End Region

#Region "Convert Files"

    ''' <summary>
    ''' Creates the splash screen the first time it is needed. The maximum is at least 1, so a file
    ''' with no senders still gives a valid bar, and the value is reset to 0 each time.
    ''' </summary>
    Protected Sub _ShowPB(ByVal M As String, ByVal I As Integer)

        If SS Is Nothing Then SS = New SplashScreen1

        SS.Cursor = Cursors.WaitCursor
        SS.Label1.Text = "Converting File" & vbNewLine & M

        If I > 0 Then
            SS.ProgressBar1.Maximum = I
        Else
            SS.ProgressBar1.Maximum = 1
        End If

        SS.ProgressBar1.Value = 0

        Application.DoEvents()
        SS.Show()
    End Sub
    ''' <summary>
    ''' An empty M keeps the current label. The value is capped at the maximum: with a maximum of
    ''' 120 and a value of 119, adding 5 gives 120. DoEvents runs when the label changes and on
    ''' every 50th value, so the window repaints without slowing each step.
    ''' </summary>
    Protected Sub _IncPB(ByVal M As String, ByVal I As Integer)
        If Not SS Is Nothing Then
            If M <> "" Then
                SS.Label1.Text = M
                Application.DoEvents()
            End If
            If SS.ProgressBar1.Value + I > SS.ProgressBar1.Maximum Then
                SS.ProgressBar1.Value = SS.ProgressBar1.Maximum

            Else
                SS.ProgressBar1.Value = SS.ProgressBar1.Value + I
            End If
            If SS.ProgressBar1.Value > 0 Then
                If SS.ProgressBar1.Value Mod 50 = 0 Then
                    Application.DoEvents()
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Clearing SS means the next _ShowPB creates a new splash screen.
    ''' </summary>
    Protected Sub _ClosePB()
        SS.Cursor = Cursors.Default
        If Not SS Is Nothing Then
            SS.Close()
        End If
        SS = Nothing
    End Sub

    ''' <summary>
    ''' The import runs only when OkToProcess reports a database not yet initialised; it records the
    ''' flag as soon as it is checked, before any sender is read. The connection is closed on both
    ''' the normal and the error path, and any open progress window is closed before the error is
    ''' rethrown.
    ''' </summary>
    Protected Sub ConvertFiles(ByVal Src As String, ByVal Dest As String)
        Dim Enc As New LandaVio.Encryptor("ENCRYPTION_KEY_PLACEHOLDER")
        Dim Dt As New DataConnection(Dest, m_Password) With {.TestMode = m_TestMode}


        Try
            Dt.Open()

            If OkToProcess(Dt.DB_Con) Then

                Dim XDoc As XmlDocument = New XmlDocument
                XDoc.Load(Src)

                Dim nds As XmlNodeList
                Dim rec As XmlNode
                Dim SndrTyp, SndrID, SndrPwd As String
                Dim sndrRec As SenderRec
                Dim VatReg As VATReg
                Dim idx As Integer

                nds = XDoc.SelectNodes("Senders/Sender")
                _ShowPB(Src, nds.Count)
                For idx = 0 To nds.Count - 1
                    rec = nds(idx)
                    SndrTyp = ""
                    SndrID = ""
                    SndrPwd = ""
                    'First of all just sort out sender data
                    VatReg = GetVatRegRec(Enc, rec, SndrTyp, SndrID, SndrPwd)
                    sndrRec = New SenderRec : sndrRec.InitNew(False)
                    sndrRec.SenderName = VatReg.CompanyName
                    sndrRec.SenderType = SndrTyp
                    sndrRec.encSenderID = SndrID
                    sndrRec.encSenderPassword = SndrPwd
                    ' The sender must be saved before the VAT registration, because saving it
                    ' supplies the sndrID that links the registration to it.
                    Dt.SaveSenderRec(sndrRec, True)

                    VatReg.sndrID = sndrRec.sndrID
                    Dt.SaveVATReg(VatReg, True)
                    _IncPB("", 1)

                Next
                _ClosePB()
            End If
            Dt.Close()
        Catch ex As Exception
            Dt.Close()
            If SS IsNot Nothing Then _ClosePB()
            Throw ex
        End Try

    End Sub
    ''' <summary>
    ''' Each field prefers a plain element and falls back to decrypting its encrypted twin through
    ''' GetTextEnc. The sender ID and password are read from their encrypted element names and
    ''' passed back as they are, without decrypting, to fill the SenderRec's encrypted fields.
    ''' DoNotSubmit is True only when that element's text is exactly "DoNotSubmit".
    ''' </summary>
    Public Function GetVatRegRec(ByVal Enc As Encryptor, ByVal Nd As XmlNode, ByRef senderTyp As String, ByRef senderID As String, ByRef senderPwd As String) As VATReg

        Dim RV As New VATReg : RV.InitNew(TestMode)

        RV.ID = 0
        RV.CompanyName = GetText(Nd, "SenderName")
        senderTyp = GetTextEnc(Nd, "senderType", "EncsenderType", Enc)
        senderPwd = GetText(Nd, "EncSenderPassword")
        senderID = GetText(Nd, "EncSenderID")
        RV.ContactTtl = GetTextEnc(Nd, "ContactTtl", "EncContactTtl", Enc)
        RV.ContactFore1 = GetTextEnc(Nd, "ContactFore1", "EncContactFore1", Enc)
        RV.ContactFore2 = GetTextEnc(Nd, "ContactFore2", "EncContactFore2", Enc)
        RV.ContactSur = GetTextEnc(Nd, "ContactSur", "EncContactSur", Enc)
        RV.contactTelNo = GetTextEnc(Nd, "contactTelNo", "EnccontactTelNo", Enc)
        RV.CompanyAddress1 = GetTextEnc(Nd, "empAddress1", "EncempAddress1", Enc)
        RV.CompanyAddress2 = GetTextEnc(Nd, "empAddress2", "EncempAddress2", Enc)
        RV.CompanyAddress3 = GetTextEnc(Nd, "empAddress3", "EncempAddress3", Enc)
        RV.CompanyAddress4 = GetTextEnc(Nd, "empAddress4", "EncempAddress4", Enc)
        RV.CompanyPostcode = GetTextEnc(Nd, "empPostcode", "EncempPostcode", Enc)
        RV.BranchCode = GetTextEnc(Nd, "BranchCode", "EncBranchCode", Enc)
        RV.BranchPostCode = GetTextEnc(Nd, "BranchPostCode", "EncBranchPostCode", Enc)
        RV.VRN = GetTextEnc(Nd, "VRN", "EncVRN", Enc)
        RV.DoNotSubmit = GetText(Nd, "DoNotSubmit") = "DoNotSubmit"

        GetVatRegRec = RV
    End Function
    ''' <summary>
    ''' A present plain element wins even when it is empty. If neither element exists, the result is
    ''' "".
    ''' </summary>
    Private Function GetTextEnc(ByVal Nd As XmlNode, ByVal Nm As String, ByVal EncNm As String, ByVal Enc As Encryptor)
        Dim ND2 As XmlNode = Nd.SelectSingleNode(Nm)
        Dim RV As String = ""
        If ND2 IsNot Nothing Then
            RV = ND2.InnerText
        Else
            ND2 = Nd.SelectSingleNode(EncNm)
            If ND2 IsNot Nothing Then RV = LandaVio.GlobalProcs.Decrypt(Enc, ND2.InnerText)
        End If
        ND2 = Nothing
        GetTextEnc = RV
    End Function
    ''' <summary>
    ''' A missing child element gives "".
    ''' </summary>
    Private Function GetText(ByVal Nd As XmlNode, ByVal Nm As String)
        Dim ND2 As XmlNode = Nd.SelectSingleNode(Nm)
        Dim RV As String = ""
        If ND2 IsNot Nothing Then RV = ND2.InnerText
        ND2 = Nothing
        GetText = RV
    End Function
    ''' <summary>
    ''' Turns a stored encrypted amount into a plain digit string in pence. It decrypts, forces two
    ''' decimal places, then drops every character except digits and a minus sign. For example
    ''' "12.5" becomes "12.50" then "1250", "-3.2" becomes "-320",
    ''' "7" becomes "7.00" then "700", and "1,234.56" becomes "123456". A null or empty column
    ''' returns "" without decrypting.
    ''' </summary>
    Private Function GetDBTextEnc(ByVal DR As OleDbDataReader, ByVal Nm As String, ByVal Enc As Encryptor) As String
        Dim RV As String = "" & DR(Nm)
        If RV <> "" Then
            RV = Enc.DecryptString(RV)
            ' Make sure there are two digits after the decimal point
            ' The accounting control on the screen requires this.
            ' /v1.0.19 - should not be necessary but insure it is 2dp
            If Not Regex.IsMatch(RV, ".*[,.][0-9]{2}$") Then
                ' A comma counts as the decimal separator as well as a dot, so "12,5" gains a "0"
                ' and ends as "1250".
                If Regex.IsMatch(RV, ".*[,.][0-9]{1}$") Then
                    RV = RV & "0"
                Else
                    RV = RV & ".00"
                End If
            End If
            RV = Regex.Replace(RV, "[^0-9-]", "")
        End If
        Return RV
    End Function
    Private Function GetDBTextEncAppPence(ByVal DR As OleDbDataReader, ByVal Nm As String, ByVal Enc As Encryptor) As String
        Dim RV As String = "" & DR(Nm)
        If RV <> "" Then
            RV = Enc.DecryptString(RV)
            If RV.EndsWith("00") Then
                'Leave alone
            Else
                RV = RV & "00"
            End If
        End If
        Return RV
    End Function

#End Region

End Class
