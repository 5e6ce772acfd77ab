' Sets how the application starts, runs and shuts down, and holds the shared data connection and
' advanced settings. On startup it checks the licence, database upgrade and region in turn, then
' locks the payrolls file and opens the connection. It then shows the main menu, or handles the /s
' setup or /b backup switch and cancels startup. Pairs of file-dialog properties give a filter
' string and a 1-based index that points at the entry matching Properties.DefaultIFT. Shutdown
' releases the file lock.
Namespace My
Partial Class MyApplication
    ''' <summary>
    ''' Created only in the Startup handler and replaced by ResetDatabaseCon, so callers need
    ''' Startup to have opened it first.
    ''' </summary>
    Public DataCon As LandaVio.DataConnection
    Public AdvSetting As AdvSettings

    <Global.System.Diagnostics.DebuggerStepThrough()>
    Public Sub New()
        MyBase.New(Global.Microsoft.VisualBasic.ApplicationServices.AuthenticationMode.Windows)
        ' A second launch does not start a new process; the framework hands it to the instance
        ' already running.
        Me.IsSingleInstance = True
        Me.EnableVisualStyles = True
        Me.SaveMySettingsOnExit = True
        ' Closing the main menu ends the application and raises Shutdown, which releases the file
        ' lock.
        Me.ShutdownStyle = Global.Microsoft.VisualBasic.ApplicationServices.ShutdownMode.AfterMainFormCloses
    End Sub

    <Global.System.Diagnostics.DebuggerStepThrough()>
    Protected Overrides Sub OnCreateMainForm()
        Me.MainForm = My.Forms.mainMenu
    End Sub

    Public ReadOnly Property DefExt() As String
        Get
            Return ".xls"
        End Get
    End Property

    Public ReadOnly Property FilterText(Optional ByVal IncCSV As Boolean = False) As String
        Get
            If IncCSV Then
                Return ("Spreadsheet|*.xl*;*.xls;*.xla;*.xlt;*.xlm;*.xlc;*.xlw|CSV|*.csv")
            Else
                Return ("Spreadsheet|*.xl*;*.xls;*.xla;*.xlt;*.xlm;*.xlc;*.xlw")
            End If
        End Get
    End Property


    ''' <summary>
    ''' The index is 1-based. For example, with DefaultIFT "csv" and IncCSV True it returns 2, the
    ''' CSV pair in FilterText. Without CSV there is only one pair, so it returns 1.
    ''' </summary>
    Public ReadOnly Property FilterIndex(Optional ByVal IncCSV As Boolean = False) As Integer
        Get
            ' UCase makes the setting's case irrelevant, so "csv" and "CSV" match the same case.
            Dim DIF As String = UCase(Properties.DefaultIFT)
            If IncCSV Then
                Select Case DIF
                    Case "CSV"
                        Return 2
                    Case Else
                        Return 1
                End Select
            Else
                Return 1
            End If
        End Get
    End Property

    Public ReadOnly Property FilterTextNoXML(Optional ByVal IncCSV As Boolean = False) As String
        Get
            If IncCSV Then
                Return ("Spreadsheet|*.xl*;*.xls;*.xla;*.xlt;*.xlm;*.xlc;*.xlw|CSV|*.csv")
            Else
                Return ("Spreadsheet|*.xl*;*.xls;*.xla;*.xlt;*.xlm;*.xlc;*.xlw")
            End If
        End Get
    End Property


    Public ReadOnly Property FilterIndexNoXML(Optional ByVal IncCSV As Boolean = False) As Integer
        Get
            Dim DIF As String = UCase(Properties.DefaultIFT)
            If IncCSV Then
                Select Case DIF
                    Case "CSV"
                        Return 2
                    Case Else
                        Return 1
                End Select
            Else
                Return 1
            End If
        End Get
    End Property


    Public ReadOnly Property FilterTextXML(ByVal IncCSV As Boolean) As String
        Get
            If IncCSV Then
                Return ("Spreadsheet|*.xl*;*.xls;*.xla;*.xlt;*.xlm;*.xlc;*.xlw|XML|*.xml|CSV|*.csv")
            Else
                Return ("Spreadsheet|*.xl*;*.xls;*.xla;*.xlt;*.xlm;*.xlc;*.xlw|XML|*.xml")
            End If
        End Get
    End Property


    ''' <summary>
    ''' Matches the pair order in FilterTextXML. For example, DefaultIFT "xml" gives 2 in both
    ''' branches, and "csv" gives 3 only when the CSV pair is present.
    ''' </summary>
    Public ReadOnly Property FilterIndexXML(Optional ByVal IncCSV As Boolean = False) As Integer
        Get
            Dim DIF As String = UCase(Properties.DefaultIFT)
            If IncCSV Then
                Select Case DIF
                    Case "CSV"
                        Return 3
                    Case "XML"
                        Return 2
                    Case Else
                        Return 1
                End Select
            Else
                Select Case DIF
                    Case "XML"
                        Return 2
                    Case Else
                        Return 1
                End Select
            End If
        End Get
    End Property

    Public Sub ResetDatabaseCon(ByVal OPF As String)
        ' The old connection is closed and its lock released before the upgrade and reopen, so the
        ' file is not held while it is changed.
        DataCon.Close()
        Locking.UnlockPRFile(OPF)
        UpgradeDB(False)
        ' The new connection opens Properties.PayrollsFile, whatever file was passed in as OPF.
        DataCon = New LandaVio.DataConnection(Properties.PayrollsFile, "DATA_PASSWORD_PLACEHOLDER")
        ' TestMode is set before Open so the connection opens in the current mode.
        DataCon.TestMode = RTI.TestMode
        DataCon.Open()
    End Sub

    Private Sub MyApplication_Shutdown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shutdown
        Locking.UnlockPRFile("")
    End Sub

    Public Function ValidateRegion() As Boolean
        ValidateRegion = False
        ' The culture name is upper-cased, so "en-GB" matches "EN-GB". Any culture not listed
        ' shows the warning and returns False.
        Select Case UCase(Application.Culture.Name)
            Case "EN-GB", "EN-US", "FR-BE", "FR-FR", "DE-DE", "EN-IE"
                ValidateRegion = True
            Case Else
                MsgBox("The regional settings on this computer are not supported, please change the regional settings to one of the following: " & vbCrLf & "English (United Kingdom), English (United States), English (Ireland), French (France), French (Belgium), German (Germany)", MsgBoxStyle.Exclamation, "Invalid Region")
                ValidateRegion = False
        End Select
    End Function

    Private Sub MyApplication_Startup(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.ApplicationServices.StartupEventArgs) Handles Me.Startup
        Dim AV As String = Application.Info.Version.Major & "." & Application.Info.Version.Minor & "." & Application.Info.Version.Build & "." & Application.Info.Version.Revision
        ' AndAlso stops at the first failing check, so a failed licence skips the upgrade and
        ' region checks. Any failure cancels startup before the main form is created.
        If _IsLicensed(False, AV) AndAlso UpgradeDB(True) AndAlso ValidateRegion() Then
            If RTI.TestMode Then
                Properties.SERVSTAT = "1"
            End If
            Dim Setup As Boolean = False
            Dim BackUp As Boolean = False
            ' Switches are compared in lower case and the loop stops at the first match. If both
            ' are given, whichever comes first wins.
            For Each Args As String In Me.CommandLineArgs
                If Args.ToLower = "/s" Then
                    Setup = True
                    Exit For
                ElseIf Args.ToLower = "/b" Then
                    BackUp = True
                    Exit For
                End If
            Next
            ' If the lock cannot be taken, startup is cancelled without opening the connection.
            If LockPRFile() Then
                DataCon = New LandaVio.DataConnection(Properties.PayrollsFile, "DATA_PASSWORD_PLACEHOLDER")
                DataCon.TestMode = RTI.TestMode
                DataCon.Open()
                SetInitVRID()
                AdvSetting = New AdvSettings("VATPRO1")
                ' Defaults the documents folder under AppDataPath and adds a backslash only if one
                ' is missing. For example, "C:\Data" becomes "C:\Data\UserDocs".
                If Properties.DOCSFolder = "" Then
                    Dim V As String = Properties.AppDataPath
                    If Not V.EndsWith("\") Then V &= "\"
                    Dim A As String = V & "UserDocs"
                    Properties.DOCSFolder = A
                End If
                ' Setup mode shows the dialog modally, releases the lock and cancels startup, so
                ' the main menu never opens.
                If Setup Then
                    frmSetup.ShowDialog()
                    UnlockPRFile("")
                    e.Cancel = True
                ElseIf BackUp Then
                    BackUpOnly(e)
                End If
            Else
                e.Cancel = True
            End If
        Else
            e.Cancel = True
        End If
    End Sub

    ''' <summary>
    ''' The /b run: asks, backs up and ends the start without the main menu.
    ''' </summary>
    Friend Sub BackUpOnly(ByVal e As Microsoft.VisualBasic.ApplicationServices.StartupEventArgs)
        Dim B As New AlnoDor.cBackUp
        B.AppDataPath = Properties.AppDataPath
        B.UserSettings = Properties.UserSettingsFile
        B.AppName = Application.Info.ProductName
        ' DefaultButton2 makes Cancel the default, so pressing Enter does not start a backup.
        Dim Ans As MsgBoxResult = MsgBox("This will create a copy of the sender data and submission files in [" & B.NextLocation & "].", MsgBoxStyle.OkCancel Or MsgBoxStyle.Information Or MsgBoxStyle.DefaultButton2, "   Create Backup")
        If Ans = MsgBoxResult.Ok Then
            ' The connection is closed while the files are copied and reopened afterwards, whether
            ' the backup succeeds or fails.
            Application.DataCon.Close()
            If B.BackUpProcess Then
                MsgBox("Backup [" & B.Location & "] has successfully been created", MsgBoxStyle.Information, "   Create Backup")
            Else
                MsgBox("Failed to create Backup.", MsgBoxStyle.Exclamation, "   Create Backup")
            End If
            Application.DataCon.Open()
        End If
        ' Runs whether or not the user confirmed, so the lock is always released and startup
        ' cancelled.
        UnlockPRFile("")
        e.Cancel = True
    End Sub

    Private Sub MyApplication_UnhandledException(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.ApplicationServices.UnhandledExceptionEventArgs) Handles Me.UnhandledException
        MsgBox(e.Exception.Message, MsgBoxStyle.Exclamation, "   Error Occurred")
        ' Setting ExitApplication to False keeps the application running after the message is
        ' shown.
        e.ExitApplication = False
    End Sub
End Class
End Namespace
