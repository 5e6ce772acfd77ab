Imports VATPro

''' <summary>
''' VAT returns and HMRC's data through VAT Pro's API class, as a host calls it behind the licence
''' gate (ApiHost), against the HMRC sandbox and usage-statistics stand-ins. The statistics go where
''' the installed Settings.xml's Servers/Stat points (moved to STANDIN_PORT's stand-in while these
''' tests run when that is set).
''' </summary>
Public Class ApiVATTests
    Implements IDisposable

    Private ReadOnly Saved As Byte() = IO.File.ReadAllBytes(Properties.SettingsFile)
    Private ReadOnly StatURL As String

    Public Sub New()
        Dim X As New Xml.XmlDocument
        X.Load(Properties.SettingsFile)
        Dim N As Xml.XmlNode = X.SelectSingleNode("VATPRO/Servers/Stat")
        If Environment.GetEnvironmentVariable("STANDIN_PORT") IsNot Nothing Then
            N.InnerText = "http://127.0.0.1:" & Environment.GetEnvironmentVariable("STANDIN_PORT") & "/stats/"
            X.Save(Properties.SettingsFile)
        End If
        StatURL = N.InnerText
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        IO.File.WriteAllBytes(Properties.SettingsFile, Saved)
    End Sub

    ''' <summary>
    ''' Submits a return (boxes 1000, 0, 1000, 400, 600, 5000, 2000) of sender AG1; gives ErrCode,
    ''' ErrDesc (empty when sent) and the receipt's correlation id, receipt id, timestamp, processing date, payment
    ''' indicator, form bundle and charge reference.
    ''' </summary>
    Private Shared Function Submit(ByVal Api As ApiHost, ByVal VRN As String, ByVal Key As String, Optional ByVal FromDt As Date = Nothing, Optional ByVal ToDt As Date = Nothing) As String()
        Dim R(8) As String
        Dim Sent As Boolean = Api.SubmitVAT(R(0), R(1), 800, 600, R(2), R(3), R(4), R(5), R(6), R(7), R(8), "Company " & VRN, VRN,
                                              1000, 0, 1000, 400, 600, 5000, 2000, 0, 0, True, "AG1", FromDt, ToDt, Key)
        Assert.Equal(Sent, R(0) = "")
        Return R
    End Function

    Private Shared Function OpenObligations(ByVal Api As ApiHost, ByVal VRN As String) As VATProTypes.Obligation()
        Dim Recs As VATProTypes.Obligation() = Nothing
        Assert.True(Api.RetrieveObligations("", "", 800, 600, Recs, "Company " & VRN, VRN, ExternalSenderRef:="AG1", Status:="O"))
        Return Recs
    End Function

    ' Job: a return for an open obligation is submitted (HMRC's receipt handed back, the usage
    ' statistics sent), and one for a period with no obligation is refused and removed again.
    <Fact>
    Public Sub SubmitVAT_ForAnOpenObligation_AndForAPeriodWithNone()
        Using App As New VATProApp, Api As New ApiHost
            Dim VRN As String = Api.SignedInSender("AG1")
            Dim Open As VATProTypes.Obligation() = OpenObligations(Api, VRN)
            Dim R As String() = Submit(Api, VRN, Open(0).PeriodKey)
            Assert.Equal({"", ""}, R.Take(2))
            Assert.DoesNotContain("", R.Skip(2))
            Assert.Matches("^\d{12}\|XM\d+$", R(7) & "|" & R(8))

            R = Submit(Api, VRN, "", Open(1).Start.AddDays(1), Open(1).End)
            Assert.Equal({"NO_PERIOD", "There is no VAT obligation for that period"}, R.Take(2))
            Dim Rd As OleDb.OleDbDataReader = New OleDb.OleDbCommand("SELECT COUNT(*) FROM VATReturns", Api.Con.DB_Con).ExecuteReader()
            Assert.True(Rd.Read())
            Assert.Equal(1, CInt(Rd(0)))
            Rd.Close()

            Dim Stats As New Xml.XmlDocument
            Stats.Load(StatURL)
            Assert.Equal({"Yes|Yes|:", "No|Yes|NO_PERIOD:No VAT Obligation exists for the period"},
                         Stats.SelectNodes("SubStats/SubStat[TaxOffRef='" & VRN & "']").Cast(Of Xml.XmlNode).Select(
                            Function(S) S("Success").InnerText & "|" & S("TestServer").InnerText & "|" & S("ErrMsg").InnerText))
        End Using
    End Sub

    ' Jobs: obligations, liabilities, payments and returns retrieved into their typed arrays, after
    ' a return sent by its due date (its VAT collected by direct debit).
    <Fact>
    Public Sub RetrieveObligationsLiabilitiesPaymentsAndReturns()
        Using App As New VATProApp, Api As New ApiHost
            Dim VRN As String = Api.SignedInSender("AG1")
            Dim Open As VATProTypes.Obligation() = OpenObligations(Api, VRN)
            Dim Key As String = Open(3).PeriodKey
            Submit(Api, VRN, Key)
            Dim Co As String = "Company " & VRN, E As String = "", D As String = ""

            Dim Obl As VATProTypes.Obligation() = Nothing
            Assert.True(Api.RetrieveObligations(E, D, 800, 600, Obl, Co, VRN, Open(0).Start, Open(3).End, "AG1", "F"))
            Assert.Equal({Key & " F"}, Obl.Select(Function(O) O.PeriodKey & " " & O.Status))
            Assert.False(Api.RetrieveObligations(E, D, 800, 600, Obl, Co, VRN, ExternalSenderRef:="AG1", Status:="F"))
            Assert.Equal("NO_DATES", E)
            Dim Liab As VATProTypes.Liability() = Nothing
            Assert.True(Api.RetrieveLiabilities(E, D, 800, 600, Liab, Co, VRN, Open(0).Start, Today, "AG1"))
            Assert.Equal({"600.00 0.00"}, Liab.Select(Function(L) L.OriginalAmount & " " & L.OutstandingAmount))
            Dim Payt As VATProTypes.Payment() = Nothing
            Assert.True(Api.RetrievePayments(E, D, 800, 600, Payt, Co, VRN, Open(0).Start, Today, "AG1"))
            Assert.Equal({"600.00"}, Payt.Select(Function(P) P.Amount))
            Dim Rets As VATProTypes.VATReturn() = Nothing
            Assert.True(Api.RetrieveVATReturns(E, D, 800, 600, Rets, Co, VRN, "AG1", periodKey:=Key))
            Assert.Equal({Key & " 1000.00 400.00 600.00 5000.00"}, Rets.Select(Function(V) V.periodKey & " " & V.vatDueSales & " " & V.vatReclaimedCurrPeriod & " " & V.netVatDue & " " & V.totalValueSalesExVAT))
        End Using
    End Sub

    ' Job: returns printed by "VRN,periodKey" keys, each on the template its period picks; a key
    ' not of that form, or of no return, prints nothing.
    <Fact>
    Public Sub PrintVATReturns_ByKey_AndBadKeysRefused()
        Using App As New VATProApp, Api As New ApiHost
            Dim Reg As Long = App.AddVATReg("123456782", "Alpha Ltd")
            For Each P In {New With {.End = #3/31/2021#, .Key = "21A1"}, New With {.End = #3/31/2024#, .Key = "24A1"}}
                Dim R As LandaVio.VATReturn = VATRetScreenTests.AddReturn(Reg, P.End, P.End.AddMonths(1), 1000D, 400D)
                R.PeriodKey = P.Key
                Global.VATPro.My.MyProject.Application.DataCon.SaveVATRet(R, False)
            Next
            Dim E As String = "", D As String = ""
            Dim Printed As String() = TestData.Printed("VAT Return 123456782*.pdf", Sub() Assert.True(Api.PrintVATReturns(E, D, {"123456782,21A1", "123456782,24A1"}))).
                Select(Function(F) IO.File.ReadAllText(F, Text.Encoding.GetEncoding(1252))).ToArray
            Assert.Equal(2, Printed.Length)
            Assert.All(Printed, Sub(T) Assert.Contains("(£600.00) Tj", T))
            Assert.Equal({False, True}, Printed.Select(Function(T) T.Contains("acquisitions of goods made in Northern")))

            Assert.False(Api.PrintVATReturns(E, D, {"123456782,24A1", "123456782"}))
            Assert.Equal("PRT_INVALID_KEY", E)
            Assert.False(Api.PrintVATReturns(E, D, {"123456782,23A4"}))
            Assert.Equal("PRT_NORET", E)
        End Using
    End Sub
End Class
