Imports VATPro

''' <summary>
''' The program behind the licence gate: what MyApplication_Startup does once the licence check has
''' passed, on a blank data file in a temporary folder. That file is made the alternative data
''' file, locked and opened, and the advanced settings are read, as at start. The settings files
''' stay where the program keeps them (the machine's VAT Pro settings folder); Dispose closes the
''' data file, releases the lock and puts the user settings back as they were.
''' </summary>
Public Class VATProApp
    Implements IDisposable

    Public ReadOnly DataFile As String
    Public ReadOnly DocsFolder As String
    Private ReadOnly SavedSettings As Byte()
    Private ReadOnly SavedMappings As Byte()

    Public Sub New()
        ' The application framework runs the program as the Windows user (its lock records the name).
        Threading.Thread.CurrentPrincipal = New Security.Principal.WindowsPrincipal(Security.Principal.WindowsIdentity.GetCurrent())
        IO.Directory.CreateDirectory(Properties.xmlPath)
        If IO.File.Exists(Properties.UserSettingsFile) Then
            SavedSettings = IO.File.ReadAllBytes(Properties.UserSettingsFile)
        Else
            IO.File.WriteAllText(Properties.UserSettingsFile, "<VATPRO />")
        End If
        ' Column-mapping profiles start empty, as installed, and are put back afterwards.
        If IO.File.Exists(Properties.xmlPath & "Mappings.xml") Then SavedMappings = IO.File.ReadAllBytes(Properties.xmlPath & "Mappings.xml")
        IO.File.WriteAllText(Properties.xmlPath & "Mappings.xml", "<mappings />")
        DataFile = TestData.BlankDatabase()
        DocsFolder = IO.Path.Combine(IO.Path.GetDirectoryName(DataFile), "UserDocs")
        Properties.SetAltSendersLoc("Alt", DataFile)
        Properties.DOCSFolder = DocsFolder
        If Not Locking.LockPRFile() Then Throw New Exception("The data file could not be locked.")
        ' The licence numbers the HMRC calls send (hashed) are left blank, as the check starts them.
        Licensing.LicNo = "" : Licensing.SerNo = "" : Licensing.PinNo = ""
        With Global.VATPro.My.MyProject.Application
            .DataCon = New LandaVio.DataConnection(Properties.PayrollsFile, "DATA_PASSWORD_PLACEHOLDER")
            .DataCon.TestMode = RTI.TestMode
            .DataCon.Open()
            LoadedVR.SetInitVRID()
            .AdvSetting = New AdvSettings("VATPRO1")
        End With
    End Sub

    ''' <summary>
    ''' Saves a VAT registration with this number and company name, as the registrations form does.
    ''' </summary>
    Public Function AddVATReg(ByVal VRN As String, ByVal CompanyName As String) As Long
        Dim VR As New LandaVio.VATReg(RTI.TestMode)
        VR.VRN = VRN
        VR.CompanyName = CompanyName
        Global.VATPro.My.MyProject.Application.DataCon.SaveVATReg(VR, False)
        Return VR.ID
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Locking.UnlockPRFile()
        Global.VATPro.My.MyProject.Application.DataCon.Close()
        LoadedVR.SelectedVRID = 0 : LoadedVR.SelectedVRN = "" : LoadedVR.SelectedName = ""
        If SavedMappings IsNot Nothing Then IO.File.WriteAllBytes(Properties.xmlPath & "Mappings.xml", SavedMappings)
        If SavedSettings Is Nothing Then
            IO.File.Delete(Properties.UserSettingsFile)
        Else
            IO.File.WriteAllBytes(Properties.UserSettingsFile, SavedSettings)
        End If
    End Sub
End Class

''' <summary>
''' The program's open data file (My.Application.DataCon), which the screens under test use.
''' </summary>
Public Module ProgramData
    Public ReadOnly Property Con As LandaVio.DataConnection
        Get
            Return Global.VATPro.My.MyProject.Application.DataCon
        End Get
    End Property
End Module
