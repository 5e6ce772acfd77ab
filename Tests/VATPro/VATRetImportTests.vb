Imports VATPro

''' <summary>
''' Import VAT Returns on the VAT Returns screen: returns from a spreadsheet, a CSV file and an XML
''' return file.
''' </summary>
Public Class VATRetImportTests

    Private Shared ReadOnly Headers As String() = {"VAT Registration No", "Period Start Date", "Period End Date", "Return Due Date",
                                                   "Box 1", "Box 2", "Box 3", "Box 4", "Box 5", "Box 6", "Box 7", "Box 8", "Box 9"}

    Private Shared Function Import(S As scrVATRets, File As String) As String
        Return Run(Sub() S.ImpRetBtn.PerformClick(), ChooseFile(File), Press("MessageBoxForm", "OK")).Single()
    End Function

    ' Job: returns come in from a spreadsheet, a CSV file and an XML return and are listed.
    <Fact>
    Public Sub ImportReturns_FromASpreadsheetACsvAndAnXmlFile()
        Using App As New VATProApp
            App.AddVATReg("123456782", "Alpha Ltd")
            App.AddVATReg("987654321", "Beta Ltd")
            Dim F As New lstVATRets
            F.Show()
            Dim S As scrVATRets = F.ScrVATRets1

            ' The spreadsheet as the VAT Return Import template lays it out: one return a column.
            Dim Cols As String()() = {Headers,
                    New String() {"123456782", "2024-01-01", "2024-03-31", "2024-05-07", "1000", "0", "1000", "400", "600", "5000", "2000", "0", "0"},
                    New String() {"987654321", "2024-01-01", "2024-03-31", "2024-05-07", "100", "0", "100", "300", "200", "500", "1500", "0", "0"}}
            Assert.Contains("2 records have been imported", Import(S, SnPImportTests.MakeFile("Returns.xlsx",
                    Enumerable.Range(0, Headers.Length).Select(Function(R) Cols.Select(Function(C) C(R)).ToArray()).ToArray())))
            ' With the processing function "data in rows" on, one return a row.
            Global.VATPro.My.MyProject.Application.DataCon.SetProcFuncEnabled("DATAROWS", True)
            Assert.Contains("1 record has been imported", Import(S, SnPImportTests.MakeFile("Returns.csv", Headers,
                    {"123 456 782", "2024-04-01", "2024-06-30", "2024-08-07", "250.50", "0", "250.50", "50.25", "200.25", "1250", "250", "0", "0"})))
            Dim X As String = SnPImportTests.MakeFile("Return.xml", {""})
            IO.File.WriteAllText(X, "<GovTalkMessage xmlns=""http://www.govtalk.gov.uk/CM/envelope""><Body><IRenvelope xmlns=""http://www.govtalk.gov.uk/taxation/vat/vatdeclaration/2"">" &
                "<IRheader><Keys><Key Type=""VATRegNo"">987654321</Key></Keys><PeriodStart>2024-04-01</PeriodStart><PeriodEnd>2024-06-30</PeriodEnd></IRheader>" &
                "<VATDeclarationRequest><VATDueOnOutputs>80.00</VATDueOnOutputs><VATDueOnECAcquisitions>0.00</VATDueOnECAcquisitions><TotalVAT>80.00</TotalVAT>" &
                "<VATReclaimedOnInputs>20.00</VATReclaimedOnInputs><NetVAT>60.00</NetVAT><NetSalesAndOutputs>400</NetSalesAndOutputs>" &
                "<NetPurchasesAndInputs>100</NetPurchasesAndInputs><NetECSupplies>0</NetECSupplies><NetECAcquisitions>0</NetECAcquisitions></VATDeclarationRequest>" &
                "</IRenvelope></Body></GovTalkMessage>")
            Assert.Contains("1 record has been imported", Import(S, X))

            Assert.Equal({"123 4567 82|Alpha Ltd|30/06/2024|07/08/2024|£200.25|",
                          "123 4567 82|Alpha Ltd|31/03/2024|07/05/2024|£600.00|",
                          "987 6543 21|Beta Ltd|30/06/2024||£60.00|",
                          "987 6543 21|Beta Ltd|31/03/2024|07/05/2024||£200.00"}, Rows(S.lvVATRets))
            ' With "header not in the first row" on, one return on a labelled sheet below a title,
            ' its due date read as a date.
            Global.VATPro.My.MyProject.Application.DataCon.SetProcFuncEnabled("DATAROWS", False)
            Global.VATPro.My.MyProject.Application.DataCon.SetProcFuncEnabled("NOT1ST", True)
            Dim Sheet As String()() = {New String() {"Quarterly return"}}.Concat(Headers.Zip(
                {"987654321", "2024-07-01", "2024-09-30", "2024-11-07", "80", "0", "80", "20", "60", "400", "100", "0", "0"},
                Function(H, V) New String() {H, V})).ToArray()
            Assert.Contains("1 record has been imported", Import(S, SnPImportTests.MakeFile("Return.xlsx", Sheet)))
            Assert.Contains("987 6543 21|Beta Ltd|30/09/2024|07/11/2024|£60.00|", Rows(S.lvVATRets))
            F.Close()
        End Using
    End Sub
End Class
