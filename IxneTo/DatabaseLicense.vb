''' <summary>
''' The licence of a network installation (the Licensing/IsDB user setting): besides this computer's
''' own copy, every licence written is kept as a row of a licence database in the data folder, so a
''' computer with none of its own takes the last one written (DownLoadLastLicense) and the online
''' test runs for all of them (PerformCheckTestForAll).
''' </summary>
Public Class DatabaseLicense
    Inherits FileLicense

    Private Tbl As DataTable

    Private ReadOnly Property DBFile As String
        Get
            ' The database sits in the same folder as the Settings.xml of AppRef, so every
            ' computer that reads that data folder sees the same rows.
            Return IO.Path.Combine(IO.Path.GetDirectoryName(URL_SettingsFile(AppRef)), "Licences.xml")
        End Get
    End Property

    Public Overrides Sub OpenCon()
        Tbl = New DataTable("Licence")
        For Each K As String In LicKeys
            Tbl.Columns.Add(K, GetType(String))
        Next
        Tbl.Columns.Add("Written", GetType(Date))
    End Sub

    Public Overrides Sub CloseCon()
        Tbl = Nothing
    End Sub

    ''' <summary>The rows, read afresh from the database file.</summary>
    Private Function Rows() As DataRowCollection
        If Tbl Is Nothing Then OpenCon()
        ' Clearing first keeps a second read from adding the file's rows again; with no file the
        ' table is left empty.
        Tbl.Clear()
        If IO.File.Exists(DBFile) Then Tbl.ReadXml(DBFile)
        Return Tbl.Rows
    End Function

    Private Sub Save()
        IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(DBFile))
        Tbl.WriteXml(DBFile, XmlWriteMode.WriteSchema)
    End Sub

    Private Function Row(ByVal LicNo As String) As DataRow
        For Each R As DataRow In Rows()
            ' An empty licence number never matches a row, so a computer with no key stored finds
            ' nothing to update or delete.
            If LicNo <> "" AndAlso CStr(R("LicenseKey")) = LicNo Then Return R
        Next
        Return Nothing
    End Function

    Public Overrides Sub WriteLicenseDetails(ByVal FullLicNo As String, ByVal LicNo As String, ByVal SerNo As String, ByVal usrNo As String,
                                             ByVal ExpDate As String, ByVal HasExpDate As String, ByVal HasCopied As String, ByVal PinNo As String)
        MyBase.WriteLicenseDetails(FullLicNo, LicNo, SerNo, usrNo, ExpDate, HasExpDate, HasCopied, PinNo)
        ' The key is read back after the base write, so a call with an empty LicNo still files the
        ' row under the key already stored.
        Dim Key As String = Trim(License("LicenseKey"))
        If Key = "" Then Exit Sub
        Dim R As DataRow = Row(Key)
        ' Row has just refilled Tbl from the file, so Save writes the new row together with every
        ' row read.
        If R Is Nothing Then R = Tbl.Rows.Add()
        For Each K As String In LicKeys
            R(K) = License(K)
        Next
        R("Written") = Now
        Save()
    End Sub

    Public Overrides Sub ClearLicenseDetails()
        Dim R As DataRow = Row(Trim(License("LicenseKey")))
        If R IsNot Nothing Then
            ' The row is deleted before the base clear because the key is found through License,
            ' which the base clears.
            R.Delete()
            Save()
        End If
        MyBase.ClearLicenseDetails()
    End Sub

    Public Overrides Sub DownLoadLastLicense(ByRef LicNo As String, ByRef SerNo As String, ByRef FullLicNo As String, ByRef PinNo As String,
                                             ByRef usrNo As String, ByRef expDate As String, ByRef HasExpDate As String)
        Dim Last As DataRow = Nothing
        For Each R As DataRow In Rows()
            ' The row with the latest Written date wins; if two dates are equal, the first one
            ' read stays.
            If Last Is Nothing OrElse CDate(R("Written")) > CDate(Last("Written")) Then Last = R
        Next
        If Last IsNot Nothing Then
            For Each K As String In LicKeys
                License(K) = If(IsDBNull(Last(K)), "", CStr(Last(K)))
            Next
        End If
        ' With no rows, this computer's own licence is left as it is and returned.
        ReadLocalLicense(LicNo, SerNo, FullLicNo, PinNo, usrNo, expDate, HasExpDate)
    End Sub

    Public Overrides Sub PerformCheckTestForAll()
        If LicTest Is Nothing Then Exit Sub
        Dim Changed As Boolean = False
        For Each R As DataRow In Rows()
            Dim V(LicKeys.Length - 1) As String
            For i As Integer = 0 To LicKeys.Length - 1
                ' Column i holds LicKeys(i) because OpenCon adds the columns in that order, with
                ' Written after them.
                V(i) = If(IsDBNull(R(i)), "", CStr(R(i)))
            Next
            ' LicKeys: 0 FullLicenseKey, 1 LicenseKey, 2 serialNo, 4 CurrExpDate, 7 PinNo
            If LicTest(V(7), V(2), V(1), V(0), V(4)) Then
                R("FullLicenseKey") = V(0)
                If V(4) <> "" Then R("CurrExpDate") = V(4) : R("HasGotExpDate") = "1"
                Changed = True
            End If
        Next
        ' The file is rewritten only when at least one licence passed the test.
        If Changed Then Save()
    End Sub

End Class
