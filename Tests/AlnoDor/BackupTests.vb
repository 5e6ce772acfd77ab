Imports System.IO
Imports AlnoDor

Public Class BackupTests

    ' A data folder laid out as the program's: settings (backup root and documents folder set),
    ' the data file, the mappings and one document.
    Friend Shared Function NewDataFolder() As String
        Dim D As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(D & "/Settings/xml")
        Directory.CreateDirectory(D & "/Settings/Database")
        Directory.CreateDirectory(D & "/UserDocs/Returns")
        File.WriteAllText(D & "/Settings/xml/UserSettings.xml", "<VATPRO><Locations><Backup>" & D & "\Backups\</Backup></Locations><Folders><DOCS>" & D & "\UserDocs</DOCS></Folders></VATPRO>")
        File.WriteAllText(D & "/Settings/xml/Mappings.xml", "<Mappings />")
        File.WriteAllText(D & "/Settings/Database/VAT Pro.mdb", "data")
        File.WriteAllText(D & "/UserDocs/Returns/VR1.xml", "<VR />")
        Return D
    End Function

    ' As Tools > Backup sets it up.
    Friend Shared Function NewBackUp(D As String) As cBackUp
        Dim B As New cBackUp
        B.AppDataPath = D
        B.UserSettings = D & "\Settings\xml\UserSettings.xml"
        B.AppName = "VAT Pro"
        B.MappingFile = D & "\Settings\xml\Mappings.xml"
        Return B
    End Function

    <Fact>
    Public Sub Backup_CopiesDataFileSettingsMappingsAndDocumentsIntoTheNextLocation()
        Dim D As String = NewDataFolder()
        Dim Name As String = "VAT Pro " & Format(Now, "yyyy-MM-dd")
        Dim B As cBackUp = NewBackUp(D)
        Assert.Equal(D & "\Backups\" & Name, B.NextLocation)
        Assert.True(B.BackUpProcess())
        Assert.Equal(D & "\Backups\" & Name, B.Location)
        Dim L As String = D & "/Backups/" & Name
        Assert.Equal("data", File.ReadAllText(L & "/VAT Pro.mdb"))
        Assert.True(File.Exists(L & "/UserSettings.xml"))
        Assert.True(File.Exists(L & "/Mappings.xml"))
        Assert.Equal("<VR />", File.ReadAllText(L & "/Documents/Returns/VR1.xml"))

        ' A second backup, as the /b start runs it (no mapping file), goes to the next location.
        B = NewBackUp(D)
        B.MappingFile = Nothing
        Assert.Equal(D & "\Backups\" & Name & " 01", B.NextLocation)
        Assert.True(B.BackUpProcess())
        Assert.True(File.Exists(L & " 01/VAT Pro.mdb"))
        Assert.False(File.Exists(L & " 01/Mappings.xml"))

        ' A backup folder whose name holds a dollar sign, as an administrative share's does, is
        ' used as it is: its Documents folder is made there and nowhere else.
        Dim US As String = D & "/Settings/xml/UserSettings.xml"
        File.WriteAllText(US, File.ReadAllText(US).Replace("\Backups\", "\Admin$\"))
        Assert.True(NewBackUp(D).BackUpProcess())
        Assert.True(File.Exists(D & "/Admin$/" & Name & "/Documents/Returns/VR1.xml"))
        Assert.False(Directory.Exists(D & "/Admin"))
    End Sub

    <Fact>
    Public Sub NextLocation_CountsOnFromTheHighestNumberedFolderOfTheDay()
        Dim D As String = NewDataFolder()
        Dim Dt As String = Format(Now, "yyyy-MM-dd")
        Directory.CreateDirectory(D & "/Backups/VAT Pro " & Dt & " 03")
        Directory.CreateDirectory(D & "/Backups/VAT Pro " & Dt & " old")
        Dim B As cBackUp = NewBackUp(D)
        ' The plain first folder of the day is missing, so that name is still free.
        Assert.Equal(D & "\Backups\VAT Pro " & Dt, B.NextLocation)
        Directory.CreateDirectory(D & "/Backups/VAT Pro " & Dt)
        Assert.Equal(D & "\Backups\VAT Pro " & Dt & " 04", B.NextLocation)
        ' With no application name the folder is the date alone.
        B.AppName = ""
        Assert.Equal(D & "\Backups\" & Dt, B.NextLocation)
        ' With no backup folder set the fixed default is used.
        File.WriteAllText(D & "/Settings/xml/UserSettings.xml", "<VATPRO />")
        Assert.Equal("C:\VAT Backup\" & Dt, B.NextLocation)
    End Sub

End Class
