Imports System.Data.OleDb

''' <summary>
''' Data the tests share.
''' </summary>
Public Module TestData

    ''' <summary>
    ''' Makes "VAT Pro.mdb" in a new temporary folder from Blank VAT Pro.sql, as the install step
    ''' makes the blank database, and returns its path.
    ''' </summary>
    Public Function BlankDatabase() As String
        Dim Folder As String = IO.Path.Combine(IO.Path.GetTempPath(), "VATProTests", Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(Folder)
        Dim Db As String = IO.Path.Combine(Folder, "VAT Pro.mdb")
        IO.File.WriteAllBytes(Db, {})
        Dim Con As New OleDbConnection("Provider=Microsoft.Jet.Oledb.4.0;Data Source=" & Db)
        Con.Open()
        Call New OleDbCommand(IO.File.ReadAllText(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Blank VAT Pro.sql")), Con).ExecuteNonQuery()
        Con.Close()
        Return Db
    End Function

    ''' <summary>
    ''' The printouts (PDFs in Printouts under the data folder) named like Pattern that Print
    ''' writes, in name order; the folder is shared, so older ones are left out.
    ''' </summary>
    Public Function Printed(ByVal Pattern As String, ByVal Print As Action) As String()
        Dim Folder As String = IO.Path.Combine(Global.VATPro.Properties.AppDataPath, "Printouts")
        Dim Old = If(IO.Directory.Exists(Folder), IO.Directory.GetFiles(Folder, Pattern), {}).ToDictionary(Function(P) P, Function(P) IO.File.GetLastWriteTimeUtc(P))
        Print()
        Return IO.Directory.GetFiles(Folder, Pattern).Where(Function(P) Not Old.ContainsKey(P) OrElse IO.File.GetLastWriteTimeUtc(P) <> Old(P)).OrderBy(Function(P) P).ToArray
    End Function

End Module
