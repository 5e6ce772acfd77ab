Imports System.Data.OleDb
Imports System.IO
Imports DalnoRio
Imports LandaVio

''' <summary>
''' The data file's start-up jobs, through the Converter as MiscFunctions.UpgradeDB runs it, in a
''' temporary data folder holding the user settings and the blank database.
''' </summary>
Public Class ConverterTests

    ''' <summary>
    ''' Amounts and the VRN that the tests plant are encrypted with this. After an upgrade, its
    ''' DecryptString reads the stored sale VAT as "2050", so the converter writes with the same key
    ''' that this reads with.
    ''' </summary>
    Private Shared ReadOnly Enc As New Encryptor("ENCRYPTION_KEY_PLACEHOLDER")

    ' The version-1 data file, one statement at a time as Jet takes them.
    Private Shared ReadOnly V1 As String() = {
        "CREATE TABLE [Version] ([Number] LONG);",
        "CREATE TABLE DataInitialised ([IsInit] BIT);",
        "CREATE TABLE AddIns ([aiID] COUNTER PRIMARY KEY, [addInRef] TEXT(255));",
        "CREATE TABLE Senders ([sndrID] COUNTER PRIMARY KEY, [SenderName] TEXT(255), [HMRCAuth] BIT, [EncSenderPassword] TEXT(255), [EncSenderID] TEXT(255), [EncSenderType] TEXT(255), [EncAccessToken] MEMO, [EncRefreshToken] MEMO, [EncExpDateUTC] TEXT(255));",
        "CREATE TABLE VatRegs ([vrID] COUNTER PRIMARY KEY, [CompanyName] TEXT(255), [EncContactTtl] TEXT(255), [EncContactFore1] TEXT(255), [EncContactFore2] TEXT(255), [EncContactSur] TEXT(255), [EnccontactTelNo] TEXT(255), [EncCompanyAddress1] TEXT(255), [EncCompanyAddress2] TEXT(255), [EncCompanyAddress3] TEXT(255), [EncCompanyAddress4] TEXT(255), [EncCompanyPostcode] TEXT(255), [EncBranchCode] TEXT(255), [EncBranchPostCode] TEXT(255), [VRN] TEXT(50), [ImpFileLoc] TEXT(255), [DoNotSubmit] TEXT(50), [encPrincPlaceOfBus] TEXT(255), [flatRate] BIT, [cashAcc] BIT, [retailSchm] BIT, [marginSchm] BIT, [partialExmpt] BIT, [goldSpecAccShm] BIT, [sndrID] LONG);",
        "CREATE TABLE VATReturns ([vatRetID] COUNTER PRIMARY KEY, [vatRegistrationID] LONG, [periodStartDate] DATE, [periodEndDate] DATE, [returnDueDate] DATE, [encnotes] MEMO, [encVATSales] TEXT(255), [encVATAquisitions] TEXT(255), [encVATTotal] TEXT(255), [encVATPurchases] TEXT(255), [encVATNet] TEXT(255), [enctotalSales] TEXT(255), [enctotalPurchases] TEXT(255), [enctotalSupplies] TEXT(255), [enctotalAquisitions] TEXT(255), [encAdjVATSales] TEXT(255), [encAdjVATPurchases] TEXT(255), [encAdjTotalSales] TEXT(255), [encAdjTotalPurchases] TEXT(255), [encActVATSales] TEXT(255), [encActVATPurchases] TEXT(255), [encActTotalSales] TEXT(255), [encActTotalPurchases] TEXT(255), [submittedDate] DATE, [calcVatTots] BIT, [IsSubmitted] BIT, [processingDate] DATE, [PaymentIndicator] TEXT(50), [formBundleNumber] TEXT(50), [chargeRefNumber] TEXT(50), [PeriodKey] TEXT(50), [Status] TEXT(50));",
        "CREATE TABLE Sales ([salesID] COUNTER PRIMARY KEY, [vatRegID] LONG, [vatRetID] LONG, [InvoiceNo] TEXT(255), [encsalesDesc] MEMO, [invDate] DATE, [encnetAmt] TEXT(255), [encvatAmt] TEXT(255), [encgrossAmt] TEXT(255), [vatRate] DOUBLE, [encsalesNotes] MEMO, [toECMbrState] BIT);",
        "CREATE TABLE Purchases ([purchaseID] COUNTER PRIMARY KEY, [vatRegID] LONG, [vatRetID] LONG, [InvoiceNo] TEXT(255), [encpurchaseDesc] MEMO, [invDate] DATE, [encnetAmt] TEXT(255), [encgrossAmt] TEXT(255), [vatRate] DOUBLE, [encpurchaseNotes] MEMO, [toECMbrState] BIT, [encRecVAT] TEXT(255), [encNonRecVAT] TEXT(255), [OverSeasServTxn] BIT);",
        "INSERT INTO [Version] ([Number]) VALUES (1);"}

    ' A data folder as the install step lays it out: the user settings and the blank database.
    Private Shared Function NewDataFolder(Optional Senders As String = "<Senders Type=""Std"" />") As String
        ' Each call makes its own randomly named folder under the temp path, so no two tests share
        ' a data file or settings file.
        Dim D As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(D & "/Settings/xml")
        Directory.CreateDirectory(D & "/Settings/Database")
        ' Senders becomes the Locations element; the default names the standard location. Any
        ' "{D}" in it is replaced by the folder path, so a test can point an alternative location
        ' inside its own folder, e.g. "{D}/Clients.mdb".
        File.WriteAllText(D & "/Settings/xml/usersettings.xml", "<VATPRO><Locations>" & Senders.Replace("{D}", D) & "</Locations></VATPRO>")
        ' Only the blank copy is laid down. Whether "VAT Pro.mdb" exists is up to the test: the
        ' first-start test leaves it for the converter to make, and the others write their own.
        File.Copy(TestData.BlankDatabase(), D & "/Settings/Database/Blank VAT Pro.mdb")
        Return D
    End Function

    ' As MiscFunctions.UpgradeDB(True) runs it at every start.
    Private Shared Function Start(D As String) As Boolean
        ' Begin's result is what the tests assert. It is True after a start that went through and
        ' False when the data file is refused, as for version 22.
        Return New Converter(D, False, "CONVERTER_KEY_PLACEHOLDER").Begin()
    End Function

    ' As the start then opens the data file.
    Private Shared Function Open(Db As String) As DataConnection
        ' Opened with the program's password, after Start has run, to read the data back through
        ' the program's own decryption and pence-to-pounds handling.
        Dim Con As New DataConnection(Db, "DATA_PASSWORD_PLACEHOLDER")
        Con.Open()
        Return Con
    End Function

    ''' <summary>
    ''' Reads and writes the file below the program's layer, so tests can build old files and see
    ''' raw stored values. It returns the first column of the first row as text, or "" when there is
    ''' no row or the statement is not a SELECT.
    ''' </summary>
    Private Shared Function Query(Db As String, Sql As String, ParamArray P() As String) As String
        Dim Con As New OleDbConnection("Provider=Microsoft.Jet.Oledb.4.0;Data Source=" & Db)
        Con.Open()
        Dim Cmd As New OleDbCommand(Sql, Con)
        ' OleDb binds "?" markers by position, so values must come in the order the statement
        ' names their columns; the "?" name given here plays no part.
        For Each V As String In P
            Cmd.Parameters.AddWithValue("?", V)
        Next
        Dim RV As String = ""
        ' The test is case-sensitive, so only statements written with an upper-case SELECT go
        ' through the reader. CREATE, INSERT and UPDATE run as non-queries.
        If Sql.StartsWith("SELECT") Then
            Dim DR As OleDbDataReader = Cmd.ExecuteReader()
            ' Concatenating onto "" turns a database null into an empty string rather than an
            ' error.
            If DR.Read() Then RV = "" & DR(0)
            DR.Close()
        Else
            Cmd.ExecuteNonQuery()
        End If
        ' The connection is closed on every call, so nothing of the test's stays open on the file
        ' when Start or Open runs next.
        Con.Close()
        Return RV
    End Function

    ' Runs A, answers the message box it shows and returns the box's title.
    Private Shared Function MsgBoxTitle(A As Action) As String
        ' The Windows Forms timer ticks on this thread's message loop. The message box's modal
        ' loop keeps pumping it, so a tick can find and close the box while A is still blocked
        ' inside it.
        Dim Title As String = Nothing
        Dim T As New Timer With {.Interval = 50}
        AddHandler T.Tick, Sub()
                               ' The box is found among the open forms by its type name; if no
                               ' such form is open, the tick does nothing and waits for the next
                               ' one.
                               Dim F As Form = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(X) X.GetType.Name.Contains("MessageBox"))
                               If F Is Nothing Then Exit Sub
                               ' Stopped before the box is closed, so a single box is answered
                               ' only once and its title is not overwritten by a later tick.
                               T.Stop()
                               Title = F.Text
                               F.Close()
                           End Sub
        T.Start()
        A()
        ' Stops the timer when A shows no box; Title then stays Nothing.
        T.Stop()
        Return Title
    End Function

    <Fact>
    Public Sub FirstStart_MakesTheDataFileFromTheBlankCopyAndTheProgramOpensIt()
        Dim D As String = NewDataFolder()
        Assert.True(Start(D))
        Dim Db As String = D & "/Settings/Database/VAT Pro.mdb"
        Assert.Equal("21", Query(Db, "SELECT MAX(Number) FROM Version"))
        Dim Con As DataConnection = Open(Db)
        Assert.Equal(0L, Con.GetNoVatRegRecs())
        Con.Close()
    End Sub

    <Fact>
    Public Sub Version1DataFile_IsUpgradedStepByStepTo21WithAmountsTurnedIntoPence()
        Dim D As String = NewDataFolder()
        Dim Db As String = D & "/Settings/Database/VAT Pro.mdb"
        ' Starts from an empty file at the data file's path; V1's statements then lay the
        ' version-1 tables into it.
        File.WriteAllBytes(Db, {})
        For Each S As String In V1
            Query(Db, S)
        Next
        ' Version 1 kept the amounts in pounds.
        Query(Db, "INSERT INTO Sales (vatRegID, InvoiceNo, encnetAmt, encvatAmt, encgrossAmt) VALUES (1, 'S1', ?, ?, ?)", Enc.EncryptString("100"), Enc.EncryptString("20.5"), Enc.EncryptString("120.50"))
        ' A credit note keeps its minus sign.
        Query(Db, "INSERT INTO Sales (vatRegID, InvoiceNo, encnetAmt, encvatAmt, encgrossAmt) VALUES (1, 'S2', ?, ?, ?)", Enc.EncryptString("-100"), Enc.EncryptString("-20.5"), Enc.EncryptString("-120.50"))
        Query(Db, "INSERT INTO Purchases (vatRegID, InvoiceNo, encnetAmt, encgrossAmt, encRecVAT) VALUES (1, 'P1', ?, ?, ?)", Enc.EncryptString("50"), Enc.EncryptString("60"), Enc.EncryptString("10"))
        Query(Db, "INSERT INTO VATReturns (vatRegistrationID, encVATSales, encVATNet) VALUES (1, ?, ?)", Enc.EncryptString("20.5"), Enc.EncryptString("1,234.56"))
        ' The upgrade walks every version from 1 to 21 in one start, so the pounds-to-pence step
        ' runs exactly once on these rows.
        Assert.True(Start(D))

        Assert.Equal("21", Query(Db, "SELECT MAX(Number) FROM Version"))
        ' The stored VAT "20.5" pounds becomes 20.5 × 100 = 2050 pence, still encrypted.
        Assert.Equal("2050", Enc.DecryptString(Query(Db, "SELECT encvatAmt FROM Sales")))
        ' TxnCodes is not among V1's tables, so a non-zero count shows that a step in the upgrade
        ' created and filled it.
        Assert.NotEqual("0", Query(Db, "SELECT COUNT(*) FROM TxnCodes"))
        ' A later start finds version 21 and leaves the amounts alone.
        Assert.True(Start(D))
        Dim Con As DataConnection = Open(Db)
        Dim Sl As LandaVio.Sales = Con.GetSales(1)
        ' DataConnection turns pence back into pounds: 2050 → 20.5 and 12050 → 120.5. The credit
        ' note's -2050 comes back as -20.5.
        Assert.Equal({100D, 20.5D, 120.5D}, {Sl.netAmt, Sl.vatAmt, Sl.grossAmt})
        Sl = Con.GetSales(2)
        Assert.Equal({-100D, -20.5D, -120.5D}, {Sl.netAmt, Sl.vatAmt, Sl.grossAmt})
        Dim P As LandaVio.Purchases = Con.GetPurchases(1)
        ' NonRecVAT was never written in version 1, so it reads back as 0.
        Assert.Equal({50D, 60D, 10D, 0D}, {P.netAmt, P.grossAmt, P.RecVAT, P.NonRecVAT})
        Dim R As VATReturn = Con.GetVatRet(1)
        ' "1,234.56" with a thousands separator survives the conversion as 123456 pence, read back
        ' as 1234.56.
        Assert.Equal({20.5D, 1234.56D}, {R.VATSales, R.VATNet})
        Con.Close()
    End Sub

    <Fact>
    Public Sub DataFileAbove21_IsRefusedAsInvalidVersion()
        Dim D As String = NewDataFolder()
        Dim Db As String = D & "/Settings/Database/VAT Pro.mdb"
        File.Copy(D & "/Settings/Database/Blank VAT Pro.mdb", Db)
        ' 22 is above the newest version the converter knows.
        Query(Db, "UPDATE Version SET [Number]=22")
        ' The start fails and shows a box titled "Invalid Version". MsgBoxTitle answers the box,
        ' so the test does not hang on it.
        Assert.Equal("Invalid Version", MsgBoxTitle(Sub() Assert.False(Start(D))))
        ' A refused file is left at its own version, not rewritten.
        Assert.Equal("22", Query(Db, "SELECT MAX(Number) FROM Version"))
    End Sub

    <Fact>
    Public Sub OldSendersXml_IsImportedOnceIntoSendersAndVatRegs()
        Dim D As String = NewDataFolder()
        ' The first sender uses plain elements, and its DoNotSubmit element holding the text
        ' "DoNotSubmit" must end as True. The second has only an encrypted VRN element.
        File.WriteAllText(D & "/Settings/xml/Senders.xml", "<Senders><Sender><SenderName>Acme Ltd</SenderName><senderType>Agent</senderType>" &
                          "<VRN>123456789</VRN><ContactSur>Smith</ContactSur><DoNotSubmit>DoNotSubmit</DoNotSubmit></Sender>" &
                          "<Sender><SenderName>Bolt plc</SenderName><EncVRN>" & Enc.EncryptString("987654321") & "</EncVRN></Sender></Senders>")
        Assert.True(Start(D))
        ' The second start must not import Senders.xml again; the count of 2 below would be 4 if
        ' it did.
        Assert.True(Start(D))
        Dim Con As DataConnection = Open(D & "/Settings/Database/VAT Pro.mdb")
        Assert.Equal(2L, Con.GetNoVatRegRecs())
        Dim A As VATReg = Con.GetVATReg(Con.GetvrIDforVRN("123456789"))
        Assert.Equal({"Acme Ltd", "Smith"}, {A.CompanyName, A.ContactSur})
        Assert.True(A.DoNotSubmit)
        ' The registration keeps its sender's id as text; CLng turns it back for the lookup.
        Dim S As SenderRec = Con.GetSenderRec(CLng(A.sndrID))
        Assert.Equal({"Acme Ltd", "Agent"}, {S.SenderName, S.SenderType})
        ' An encrypted element is read through its decrypted text.
        Assert.Equal("Bolt plc", Con.GetVATReg(Con.GetvrIDforVRN("987654321")).CompanyName)
        Con.Close()
    End Sub

    <Fact>
    Public Sub AlternativeLocation_UpgradesAnMdbAndConvertsAnXmlIntoASiblingMdb()
        ' The Alt setting names a file that does not exist yet.
        Dim D As String = NewDataFolder("<Senders Type=""Alt"">{D}/Clients.mdb</Senders>")
        Assert.True(Start(D))
        ' Start makes the named file at version 21.
        Assert.Equal("21", Query(D & "/Clients.mdb", "SELECT MAX(Number) FROM Version"))
        ' The standard data file is not made when an alternative location is set.
        Assert.False(File.Exists(D & "/Settings/Database/VAT Pro.mdb"))

        ' An old XML data file is converted into the .mdb beside it, which the setting then names.
        File.WriteAllText(D & "/Settings/xml/usersettings.xml", "<VATPRO><Locations><Senders Type=""Alt"">" & D & "/Old.xml</Senders></Locations></VATPRO>")
        File.WriteAllText(D & "/Old.xml", "<Senders><Sender><SenderName>Acme Ltd</SenderName><VRN>123456789</VRN></Sender></Senders>")
        Assert.True(Start(D))
        Dim Con As DataConnection = Open(D & "/Old.mdb")
        Assert.Equal(1L, Con.GetNoVatRegRecs())
        Con.Close()
        Dim X As New Xml.XmlDocument
        X.Load(D & "/Settings/xml/usersettings.xml")
        Assert.Equal(D & "/Old.mdb", X.SelectSingleNode("VATPRO/Locations/Senders").InnerText)
    End Sub

End Class
