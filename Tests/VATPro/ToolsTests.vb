Imports VATPro

''' <summary>
''' The main menu's Tools: quick start and removing imported data.
''' </summary>
Public Class ToolsTests

    ' Quick Start opens its template as a new document; imported blank it asks for the
    ' information, filled in it saves the sender with its registration linked.
    <Fact>
    Public Sub QuickStart_LoadsASenderAndItsRegistrationFromTheTemplate()
        Using App As New VATProApp
            Dim F As mainMenu = Global.VATPro.My.MyProject.Forms.mainMenu
            F.Show()
            Dim Msgs As List(Of String) = Run(Sub() F.VATRegAndSenderRecordsQuickStartToolStripMenuItem.PerformClick(),
                Answer("QSMenu", Sub(D)
                                     Click(D, "Import Data")
                                     Dim WB As Microsoft.Office.Interop.Excel.Workbook = New Microsoft.Office.Interop.Excel.Application().Workbooks.Open(IO.Directory.GetFiles(App.DocsFolder, "QS-*.xls").Single())
                                     Dim WS As Microsoft.Office.Interop.Excel.Worksheet = WB.Worksheets(1)
                                     ' A registration with no sender name is saved, and the information is still asked for.
                                     WS.Cells(3, 2) = "987654321" : WS.Cells(4, 2) = "Beta Ltd"
                                     WB.Save()
                                     Click(D, "Import Data")
                                     WS.Cells(3, 2) = "123 456 782" : WS.Cells(4, 2) = "Acme Ltd" : WS.Cells(5, 2) = "Agent One"
                                     WB.Save()
                                     Click(D, "Import Data")
                                 End Sub),
                Press("MessageBoxForm", "OK"), Press("MessageBoxForm", "OK"))
            Assert.Equal(Enumerable.Repeat("   Import Data: Please enter the required information into the spreadsheet and try again.", 2), Msgs)
            Assert.Equal("Beta Ltd", Con.GetVATReg(Con.GetvrIDforVRN("987654321")).CompanyName)
            Dim R As LandaVio.VATReg = Con.GetVATReg(Con.GetvrIDforVRN("123456782"))
            Assert.Equal("Acme Ltd", R.CompanyName)
            Assert.Equal(Con.GetSndrIDForSenderName("Agent One"), CLng(R.sndrID))
            Assert.True(F.VATProcessingToolStripMenuItem.Enabled)
            F.Close()
        End Using
    End Sub

    ' Remove Imported Data lists the imports and removes the chosen one with its rows.
    <Fact>
    Public Sub RemoveImportedData_RemovesTheImportAndItsRows()
        Using App As New VATProApp
            Dim Imp As Long = Con.CreateImportRec("Sales.xls", "SALES")
            Dim S As New LandaVio.Sales With {.vatRegID = App.AddVATReg("123456782", "Acme Ltd"), .ImportID = Imp, .InvoiceNo = "S-1"}
            Con.SaveSales(S)
            Dim F As mainMenu = Global.VATPro.My.MyProject.Forms.mainMenu
            F.Show()
            Dim Listed As List(Of String) = Nothing
            Run(Sub() F.RemoveImportedDataToolStripMenuItem.PerformClick(),
                Answer("RemoveImp", Sub(D)
                                        Dim L As RemoveImp = D
                                        Listed = Rows(L.lvImps)
                                        L.lvImps.Items(0).Selected = True
                                        Click(L, "Remove Import")
                                        Listed.AddRange(Rows(L.lvImps))
                                        L.Close()
                                    End Sub),
                Press("MessageBoxForm", "Yes"))
            Assert.Equal("Sales|Sales.xls", Listed.Single().Substring(0, 15))
            Assert.Equal("", Con.GetSales(S.salesID).InvoiceNo)
            F.Close()
        End Using
    End Sub

End Class
