' Imports Excel workbooks from folders listed by the data connection and saves their rows as
' purchase and sales records through that connection. Proc goes through each location and opens
' every matching file in one shared Excel instance. It passes the file's first worksheet to
' ProcessSheet, closes the workbook and moves the file into a Processed subfolder. ProcessSheet
' creates an import record, and every record built by CreatePurchase and CreateSales is stamped
' with its ID. The caller's delegates receive progress and messages, and Proc ends by calling
' Complete with the outcome.
Option Compare Binary
Option Explicit On
Option Infer Off
Option Strict Off
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Interop
Imports ObdeVan.AddInFunctions
Imports System.Collections.ObjectModel
Public Class cDataImportV1
	' data link to server module: 
	Protected Datacon As LandaVio.DataConnection
	''' <summary>
	''' Delegates supplied by the caller: Proc calls InitPb with the location count and IncPb once
	''' per location, and AddMsg logs each step.
	''' </summary>
	Protected Complete As AddInFunctions.dlgComplete
	Protected IncPb As AddInFunctions.dlgincPB
	Protected AddMsg As AddInFunctions.dlgAddMsg
	Protected InitPb As AddInFunctions.dlginitPB
	'======================
	Protected ImportID As Long
	Public Sub New(Con As LandaVio.DataConnection,
								 fComplete As dlgComplete,
								 fIncPb As dlgincPB,
								 fAddMsg As dlgAddMsg,
								 fInitPb As dlginitPB)
		'===================
		' set up vars
		'===================
		Me.Datacon = Con
		Me.Complete = fComplete
		Me.IncPb = fIncPb
		Me.AddMsg = fAddMsg
		Me.InitPb = fInitPb
	End Sub
	''' <summary>
	''' Imps counts workbooks imported. If any exception occurs, Excel is still quit and Complete
	''' reports failure with 0, even if some files were already moved.
	''' </summary>
	Public Sub Proc()
		Dim FS As Object = Nothing
		Dim Imps As Long = 0
		Try
			AddMsg("Getting Import Locations")
			Dim ImpList As List(Of LandaVio.ImportLocs) = Me.Datacon.GetVRImpLocs
			'===================
			If ImpList.Count > 0 Then
				' InitPb runs only when there are locations. IncPb runs for every location,
				' including ones whose folder does not exist, so the bar reaches the count.
				InitPb(ImpList.Count)
				For Each Imp As LandaVio.ImportLocs In ImpList
					AddMsg("[" & Imp.VRN & "]: Checking for files in " & Imp.Path)
					If My.Computer.FileSystem.DirectoryExists(Imp.Path) Then
						Dim newpath As String = Imp.Path
						' The trailing separator lets "Processed" be appended as a subfolder, so
						' C:\in becomes C:\in\ and the target becomes C:\in\Processed.
						If newpath.EndsWith("\") = False Then newpath &= "\"
						'=======
						Dim ifiles As ReadOnlyCollection(Of String) = My.Computer.FileSystem.GetFiles(newpath, FileIO.SearchOption.SearchTopLevelOnly, "*.xl*", "*.xls", "*.xla", "*.xlt", "*.xlm", "*.xlc", "*.xlw")
						'=====
						If ifiles.Count > 0 Then
							' Excel starts only when the first file is found and is reused for all
							' later files and locations.
							If FS Is Nothing Then FS = New Excel.Application
							Dim newpath1 As String = newpath & "Processed"
							If My.Computer.FileSystem.DirectoryExists(newpath1) = False Then
								My.Computer.FileSystem.CreateDirectory(newpath1)
							End If
							newpath1 &= "\"
							For Each iFile As String In ifiles
								AddMsg("[" & Imp.VRN & "]: Importing " & iFile)
								' Only the first worksheet is read. The workbook is closed without
								' saving before MoveFile, so Excel no longer holds the file open.
								Dim xWB As Object = FS.Workbooks.Open(iFile)
								Dim WS As Object = xWB.Worksheets(1)
								ProcessSheet(CType(WS, Excel.Worksheet), Imp.vrID, Imp.VRN, iFile)
								WS = Nothing
								xWB.Close(False)
								MoveFile(iFile, newpath1)
								Imps += 1
							Next

						End If

					End If
					IncPb()
				Next

			End If
			CloseExcel(FS)
			Complete(True, Imps, "")
		Catch ex As Exception
			CloseExcel(FS)
			Complete(False, 0, ex.Message)
		End Try
	End Sub
	Protected Sub MoveFile(SrcF As String, destDir As String)
		' The name follows the last backslash or, in a path of this system, its separator; with
		' neither, InStrRev returns 0 and Mid takes the whole string.
		Dim p1 As Integer = Math.Max(InStrRev(SrcF, "\"), InStrRev(SrcF, IO.Path.DirectorySeparatorChar))
		Dim destf As String = destDir & Mid(SrcF, p1 + 1)
		' Passing True overwrites a file of the same name already in Processed.
		My.Computer.FileSystem.MoveFile(SrcF, destf, True)
	End Sub
	''' <summary>
	''' Makes two passes over the rows. The first finds "END ACCOUNTING PERIOD :" in column A and
	''' takes the text beside it as the invoice date for every record; if it is absent, the date
	''' stays empty. The second stops at "END OF REPORT" in column B and picks the record type and
	''' VAT rate from the code in column H. Purchases read net, recoverable VAT, non-recoverable VAT
	''' and gross from columns J to M. Sales read J, K and M. Rows with unknown codes are skipped.
	''' </summary>
	Protected Sub ProcessSheet(WS As Excel.Worksheet, vrID As Long, VRN As String, fn As String)
		Dim InvD As String = ""
		' An import record is created for every sheet, even one with no matching rows.
		ImportID = Me.Datacon.CreateImportRec(fn, "DATIMP")

		'===================
		For r As Integer = 1 To WS.Rows.Count
			' Text gives the cell's displayed text, so cell formatting affects both the comparison
			' and the amounts later parsed.
			Dim cc As String = UCase(CStr(WS.Cells(r, 1).text))
			If cc = "END ACCOUNTING PERIOD :" Then
				InvD = CStr(WS.Cells(r, 2).text)
				Exit For
			End If
		Next
		For r As Integer = 1 To WS.Rows.Count
			Dim dd = UCase(WS.Cells(r, 2).text)
			If dd = "END OF REPORT" Then Exit For
			' Codes are upper-cased first, so "ivatcol-20.0" matches "IVATCOL-20.0" and creates a
			' purchase at rate 20 with the EC flag set.
			Select Case UCase(CStr(WS.Cells(r, 8).text))
				'=============
				Case "IVATSERCOL-20.0"
					' The two trailing flags are EC and OS. IVATSERCOL codes set only OS, and
					' IVATCOL codes set only EC.
					CreatePurchase(vrID, InvD, "IVATSERCOL-20.0", CdecS(CStr(WS.Cells(r, 10).text)), CdecS(CStr(WS.Cells(r, 11).text)), CdecS(CStr(WS.Cells(r, 12).text)), CdecS(CStr(WS.Cells(r, 13).text)), 20, False, True, VRN)
				Case "IVATSERCOL-17.5"
					CreatePurchase(vrID, InvD, "IVATSERCOL-17.5", CdecS(CStr(WS.Cells(r, 10).text)), CdecS(CStr(WS.Cells(r, 11).text)), CdecS(CStr(WS.Cells(r, 12).text)), CdecS(CStr(WS.Cells(r, 13).text)), 17.5, False, True, VRN)
				' Both the hyphen and space spellings are stored under the same description,
				' "2OUTPUT-04.0".
				Case "2OUTPUT-04.0", "2OUTPUT 04.0"
					CreateSales(vrID, InvD, "2OUTPUT-04.0", CdecS(CStr(WS.Cells(r, 10).text)), CdecS(CStr(WS.Cells(r, 11).text)), CdecS(CStr(WS.Cells(r, 13).text)), 4, False, VRN)
				Case "2OUTPUT-17.5"
					CreateSales(vrID, InvD, "2OUTPUT-17.5", CdecS(CStr(WS.Cells(r, 10).text)), CdecS(CStr(WS.Cells(r, 11).text)), CdecS(CStr(WS.Cells(r, 13).text)), 17.5, False, VRN)
				Case "2OUTPUT-20.0"
					CreateSales(vrID, InvD, "2OUTPUT-20.0", CdecS(CStr(WS.Cells(r, 10).text)), CdecS(CStr(WS.Cells(r, 11).text)), CdecS(CStr(WS.Cells(r, 13).text)), 20, False, VRN)
				Case "IVATCOL-20.0"
					CreatePurchase(vrID, InvD, "IVATCOL-20.0", CdecS(CStr(WS.Cells(r, 10).text)), CdecS(CStr(WS.Cells(r, 11).text)), CdecS(CStr(WS.Cells(r, 12).text)), CdecS(CStr(WS.Cells(r, 13).text)), 20, True, False, VRN)
				Case "IVATCOL-17.5"
					CreatePurchase(vrID, InvD, "IVATCOL-17.5", CdecS(CStr(WS.Cells(r, 10).text)), CdecS(CStr(WS.Cells(r, 11).text)), CdecS(CStr(WS.Cells(r, 12).text)), CdecS(CStr(WS.Cells(r, 13).text)), 17.5, True, False, VRN)
				Case "0VATDED-5.0"
					CreatePurchase(vrID, InvD, "0VATDED-5.0", CdecS(CStr(WS.Cells(r, 10).text)), CdecS(CStr(WS.Cells(r, 11).text)), CdecS(CStr(WS.Cells(r, 12).text)), CdecS(CStr(WS.Cells(r, 13).text)), 5, False, False, VRN)
				Case "0VATDED-17.5"
					CreatePurchase(vrID, InvD, "0VATDED-17.5", CdecS(CStr(WS.Cells(r, 10).text)), CdecS(CStr(WS.Cells(r, 11).text)), CdecS(CStr(WS.Cells(r, 12).text)), CdecS(CStr(WS.Cells(r, 13).text)), 17.5, False, False, VRN)
				Case "0VATDED-20.0"
					CreatePurchase(vrID, InvD, "0VATDED-20.0", CdecS(CStr(WS.Cells(r, 10).text)), CdecS(CStr(WS.Cells(r, 11).text)), CdecS(CStr(WS.Cells(r, 12).text)), CdecS(CStr(WS.Cells(r, 13).text)), 20, False, False, VRN)
				Case "0VATRET-17.5"
					CreatePurchase(vrID, InvD, "0VATRET-17.5", CdecS(CStr(WS.Cells(r, 10).text)), CdecS(CStr(WS.Cells(r, 11).text)), CdecS(CStr(WS.Cells(r, 12).text)), CdecS(CStr(WS.Cells(r, 13).text)), 17.5, False, False, VRN)
				Case "0VATRET-20.0"
					CreatePurchase(vrID, InvD, "0VATRET-20.0", CdecS(CStr(WS.Cells(r, 10).text)), CdecS(CStr(WS.Cells(r, 11).text)), CdecS(CStr(WS.Cells(r, 12).text)), CdecS(CStr(WS.Cells(r, 13).text)), 20, False, False, VRN)
				Case "2OUTPUT-00.0"
					' Zero-rated, exempt and out-of-scope sales read only net and gross. The VAT
					' amount and the rate are fixed at 0.
					CreateSales(vrID, InvD, "2OUTPUT-00.0", CdecS(CStr(WS.Cells(r, 10).text)), 0, CdecS(CStr(WS.Cells(r, 13).text)), 0, False, VRN)
				Case "2OUTPUT-EXEMPT"
					CreateSales(vrID, InvD, "2OUTPUT-EXEMPT", CdecS(CStr(WS.Cells(r, 10).text)), 0, CdecS(CStr(WS.Cells(r, 13).text)), 0, False, VRN)
				Case "IVATESL-00.0"
					' IVATESL is the only sales code that sets the EC flag.
					CreateSales(vrID, InvD, "IVATESL-00.0", CdecS(CStr(WS.Cells(r, 10).text)), 0, CdecS(CStr(WS.Cells(r, 13).text)), 0, True, VRN)
				Case "GB-OUTOFSCOPE"
					CreateSales(vrID, InvD, "GB-OUTOFSCOPE", CdecS(CStr(WS.Cells(r, 10).text)), 0, CdecS(CStr(WS.Cells(r, 13).text)), 0, False, VRN)
				Case "0VATDED-0.0"
					' Zero, exempt and out-of-scope purchases store both VAT amounts and the rate
					' as 0.
					CreatePurchase(vrID, InvD, "0VATDED-0.0", CdecS(CStr(WS.Cells(r, 10).text)), 0, 0, CdecS(CStr(WS.Cells(r, 13).text)), 0, False, False, VRN)
				Case "EXEMPT GB"
					CreatePurchase(vrID, InvD, "EXEMPT GB", CdecS(CStr(WS.Cells(r, 10).text)), 0, 0, CdecS(CStr(WS.Cells(r, 13).text)), 0, False, False, VRN)
				Case "GB-OUTOFSCOPE-INPUT"
					CreatePurchase(vrID, InvD, "GB-OUTOFSCOPE-INPUT", CdecS(CStr(WS.Cells(r, 10).text)), 0, 0, CdecS(CStr(WS.Cells(r, 13).text)), 0, False, False, VRN)
			End Select
		Next
	End Sub
	''' <summary>
	''' Flags are stored as the strings "True" or "False". The rate is formatted to one decimal, so
	''' 20 becomes "20.0" and 5 becomes "5.0".
	''' </summary>
	Protected Sub CreatePurchase(vrID As Long, invDate As String, Desc As String, Nt As Decimal, RVT As Decimal, NRVT As Decimal, Gr As Decimal, VR As Decimal, EC As Boolean, OS As Boolean, VRN As String)
		'=================================
		Dim newp As New LandaVio.Purchases
		AddMsg("[" & VRN & "]: Creating Purchase Record: " & Desc)
		newp.InitNew()
		newp.vatRegID = CStr(vrID)
		newp.invDate = invDate
		newp.purchaseDesc = Desc
		newp.netAmt = Nt
		newp.RecVAT = RVT
		newp.NonRecVAT = NRVT
		newp.grossAmt = Gr
		newp.vatRate = Format(VR, "0.0")
		newp.toECMbrState = CStr(IIf(EC = True, "True", "False"))
		newp.OverSeasServTxn = CStr(IIf(OS = True, "True", "False"))
		newp.ImportID = CStr(Me.ImportID)
		Datacon.SavePurchase(newp)
		newp = Nothing

	End Sub
	Protected Sub CreateSales(vrID As Long, invDate As String, Desc As String, Nt As Decimal, VT As Decimal, Gr As Decimal, VR As Decimal, EC As Boolean, VRN As String)
		'=================================
		Dim newp As New LandaVio.Sales
		AddMsg("[" & VRN & "]: Creating Sales Record: " & Desc)
		newp.InitNew()
		newp.vatRegID = CStr(vrID)
		newp.invDate = invDate
		newp.salesDesc = Desc
		newp.netAmt = Nt
		newp.vatAmt = VT
		newp.grossAmt = Gr
		' CStr applies no fixed format, so a rate of 20 is stored as "20", unlike the "20.0" that
		' CreatePurchase writes.
		newp.vatRate = CStr(VR)
		newp.toECMbrState = CStr(IIf(EC = True, "True", "False"))
		newp.ImportID = CStr(Me.ImportID)
		Datacon.SaveSales(newp)
		newp = Nothing
	End Sub
	''' <summary>
	''' Any text that TryParse rejects under the current culture, such as an empty cell, becomes 0
	''' instead of raising an error.
	''' </summary>
	Protected Function CdecS(s As String) As Decimal

		Dim ret As Decimal = 0
		Decimal.TryParse(s, ret)
		Return ret

	End Function
	''' <summary>
	''' ByRef clears the caller's variable after Quit. Nothing happens when Excel was never started.
	''' </summary>
	Public Sub CloseExcel(ByRef EApp As Object)
		If EApp Is Nothing = False Then
			EApp.Quit()
			EApp = Nothing
		End If

	End Sub
End Class
