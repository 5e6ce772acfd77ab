''' <summary>
''' Builds one VAT return from spreadsheets and saves it through the data connection. Proc opens the
''' main workbook through Excel automation, creates an import record and copies the registration and
''' period fields onto the return. ProcessSheet then scans the first worksheet and fills nine box
''' totals by reference. ProcessSheet2 runs for up to three further workbooks, each adding a
''' grand-total figure to the ninth box, before all boxes are copied onto the return and saved. The
''' constructor's delegates report the outcome, and Excel is quit on both success and error.
''' </summary>
Friend Class cDataImportV3
    Protected Datacon As LandaVio.DataConnection
    Protected Complete As AddInFunctions.dlgComplete
    Protected IncPb As AddInFunctions.dlgincPB
    Protected AddMsg As AddInFunctions.dlgAddMsg
    Protected InitPb As AddInFunctions.dlginitPB
    Protected vrID As Long
    Protected SD As String
    Protected ED As String
    Protected DD As String
    Protected VRLoc As String
    Protected EUALoc1 As String
    Protected EUASheet1 As String
    Protected EUALoc2 As String
    Protected EUASheet2 As String
    Protected EUALoc3 As String
    Protected EUASheet3 As String
    ''' <summary>
    ''' Only stores its arguments; nothing is opened or checked until Proc runs.
    ''' </summary>
    Public Sub New(ByVal Con As LandaVio.DataConnection, fComplete As AddInFunctions.dlgComplete, fIncPb As AddInFunctions.dlgincPB, fAddMsg As AddInFunctions.dlgAddMsg, fInitPb As AddInFunctions.dlginitPB, fvrID As Long, fSD As String, fED As String, fDD As String, fVRLoc As String, fEUALoc1 As String, fEUASheet1 As String, fEUALoc2 As String, fEUASheet2 As String, fEUALoc3 As String, fEUASheet3 As String)
        Datacon = Con
        Complete = fComplete
        IncPb = fIncPb
        AddMsg = fAddMsg
        InitPb = fInitPb
        vrID = fvrID
        SD = fSD
        ED = fED
        DD = fDD
        VRLoc = fVRLoc
        EUALoc1 = fEUALoc1
        EUALoc2 = fEUALoc2
        EUALoc3 = fEUALoc3
        EUASheet1 = fEUASheet1
        EUASheet2 = fEUASheet2
        EUASheet3 = fEUASheet3
    End Sub
    Public Sub Proc()
        ' Running box totals shared by reference. ProcessSheet sets Bx3 and Bx5 before the
        ' ProcessSheet2 calls add to Bx9, so that order matters.
        Dim Bx1 As Decimal = 0, Bx2 As Decimal = 0, Bx3 As Decimal = 0, Bx4 As Decimal = 0, Bx5 As Decimal = 0
        Dim Bx6 As Decimal = 0, Bx7 As Decimal = 0, Bx8 As Decimal = 0, Bx9 As Decimal = 0
        Dim vrCount As Long
        Dim EApp As Object = Nothing
        Try
            ' If the main file is missing, nothing is imported and Complete still reports success
            ' with a count of zero.
            If My.Computer.FileSystem.FileExists(VRLoc) Then
                If EApp Is Nothing Then EApp = New Microsoft.Office.Interop.Excel.Application
                Dim EWb = EApp.Workbooks.Open(VRLoc)
                Dim EWs = EWb.Worksheets(1)

                Dim VR As New LandaVio.VATReturn
                ' Create import record.
                VR.ImportID = Datacon.CreateImportRec(VRLoc, "VATRET")

                VR.vatRegistrationID = vrID
                VR.periodEndDate = ED
                VR.periodStartDate = SD
                VR.returnDueDate = DD

                ProcessSheet(EWs, VR, Bx1, Bx2, Bx3, Bx4, Bx5, Bx6, Bx7, Bx8, Bx9)

                ' The main workbook is closed without saving before the same Excel instance opens
                ' the other workbooks.
                EWs = Nothing
                EWb.Close(False)
                EWb = Nothing
                ProcessSheet2(EApp, EUALoc1, EUASheet1, VR, Bx1, Bx2, Bx3, Bx4, Bx5, Bx6, Bx7, Bx8, Bx9)
                ProcessSheet2(EApp, EUALoc2, EUASheet2, VR, Bx1, Bx2, Bx3, Bx4, Bx5, Bx6, Bx7, Bx8, Bx9)
                ProcessSheet2(EApp, EUALoc3, EUASheet3, VR, Bx1, Bx2, Bx3, Bx4, Bx5, Bx6, Bx7, Bx8, Bx9)
                VR.VATSales = Bx1
                VR.VATAquisitions = Bx2
                VR.VATTotal = Bx3
                VR.VATPurchases = Bx4
                VR.VATNet = Bx5
                ' Truncate drops the fraction toward zero, so 1234.99 becomes 1234 and -5.7
                ' becomes -5.
                VR.totalSales = Decimal.Truncate(Bx6)
                VR.totalPurchases = Decimal.Truncate(Bx7)
                VR.totalSupplies = Decimal.Truncate(Bx8)
                VR.totalAquisitions = Decimal.Truncate(Bx9)

                ' Save VAT Data.
                Datacon.SaveVATRet(VR, True)
                vrCount = vrCount + 1

                CloseExcel(EApp)
            End If
            Complete(True, vrCount, "")
        Catch ex As Exception
            ' Any exception, from Excel or from the save, quits Excel and reports failure with the
            ' message and a count of zero.
            CloseExcel(EApp)
            Complete(False, 0, ex.Message)
        End Try
    End Sub
    Protected Sub MoveFile(SrcF As String, destDir As String)
        Dim n As Integer
        n = InStrRev(SrcF, "\")
        Dim destF As String = destDir & Mid(SrcF, n + 1)
        My.Computer.FileSystem.MoveFile(SrcF, destF, True)
    End Sub

    'Parameters for results

    Protected Sub ProcessSheet(WS As Microsoft.Office.Interop.Excel.Worksheet, VR As LandaVio.VATReturn, ByRef Bx1 As Decimal, ByRef Bx2 As Decimal, ByRef Bx3 As Decimal, ByRef Bx4 As Decimal, ByRef Bx5 As Decimal, ByRef Bx6 As Decimal, ByRef Bx7 As Decimal, ByRef Bx8 As Decimal, ByRef Bx9 As Decimal)
        ' A used range such as "$A$1:$U$250" is cut after the colon to "$U$250", giving a last row
        ' of 250. A single-cell address has no colon and is used whole.
        Dim Last As String = WS.UsedRange.Address(, , Microsoft.Office.Interop.Excel.XlReferenceStyle.xlA1)
        Dim n As Integer = InStr(Last, ":")
        If n > 0 Then Last = Mid(Last, n + 1)
        Dim Lastrow As Integer = WS.Range(Last).Cells.Row
        For r As Integer = 1 To Lastrow
            ' Column 7 holds the code that selects the box rules, and rows with an empty code are
            ' skipped. Column 5 is only compared with "ESE".
            Dim CC As String = WS.Cells(r, 7).Text
            Dim Amt As String = WS.Cells(r, 5).text
            If CC <> "" Then
                Dim VAT As String = WS.Cells(r, 18).Text
                Dim BoxNo As String = WS.Cells(r, 13).Text
                Dim Net As String = WS.Cells(r, 21).text
                Dim dVAT As Decimal = 0, dNet As Decimal = 0, dBox As Decimal
                ' Text that fails to parse leaves the value at zero, so blank or non-numeric cells
                ' add nothing.
                Decimal.TryParse(VAT, dBox)
                Decimal.TryParse(BoxNo, dVAT)
                Decimal.TryParse(Net, dNet)
                ' Each code test is independent and case-sensitive. "D0" with a zero and "DO" with
                ' a letter O both match.
                If Amt = "ESE" And (CC = "D0" Or CC = "DO") Then
                    Bx7 += dVAT
                    Bx4 += dNet
                End If
                If CC = "AZ" Then
                    ' Sales-side amounts are negated, so a parsed -200 adds 200 to the box.
                    Bx6 += dVAT * -1
                    Bx1 += dNet * -1
                End If
                If CC = "AU" Then
                    Bx6 += dVAT * -1
                    Bx1 += dBox * -1
                End If
                If CC = "C2" Then
                    Bx6 += dVAT * -1
                    Bx8 += dVAT * -1
                End If
                If CC = "VM" OrElse CC = "B8" Then
                    Bx7 += dVAT
                    Bx4 += dNet
                End If
                If CC = "B0" OrElse CC = "BO" OrElse CC = "VV" Then
                    Bx7 += dVAT
                End If
            End If
        Next
        ' Box 2 is always zero and box 3 copies box 1. Box 5 is the absolute difference, so Bx4 =
        ' 300 and Bx3 = 500 give 200.
        Bx2 = 0
        Bx3 = Bx1
        Bx5 = Math.Abs(Bx4 - Bx3)
    End Sub
    Protected Sub ProcessSheet2(EApp As Object, EUALoc As String, Sht As String, VR As LandaVio.VATReturn, ByRef Bx1 As Decimal, ByRef Bx2 As Decimal, ByRef Bx3 As Decimal, ByRef Bx4 As Decimal, ByRef Bx5 As Decimal, ByRef Bx6 As Decimal, ByRef Bx7 As Decimal, ByRef Bx8 As Decimal, ByRef Bx9 As Decimal)
        Dim WB As Microsoft.Office.Interop.Excel.Workbook = Nothing
        ' The column offset from the "Grand Total" cell is two by default, and three for sheets
        ' named CC1000 or CC2000 in any letter case.
        Dim offs As Integer = 2
        ' An empty or missing path skips the workbook without error.
        If EUALoc <> "" Then
            If My.Computer.FileSystem.FileExists(EUALoc) Then
                WB = EApp.Workbooks.Open(EUALoc)
                Try
                    Dim GT As Microsoft.Office.Interop.Excel.Range
                    GT = miscCode.findRange(WB.Worksheets(Sht), "Grand Total")
                    Select Case UCase(Sht)
                        Case "CC1000", "CC2000"
                            offs = 3
                    End Select
                    ' When no "Grand Total" cell is found, Bx9 is left unchanged.
                    If GT IsNot Nothing Then
                        Dim v1 As Decimal
                        Decimal.TryParse(GT.Offset(0, offs).Text, v1)
                        Bx9 += v1
                    End If
                Catch ex As Exception

                End Try

                ' Closed without saving, even when the lookup above threw, because the Try ends
                ' before this line.
                WB.Close(False)

            End If
        End If
    End Sub
    Protected Function CdecS(s As String) As Decimal
        CdecS = 0
        Decimal.TryParse(s, CdecS)
    End Function
    ''' <summary>
    ''' The argument is ByRef so the caller's variable is cleared, making a second call do nothing.
    ''' </summary>
    Public Sub CloseExcel(ByRef EApp As Object)
        If EApp IsNot Nothing Then
            EApp.Quit()
            EApp = Nothing
        End If
    End Sub
End Class
