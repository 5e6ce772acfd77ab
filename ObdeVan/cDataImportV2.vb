' Builds one VAT return from an Excel workbook at VRLoc and saves it through the data connection.
' Proc opens the workbook through Excel interop, and ProcessSheet sums figures from rows of its
' first worksheet into nine box totals, passed ByRef, using the codes in columns 5 and 7.
' ProcessSheet2 may then overwrite the ninth box from a "Grand Total" cell on sheet "CC5100" of a
' second workbook. Proc copies the totals onto the return, saves it and reports through the
' Complete callback. Excel is quit on both the success and the failure path.
Imports ObdeVan.AddInFunctions

Friend Class cDataImportV2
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
	Protected EUALoc As String
	
	''' <summary>
	''' Holds the connection, the four progress and message callbacks, the registration ID, and the
	''' period start, end and due dates as strings for Proc.
	''' </summary>
	Public Sub New(ByVal Con As LandaVio.DataConnection, ByVal fComplete As AddInFunctions.dlgComplete, ByVal fIncPb As AddInFunctions.dlgincPB, ByVal fAddMsg As AddInFunctions.dlgAddMsg, ByVal fInitPb As AddInFunctions.dlginitPB, ByVal fvrID As Long, ByVal fSD As String, ByVal fED As String, ByVal fDD As String, ByVal fVRLoc As String, ByVal fEUALoc As String)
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
		EUALoc = fEUALoc
	End Sub

	Public Sub Proc()
		Dim Bx1 As Decimal = CDec(0)
		Dim Bx2 As Decimal = CDec(0)
		Dim Bx3 As Decimal = CDec(0)
		Dim Bx4 As Decimal = CDec(0)
		Dim Bx5 As Decimal = CDec(0)
		Dim Bx6 As Decimal = CDec(0)
		Dim Bx7 As Decimal = CDec(0)
		Dim Bx8 As Decimal = CDec(0)
		Dim Bx9 As Decimal = CDec(0)
		Dim VRCount As System.Int64
		Dim EApp As Object = Nothing

		Try
			' When VRLoc is absent, nothing is opened and Complete still reports success with a
			' count of 0.
			If My.Computer.FileSystem.FileExists(VRLoc) Then
				If EApp Is Nothing Then
					EApp = New Microsoft.Office.Interop.Excel.Application()
				End If
				Dim XLBook As Object = EApp.Workbooks.Open(VRLoc)
				Dim XLSheet As Object = XLBook.Worksheets(1)
				Dim VR As New LandaVio.VATReturn
				VR.ImportID = Datacon.CreateImportRec(VRLoc, "VATRET")
				VR.vatRegistrationID = vrID
				VR.periodEndDate = ED
				VR.periodStartDate = SD
				VR.returnDueDate = DD

				' ProcessSheet never adds to Bx2, so after this call Bx3 equals Bx1.
				ProcessSheet(XLSheet, VR, Bx1, Bx2, Bx3, Bx4, Bx5, Bx6, Bx7, Bx8, Bx9)
				XLSheet = Nothing
				XLBook.Close(False)
				XLBook = Nothing
				If Not EUALoc = "" Then
					If My.Computer.FileSystem.FileExists(EUALoc) Then
						XLBook = EApp.Workbooks.Open(EUALoc)
						' Any error on the second workbook, such as no "CC5100" sheet, is
						' swallowed, so Bx9 stays 0 and the return is still saved.
						Try
							XLSheet = XLBook.Worksheets("CC5100")
							ProcessSheet2(XLSheet, VR, Bx1, Bx2, Bx3, Bx4, Bx5, Bx6, Bx7, Bx8, Bx9)
						Catch ex As Exception

						End Try

						XLSheet = Nothing
						XLBook.Close(False)
					End If
				End If
				VR.VATSales = Bx1
				VR.VATAquisitions = Bx2
				VR.VATTotal = Bx3
				VR.VATPurchases = Bx4
				VR.VATNet = Bx5
				' Truncate drops the fraction toward zero: 1234.99 becomes 1234 and -5.7 becomes
				' -5.
				VR.totalSales = System.Math.Truncate(Bx6)
				VR.totalPurchases = System.Math.Truncate(Bx7)
				VR.totalSupplies = System.Math.Truncate(Bx8)
				VR.totalAquisitions = System.Math.Truncate(Bx9)

				Datacon.SaveVATRet(VR, True)
				' VRCount can only reach 1, since at most one return is built per call.
				VRCount += 1
				CloseExcel(EApp)

			End If
			Complete(True, VRCount, "")
		Catch ex As Exception
			CloseExcel(EApp)
			Complete(False, 0, ex.Message)
		End Try
	End Sub
	
	Protected Sub MoveFile(ByVal SrcF As String, ByVal destDir As String)
		Dim i As Integer
		Dim DestF As String
		' Keeps the text after the last backslash. With no backslash, InStrRev gives 0 and the
		' whole path is used. destDir is concatenated as is, so it needs a trailing separator.
		i = InStrRev(SrcF, "\")
		DestF = destDir & Mid(SrcF, i + 1)
		My.Computer.FileSystem.MoveFile(SrcF, DestF, True)
	End Sub
	
	Protected Sub ProcessSheet(ByVal WS As Microsoft.Office.Interop.Excel.Worksheet, ByVal VR As LandaVio.VATReturn, ByRef Bx1 As Decimal, ByRef Bx2 As Decimal, ByRef Bx3 As Decimal, ByRef Bx4 As Decimal, ByRef Bx5 As Decimal, ByRef Bx6 As Decimal, ByRef Bx7 As Decimal, ByRef Bx8 As Decimal, ByRef Bx9 As Decimal)
		Dim c As String
		Dim i As Integer
		Dim j As Integer
		Dim LastRow As Integer
		' For a used range such as "$A$1:$Q$250", the part after the colon, "$Q$250", gives
		' LastRow 250. A single-cell address has no colon and is used whole.
		c = WS.UsedRange.Address(, , Microsoft.Office.Interop.Excel.XlReferenceStyle.xlA1)
		j = InStr(c, ":")
		If j > 0 Then
			c = Mid(c, j + 1)
		End If
		LastRow = WS.Range(c).Cells.Row
		For i = 1 To LastRow
			Dim TRC As String
			TRC = WS.Cells(i, 7).Text
			If Not TRC = "" Then
				' Formatting both value columns as "0.00" makes Text yield plain digits that
				' TryParse can read. Unparsable text leaves the value at 0.
				WS.Cells(i, 17).numberformat = "0.00"
				WS.Cells(i, 13).numberformat = "0.00"
				Dim CustVend As String
				Dim ValStr As String
				Dim VatValStr As String
				CustVend = WS.Cells(i, 5).Text
				ValStr = WS.Cells(i, 17).Text
				VatValStr = WS.Cells(i, 13).Text
				Dim Val As Decimal = CDec(0)
				Dim VatVal As Decimal = CDec(0)
				Decimal.TryParse(ValStr, Val)
				Decimal.TryParse(VatValStr, VatVal)

				' A row can match several of the blocks below. For example, an ESA row coded AK
				' adds -Val to Bx1 and -VatVal to Bx6. VO appears in none of the later lists, so
				' it is counted only here.
				If TRC = "VO" Then
					If CustVend = "ESA" Or CustVend = "MWS" Then
						Bx1 = Bx1 + (Val * -1)
						Bx6 = Bx6 + (VatVal * -1)
					ElseIf CustVend = "ESE" Or CustVend = "VST" Then
						Bx4 = Bx4 + Val
						Bx7 = Bx7 + VatVal
					End If
				End If
				If CustVend = "ESA" Or CustVend = "MWS" Then
					If TRC = "AK" OrElse TRC = "AZ" OrElse TRC = "A4" Then
						Bx1 = Bx1 - Val
					End If
				End If
				If CustVend = "ESE" Or CustVend = "VST" Then
					If TRC = "VM" OrElse TRC = "B0" OrElse TRC = "BO" OrElse TRC = "VZ" OrElse TRC = "VU" OrElse TRC = "VY" OrElse TRC = "W2" Then
						Bx4 = Bx4 + Val
					End If
				End If
				If CustVend = "ESA" Or CustVend = "MWS" Then
					If TRC = "A3" OrElse TRC = "AU" OrElse TRC = "AK" OrElse TRC = "A4" OrElse TRC = "AK" OrElse TRC = "AZ" OrElse TRC = "C2" OrElse TRC = "VU" OrElse TRC = "A0" Then
						Bx6 = Bx6 + (VatVal * -1)
					End If
				End If
				If CustVend = "ESE" Or CustVend = "VST" Then
					If TRC = "B0" OrElse TRC = "BO" OrElse TRC = "VM" OrElse TRC = "VU" OrElse TRC = "VZ" OrElse TRC = "VY" OrElse TRC = "VV" OrElse TRC = "W2" Then
						Bx7 = Bx7 + VatVal
					End If
				End If
				If CustVend = "ESA" Or CustVend = "MWS" Then
					If TRC = "A3" Then
						Bx8 = Bx8 + VatVal * -1
					End If
				End If

			End If
		Next

		' Bx5 is unsigned. If Bx4 is 300 and Bx3 is 500, Bx5 is 200.
		Bx3 = Bx1 + Bx2
		Bx5 = Math.Abs(Bx4 - Bx3)
	End Sub
	Protected Sub ProcessSheet2(ByVal WS As Microsoft.Office.Interop.Excel.Worksheet, ByVal VR As LandaVio.VATReturn, ByRef Bx1 As Decimal, ByRef Bx2 As Decimal, ByRef Bx3 As Decimal, ByRef Bx4 As Decimal, ByRef Bx5 As Decimal, ByRef Bx6 As Decimal, ByRef Bx7 As Decimal, ByRef Bx8 As Decimal, ByRef Bx9 As Decimal)
		Dim FoundNet As Microsoft.Office.Interop.Excel.Range
		' The figure two columns right of "Grand Total" replaces Bx9 rather than adding to it. Bx9
		' is left unchanged if the label is not found.
		FoundNet = miscCode.findRange(WS, "Grand Total")
		If Not FoundNet Is Nothing Then
			Dim Val As Decimal
			Decimal.TryParse(FoundNet.Offset(0, 2).Text, Val)
			Bx9 = Val
		End If
	End Sub

	Protected Function CdecS(ByVal s As String) As Decimal
		CdecS = 0
		Decimal.TryParse(s, CdecS)
	End Function
	
	''' <summary>
	''' ByRef clears the caller's variable, so a repeated call does nothing.
	''' </summary>
	Public Sub CloseExcel(ByRef EApp As Object)
		If Not EApp Is Nothing Then
			EApp.Quit()
			EApp = Nothing
		End If
	End Sub
End Class
