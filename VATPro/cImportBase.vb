' Serves as the shared base for importers that read a worksheet, a delimited text file or an
' in-memory table of strings, and match its header labels to a list of target fields (DCols). Each
' loader runs LoadFormats2013 and then LoadDefMapping, scans the headers through AddSSCol (which
' links SCols and DCols both ways), and opens the column-mapping dialog when PerfectMatch fails.
' The dialog works through the PopLists delegates, and its choices come back through GetResData.
' Data rows are then read by field name through Keys and the GetCellData family. Blank invoice
' numbers can be filled per VAT number, with the last number used written back through
' My.Application.DataCon.
Imports LandaVio
Imports LandaVioClass
Imports EvtaNor
Imports System.IO
Imports System.Text.RegularExpressions
Imports Microsoft.VisualBasic.FileIO
Imports System.Xml
Imports Excel = Microsoft.Office.Interop.Excel

''' <summary>
''' Derived importers supply SrchTxt, SectionName and LoadFormats2013. The mapping state in SCols,
''' DCols and HSCol is shared by every loader and reader below, so one instance handles one import
''' at a time.
''' </summary>
Friend MustInherit Class cImportBase
    Implements _IImport
    ''' <summary>
    ''' VAT registration number used for a row whose own VAT number cell is blank when invoice
    ''' numbers are generated.
    ''' </summary>
    Public DefVRN As String
    ''' <summary>
    ''' When True, _LoadSSColsHdr opens the workbook writable (the third Workbooks.Open argument is
    ''' ReadOnly), and _LoadCSVColsHdr rewrites the file with generated invoice numbers.
    ''' </summary>
    Protected GenMissingInvNo As Boolean
    ''' <summary>
    ''' Switches _LoadSSColsHdr from headers in row 1 to first locating SrchTxt and taking the next
    ''' non-blank row as the header row.
    ''' </summary>
    Protected SRCHFORDATA As Boolean = False
    Protected SRCHFORTAB As Boolean = False
    ''' <summary>
    ''' Set by the title search to the sheet row just below the header row; invoice-number filling
    ''' starts there.
    ''' </summary>
    Protected SrchOffSet As Long  'row to start at

    ''' <summary>
    ''' Absolute addresses of the found title cell and of the first header cell. Both are passed to
    ''' the mapping dialog's label and reset to empty at the start of each load.
    ''' </summary>
    Protected TitleField As String
    Protected HeaderField As String
    ''' <summary>
    ''' True only when the search text was found and a non-blank row followed it.
    ''' </summary>
    Protected HasSrchField As Boolean

    Protected Const VATRet_SrchTxt = "VAT Return"
    Protected Const Sales_SrchTxt = "Sale"
    Protected Const Purchases_SrchTxt = "Purchase"

    ''' <summary>
    ''' Index passed to Workbook.Worksheets to pick the sheet read by _LoadSSColsHdr.
    ''' </summary>
    Public Sheet As Integer
    ''' <summary>
    ''' Maps an upper-cased field name to its DCols index, stored as text. Every GetCellData-style
    ''' lookup goes through it, so a name missing from Keys fails at the lookup.
    ''' </summary>
    Protected Keys As Collection
    Protected KeyCol2 As Collection

    ''' <summary>
    ''' Returns the list separator of the application's current culture.
    ''' </summary>
    Protected ReadOnly Property CSVDelimter() As String
        Get
            Return My.Application.Culture.TextInfo.ListSeparator
        End Get
    End Property
    ''' <summary>
    ''' Text searched for when SRCHFORDATA is set. An empty value disables the search branch.
    ''' </summary>
    Protected MustOverride ReadOnly Property SrchTxt() As String

    ''' <summary>
    ''' Reads headers laid out down column A of an already open worksheet. Each non-blank cell from
    ''' row 1 to the used range's last row becomes a source column whose ColId is its row number. NR
    ''' receives the used column count and NoOfRows the last used row. Returns False when no header
    ''' is found or the dialog is cancelled.
    ''' </summary>
    Protected Function _LoadSSRowHdr(ByVal WS As Excel.Worksheet, ByRef NR As Long, ByRef NoOfRows As Long) As Boolean
        Dim ret As Boolean = False
        NoOfRows = 0
        Dim DRange As Excel.Range = Nothing
        Try
            Dim Rw As Integer = 1
            LoadFormats2013()

            LoadDefMapping()

            ' Excludes the header line from the count used to grow the progress bar maximum.
            Dim RC As Integer = WS.UsedRange.Rows.Count - 1

            IncPBMax(RC)

            SC = 0
            Dim SrchTxt As String = Me.SrchTxt
            HasSrchField = False
            TitleField = ""
            HeaderField = ""
            Dim NoA1 As Boolean = False
            ' The used range address, e.g. $A$1:$H$40, is cut to the part after the colon, so the
            ' bottom-right cell $H$40 gives last row 40. A single-cell address has no colon and is
            ' used whole.
            Dim RS As String = WS.UsedRange.Address
            Dim ColonPos As Integer = InStr(RS, ":")
            If ColonPos > 0 Then RS = Mid(RS, ColonPos + 1)
            Dim RC2 As Long = 0
            NoOfRows = WS.Range(RS).Cells.Row

            For Rw = 1 To NoOfRows
                If WS.Cells(Rw, 1).text <> "" Then
                    Dim s As String = TrimTxt(WS.Cells(Rw, 1).text)
                    ' The first cell whose upper-cased, space-free text equals UCheckIncludeCol
                    ' becomes the include flag. It is stored 0-based in HSCol and is not added as
                    ' a field. HSCol is not reset here, so a value left from an earlier load skips
                    ' this check.
                    If HSCol < 0 AndAlso Replace(UCase(s), " ", "") = UCheckIncludeCol Then
                        HSCol = Rw - 1

                    Else
                        RC2 += 1
                        AddSSCol(s, Rw, False)
                    End If

                End If
            Next Rw

            NR = WS.UsedRange.Columns.Count
            ret = True


            ' With no headers, a warning is shown and the load fails. Otherwise the dialog appears
            ' only when PerfectMatch is False, and the dialog's IsOK becomes the result.
            If RC2 = 0 Then
                MsgBox("No headers found", MsgBoxStyle.Exclamation, "   Import Data")
                ret = False
            ElseIf Not PerfectMatch() Then
                Dim F As New frmColHdrs
                F.SetLabel(TitleField, HeaderField)
                F.SubTyp = "ColumnMap"
                PopLists(F, "ColumnMap")
                F.Ref = Me
                F.ShowDialog()
                ret = F.IsOK
            End If

            ' Mapped date and currency fields get fixed number formats on their rows, so the
            ' displayed text of those cells reads as yyyy-mm-dd or with two decimals.
            If ret Then
                For Rw = 0 To UBound(DCols)
                    If DCols(Rw).SrcCol >= 0 Then
                        If DCols(Rw).IsDate Then
                            WS.Rows(SCols(DCols(Rw).SrcCol).ColId).NumberFormat = "yyyy-mm-dd;@"
                        ElseIf DCols(Rw).IsCurrency Then
                            WS.Rows(SCols(DCols(Rw).SrcCol).ColId).NumberFormat = "0.00"
                        End If
                    End If

                Next Rw
            End If

        Catch ex As Exception
            Throw ex
        End Try

        Return ret
    End Function

    ''' <summary>
    ''' Trims, drops one leading and one trailing double quote, then trims again. For example, a
    ''' cell holding "Net" in quotes with surrounding spaces becomes Net.
    ''' </summary>
    Protected Function TrimTxt(ByVal s As String) As String
        Dim ret As String = Trim(s)

        If ret <> "" AndAlso ret.StartsWith("""") Then ret = Mid(ret, 2)
        If ret <> "" AndAlso ret.EndsWith("""") Then ret = Mid(ret, 1, Len(ret) - 1)

        Return Trim(ret)
    End Function
    Protected MustOverride Sub LoadFormats2013()

    ''' <summary>
    ''' Opens workbook F in its own Excel instance, finds the header row and links the headers, and
    ''' can fill blank invoice numbers. It then formats the date and currency columns and saves the
    ''' sheet as CSV or Unicode text to CF. NR receives the used row count. Excel is quit on
    ''' success, on cancel and on error alike.
    ''' </summary>
    Protected Function _LoadSSColsHdr(ByRef F As String, ByRef CF As String, ByRef NR As Long, Optional ByVal Typ As String = "", Optional ByVal SetMissing As Boolean = False, Optional ByVal PreFix As String = "", Optional ByVal SaveAsTab As Boolean = False) As Boolean
        Dim ret As Boolean = False
        Dim wb As Excel.Workbook = Nothing
        Dim y As Excel.Application = Nothing
        Dim WS As Excel.Worksheet = Nothing
        Dim DRange As Excel.Range = Nothing

        Try

            Dim Rw As Integer = 1
            LoadFormats2013()

            LoadDefMapping()


            y = New Excel.Application()
            ' The workbook is opened writable only when invoice numbers may be generated, because
            ' that path ends with wb.Save.
            wb = y.Workbooks.Open(F, , Not GenMissingInvNo)

            WS = wb.Worksheets(Sheet)
            Dim RC As Integer = WS.UsedRange.Rows.Count - 1

            IncPBMax(RC)

            SC = 0
            Dim SrchTxt As String = Me.SrchTxt
            HasSrchField = False
            TitleField = ""
            HeaderField = ""
            Dim HasA1 As Boolean = False
            Dim RC2 As Long = 0
            Dim RS As String = WS.UsedRange.Address
            Dim ColonPos As Integer = InStr(RS, ":")
            If ColonPos > 0 Then RS = Mid(RS, ColonPos + 1)
            ' Taken from the bottom-right cell of the used range: $H$40 gives 8 columns and 40
            ' rows. The loops start at 1, so these act as the last column and row numbers.
            Dim NoOfCols As Long = WS.Range(RS).Cells.Column
            Dim NoOfRows As Long = WS.Range(RS).Cells.Row
            ' In search mode, SrchTxt is looked up in A1 first and then in the used range. The
            ' header row is the first later row with text in any of columns A to J. For example, a
            ' title in row 3, an empty row 4 and text in row 5 give offset 2, headers in row 5 and
            ' data from row 6.
            If SRCHFORDATA AndAlso SrchTxt <> "" Then
                DRange = findRange(WS, SrchTxt)
                If DRange IsNot Nothing Then
                    ' Records whether A1 was blank when the sheet was loaded; this decides the
                    ' write into A1 before saving.
                    If Trim(WS.Range("A1").Text) = "" Then
                        HasA1 = True
                    End If
                    HasSrchField = True
                    TitleField = DRange.Address(True, True)
                    Dim DR As Integer = DRange.Row
                    Dim os As Integer = GetHeaderRowOffset(WS, DR)
                    ' If no non-blank row follows the title, HasSrchField is cleared and no
                    ' headers are read. RC2 then stays 0 and the "No headers" message follows, as
                    ' it does when the title isn't found.
                    If os > 0 Then
                        DR += os
                    Else
                        HasSrchField = False
                    End If

                    If HasSrchField Then
                        Dim C As Integer
                        For C = 1 To NoOfCols
                            Dim s As String = TrimTxt(WS.Cells(DR, C).text)
                            If s <> "" Then
                                ' Only the first non-blank header cell is recorded for the dialog
                                ' label.
                                If HeaderField = "" Then HeaderField = WS.Cells(DR, C).Address(True, True)
                                If HSCol < 0 AndAlso Replace(UCase(s), " ", "") = UCheckIncludeCol Then
                                    HSCol = C - 1

                                Else
                                    AddSSCol(s, C, False)
                                    RC2 += 1
                                End If

                            End If

                        Next C
                        SrchOffSet = DR + 1

                    End If
                End If
            Else
                ' Without a search, headers come from row 1 and are not passed through TrimTxt.
                If Trim(WS.Range("A1").Text) = "" Then
                    HasA1 = True
                End If
                Dim c As Integer
                For c = 1 To NoOfCols
                    If WS.Cells(1, c).text <> "" Then
                        Dim s As String = WS.Cells(1, c).text

                        If HSCol < 0 AndAlso Replace(UCase(s), " ", "") = UCheckIncludeCol Then
                            HSCol = c - 1

                        Else
                            AddSSCol(s, c, False)
                            RC2 += 1
                        End If

                    End If
                Next c
            End If

            ' Counts every used row, the header row included.
            NR = WS.UsedRange.Rows.Count
            ' Output path for the text file the sheet is converted to.
            CF = FileProps.CSVFileName
            ret = True


            If RC2 = 0 Then
                If Typ <> "" Then
                    MsgBox("No " & Typ & " headers found", MsgBoxStyle.Exclamation, "   Import Data")
                Else
                    MsgBox("No headers found", MsgBoxStyle.Exclamation, "   Import Data")
                End If
                ret = False
            ElseIf Not PerfectMatch() Then
                Dim F1 As New frmColHdrs
                F1.SetLabel(TitleField, HeaderField)
                PopLists(F1, "")
                F1.Ref = Me
                F1.ShowDialog()
                ret = F1.IsOK
            End If

            If ret Then
                ' The 1-based sheet columns of the invoice number, date and VAT number are taken
                ' from the mapped headers. Generation needs both the invoice number and the date
                ' mapped. The VAT column is optional, with DefVRN used in its place.
                If SetMissing Then
                    Dim InvDateCnr As Long = -1
                    Dim NoInvNoCol As Long = -1
                    Dim VRNCnr As Long = -1
                    For Rw = 0 To UBound(DCols)
                        If DCols(Rw).SrcCol >= 0 Then
                            If NoInvNoCol < 0 AndAlso DCols(Rw).Nm = "InvoiceNumber" Then NoInvNoCol = SCols(DCols(Rw).SrcCol).ColId
                            If InvDateCnr < 0 AndAlso DCols(Rw).Nm = "InvDate" Then InvDateCnr = SCols(DCols(Rw).SrcCol).ColId
                            If VRNCnr < 0 AndAlso DCols(Rw).Nm = "VATRegNo" Then VRNCnr = SCols(DCols(Rw).SrcCol).ColId
                        End If
                    Next Rw
                    If NoInvNoCol > -1 AndAlso InvDateCnr > -1 Then
                        Dim LIN As New Dictionary(Of String, Long)
                        ' PF is the caller's prefix followed by the two-digit current year. LIN
                        ' caches the last number used for each VAT number during this run.
                        Dim PF As String = PreFix & Format(Now, "yy")

                        ' Starts at SrchOffSet. Once a dated row has been seen, the first row with
                        ' a blank or unparseable date ends the loop, so rows after the data block
                        ' are left untouched.
                        If SRCHFORDATA AndAlso SrchTxt <> "" Then

                            Dim FND As Boolean = False
                            Dim RW1 = SrchOffSet
                            For Rw = RW1 To NoOfRows
                                Dim DT As String = WS.Cells(Rw, InvDateCnr).value
                                Dim INo As String = WS.Cells(Rw, NoInvNoCol).value
                                Dim VRN As String = ""
                                If VRNCnr > -1 Then VRN = WS.Cells(Rw, VRNCnr).value
                                If VRN = "" Then VRN = DefVRN
                                Dim DtVal As Date
                                If (DT = "" OrElse Not Date.TryParse(DT, DtVal)) AndAlso FND Then Exit For
                                ' Only rows with a date and a VAT number count. A blank invoice
                                ' number gets the next one, and a VAT number that isn't 9 digits
                                ' yields an empty string from PrepNextInvNo.
                                If DT <> "" And VRN <> "" Then
                                    FND = True
                                    If INo = "" Then WS.Cells(Rw, NoInvNoCol).value = PrepNextInvNo(PF, LIN, VRN)
                                End If
                            Next Rw
                        Else
                            ' Without a search, every row from 2 to the last used row is checked,
                            ' with no early exit.
                            For Rw = 2 To NoOfRows
                                Dim DT As String = WS.Cells(Rw, InvDateCnr).value
                                Dim INo As String = WS.Cells(Rw, NoInvNoCol).value
                                Dim VRN As String = ""
                                If VRNCnr > -1 Then VRN = WS.Cells(Rw, VRNCnr).value
                                If VRN = "" Then VRN = DefVRN
                                If DT <> "" AndAlso INo = "" AndAlso VRN <> "" Then WS.Cells(Rw, NoInvNoCol).value = PrepNextInvNo(PF, LIN, VRN)
                            Next Rw
                        End If
                        ' Stores the last number used for each VAT number through DataCon so the
                        ' next import continues from it, then saves the workbook so the generated
                        ' numbers stay in the source file.
                        If LIN.Count > 0 Then
                            'Restock LastInvNo cache on VRN
                            Dim VAT As String
                            For Each VAT In LIN.Keys
                                With My.Application.DataCon
                                    .SetLastInvNoOnVRN(VAT, LIN(VAT))
                                End With
                            Next VAT
                            wb.Save()
                        End If
                    End If
                End If

                ' Headers run across the sheet here, so whole columns are formatted rather than
                ' rows.
                For Rw = 0 To UBound(DCols)
                    If DCols(Rw).SrcCol >= 0 Then
                        If DCols(Rw).IsDate Then
                            WS.Columns(SCols(DCols(Rw).SrcCol).ColId).NumberFormat = "yyyy-mm-dd;@"
                        ElseIf DCols(Rw).IsCurrency Then
                            WS.Columns(SCols(DCols(Rw).SrcCol).ColId).NumberFormat = "0.00"
                        End If
                    End If

                Next Rw
                WS.Activate()
                ' When A1 was blank at load, a fixed text is written into it before the save.
                If HasA1 Then WS.Range("A1").Formula = "PLACEHOLDER"
                ' Local:=True makes Excel save with the user's regional settings, so the separator
                ' in the CSV follows the local list separator.
                If SaveAsTab Then
                    WS.SaveAs(CF, Excel.XlFileFormat.xlUnicodeText, Local:=True)
                Else
                    WS.SaveAs(CF, Excel.XlFileFormat.xlCSV, Local:=True)
                End If

                ' Close(False) writes nothing further; the text file produced by SaveAs is the
                ' output.
                WS = Nothing
                wb.Close(False)
                wb = Nothing
                y.Quit()
            Else
                ' The load failed or was cancelled: the workbook is closed unsaved and Excel is
                ' quit.
                If WS IsNot Nothing Then WS = Nothing
                If wb IsNot Nothing Then
                    wb.Close(False)
                    wb = Nothing
                End If
                If y IsNot Nothing Then
                    y.Quit()
                    y = Nothing
                End If
            End If

        Catch ex As Exception
            ' The same cleanup runs on any error so no Excel instance is left running, then the
            ' exception is rethrown.
            If WS IsNot Nothing Then WS = Nothing
            If wb IsNot Nothing Then
                wb.Close(False)
                wb = Nothing
            End If
            If y IsNot Nothing Then
                y.Quit()
                y = Nothing
            End If
            Throw ex
        End Try

        Return ret
    End Function
    ''' <summary>
    ''' Returns the next invoice number for a VAT number, or an empty string. The first request per
    ''' VAT number in a run asks DataCon, and later requests count on from the value cached in
    ''' InvNoCol.
    ''' </summary>
    Protected Function PrepNextInvNo(ByVal Prefix As String, ByVal InvNoCol As Dictionary(Of String, Long), ByVal VRN As String) As String
        Dim VAT As String = Replace(VRN, " ", "")
        Dim ret As String = ""
        ' Spaces are removed and exactly nine digits must remain; anything else returns an empty
        ' string.
        If VAT <> "" AndAlso System.Text.RegularExpressions.Regex.IsMatch(VAT, "^[0-9]{9}$") Then
            Dim LVRN As Long = -1


            ' A cached VAT number counts up by one and wraps from 99999 back to 1, keeping five
            ' digits.
            If InvNoCol.ContainsKey(VAT) Then
                LVRN = InvNoCol(VAT) + 1
                If LVRN > 99999 Then LVRN = 1
                InvNoCol(VAT) = LVRN

            Else
                ' Only a positive answer from DataCon is cached. A zero or negative answer yields
                ' an empty string, and the next row with that VAT number asks again.
                Dim NxtInvNo As Long = 0
                With My.Application.DataCon
                    NxtInvNo = .GetNextInvNoOnVRN(VAT)
                End With
                If NxtInvNo > 0 Then
                    LVRN = NxtInvNo
                    InvNoCol.Add(VAT, LVRN)
                End If
            End If

            ' Zero-padded to five digits: prefix PFX with number 42 gives PFX00042.
            If LVRN > 0 Then ret = Prefix & Format(LVRN, "00000")
        End If
        Return ret
    End Function

    ''' <summary>
    ''' Reads one value from a form-style sheet. With UseCellName it reads the mapped cell by its
    ''' address or name. Otherwise it finds a label and reads the cell beside it (DataInCols) or
    ''' below it. The result is trimmed, with optional blank-to-0 and dash-to-0 conversion.
    ''' </summary>
    Protected Function GetText(ByVal WS As Excel.Worksheet, ByVal FN As String, ByVal STxt() As String, ByVal UseCellName As Boolean, ByVal DataInCols As Boolean, ByVal fg0IfBlank As Boolean, ByVal fg0IfDash As Boolean, ByVal NbrFrmt As String) As String
        Dim ret As String = ""
        If UseCellName Then
            If FN <> "" Then
                ' Keys gives the DCols index, and the field's SrcName is used as a range
                ' reference. Any error reading it leaves the result empty.
                Dim CIdx As String = Keys(UCase(FN))
                Dim E As ColMatching.Frmts = DCols(CInt(CIdx))
                If E.SrcCol >= 0 Then
                    Try
                        ' Text returns the displayed string, so setting NumberFormat first makes
                        ' the read value follow that format.
                        If NbrFrmt <> "" Then WS.Range(E.SrcName).NumberFormat = NbrFrmt
                        ret = WS.Range(E.SrcName).Text
                    Catch ex As Exception

                    End Try
                End If
            End If
        Else
            Dim Srch As Boolean = True
            ' A label saved in the default mapping profile for this field takes priority over the
            ' built-in search texts.
            Dim MapNm As String = LoadDefMappingForField(FN)
            If MapNm <> "" Then
                Dim R As Excel.Range = findRange(WS, MapNm)
                If R IsNot Nothing Then
                    ' DataInCols takes the value to the right of the label; otherwise the value is
                    ' taken from the cell below it.
                    If DataInCols Then
                        If NbrFrmt <> "" Then R.Offset(0, 1).NumberFormat = NbrFrmt
                        ret = R.Offset(0, 1).Text
                    Else
                        If NbrFrmt <> "" Then R.Offset(1, 0).NumberFormat = NbrFrmt
                        ret = R.Offset(1, 0).Text
                    End If
                    Srch = False
                End If
            End If
            ' Fallback labels are tried in array order, and the first one found wins.
            If Srch AndAlso STxt IsNot Nothing Then
                For I As Integer = 0 To UBound(STxt)
                    Dim R2 As Excel.Range = findRange(WS, STxt(I))
                    If R2 IsNot Nothing Then
                        If DataInCols Then
                            If NbrFrmt <> "" Then R2.Offset(0, 1).NumberFormat = NbrFrmt
                            ret = R2.Offset(0, 1).Text
                        Else
                            If NbrFrmt <> "" Then R2.Offset(1, 0).NumberFormat = NbrFrmt
                            ret = R2.Offset(1, 0).Text
                        End If
                        Exit For
                    End If
                Next I
            End If
        End If
        ret = Trim(ret)
        If fg0IfBlank AndAlso Trim(ret) = "" Then ret = "0"
        If fg0IfDash AndAlso Trim(ret) = "-" Then ret = "0"
        Return ret
    End Function

    ''' <summary>
    ''' One source header: Nm is its text, ColId its 1-based column (a row number when loaded by
    ''' _LoadSSRowHdr), and FID the matched DCols index or -1.
    ''' </summary>
    Protected Structure SpreadsheetCols
        Dim Nm As String
        Dim ColId As Integer
        Dim FID As Integer
    End Structure
    ''' <summary>
    ''' SC is the number of entries filled in SCols; AddSSCol grows the array one entry at a time.
    ''' </summary>
    Protected SCols() As SpreadsheetCols
    Protected SC As Integer
    ''' <summary>
    ''' One import problem: R identifies the row and Msg describes it. Filled by AddExc.
    ''' </summary>
    Public Structure Exceptions
        Dim R As String
        Dim Msg As String
    End Structure

    Public GenIRMark() As String
    Public GenClass() As String
    Public GenVRegNo() As String
    Public Stats() As VELROLIXSubmitter.SubmitterStats
    Public _SERVSTAT As String
    ''' <summary>
    ''' Target field list. Each entry's SrcCol is an SCols index (-1 when unmapped) and SrcName the
    ''' linked header text. DC is used as the count of its entries.
    ''' </summary>
    Protected DCols() As ColMatching.Frmts
    Protected DC As Integer

    ''' <summary>
    ''' Same header matching as the file loaders, but over a jagged array already in memory. Row 0
    ''' holds the headers, or, with InCols, element 0 of each row holds them. Returns False when no
    ''' header is found or the dialog is cancelled.
    ''' </summary>
    Protected Function LoadCSVColsHdr(ByVal DC()() As String, ByVal InCols As Boolean, ByVal NR As Long, ByVal NC As Long, ByVal Typ As String) As Boolean
        Dim ret As Boolean = False

        Try

            Dim Rw As Integer = 1
            LoadFormats2013()

            LoadDefMapping()
            Dim MaxR As Long = NR
            Dim MaxC As Long = NC
            ' With headers running down the rows, rows and columns swap roles: MaxC becomes NR
            ' (one header per row) and MaxR becomes NC.
            If InCols Then
                MaxR = NC
                MaxC = NR
            End If

            IncPBMax(MaxR - 1)

            SC = 0
            Dim SrchTxt As String = Me.SrchTxt
            HasSrchField = False
            TitleField = ""
            HeaderField = ""
            Dim HasA1 As Boolean = False
            Dim RC As Long = 0

            For Rw = 1 To MaxC
                Dim s As String = ""
                If InCols Then
                    s = DC(Rw - 1)(0)
                Else
                    Dim C As Integer = Rw - 1
                    ' A header row shorter than MaxC reads its missing positions as empty, and
                    ' those are skipped.
                    If C <= UBound(DC(0)) Then s = DC(0)(C)
                End If
                If s <> "" Then
                    If HSCol < 0 AndAlso Replace(UCase(s), " ", "") = UCheckIncludeCol Then
                        HSCol = Rw - 1

                    Else
                        ' Rw is 1-based, so GetCellData's ColId - 1 maps back to the array index.
                        AddSSCol(s, Rw, False)
                        RC += 1
                    End If

                End If
            Next Rw

            ret = True


            If RC = 0 Then
                If Typ <> "" Then
                    MsgBox("No " & Typ & " headers found", MsgBoxStyle.Exclamation, "   Import Data")
                Else
                    MsgBox("No headers found", MsgBoxStyle.Exclamation, "   Import Data")
                End If
                ret = False
            ElseIf Not PerfectMatch() Then
                Dim F As New frmColHdrs
                F.SetLabel(TitleField, HeaderField)
                PopLists(F, "")
                F.Ref = Me
                F.ShowDialog()
                ret = F.IsOK
            End If

        Catch ex As Exception
            Throw ex
        End Try

        Return ret
    End Function

    ''' <summary>
    ''' Reads the header record of delimited file F with TextFieldParser using Del and the quote
    ''' setting DE, links the headers and may show the dialog. It counts the data records into NR,
    ''' and with GenMissingInvNo and a mapped InvoiceNumber rewrites F through SaveCalcDataCSV. CF
    ''' is set to F because the file is read directly.
    ''' </summary>
    Protected Function _LoadCSVColsHdr(ByRef F As String, ByRef CF As String, ByRef NR As Long, ByVal Del As String, ByVal DE As Boolean, ByVal Typ As String, Optional ByVal SetMissing As Boolean = False, Optional ByVal PreFix As String = "") As Boolean
        Dim ret As Boolean = False

        Dim Flds As FileIO.TextFieldParser = Nothing
        Try
            Dim RC As Long = 0
            Dim c As Integer
            LoadFormats2013()
            LoadDefMapping()
            Flds = New FileIO.TextFieldParser(F)
            SC = 0

            ' Unlike the worksheet loaders, this loader resets the include column on every run.
            HSCol = -1
            Flds.TextFieldType = FileIO.FieldType.Delimited
            Flds.SetDelimiters(Del)
            Flds.HasFieldsEnclosedInQuotes = DE
            Dim CurrentRow As String()
            Dim InvDateCnr As Integer = -1
            Dim NoInvNoCol As Integer = -1


            If Not Flds.EndOfData Then
                'Read the headers 
                CurrentRow = Flds.ReadFields()
                For c = 0 To UBound(CurrentRow)
                    If CurrentRow(c) <> "" Then
                        Dim s As String = TrimTxt(CurrentRow(c))

                        If HSCol < 0 AndAlso Replace(UCase(s), " ", "") = UCheckIncludeCol Then
                            HSCol = c

                        Else
                            ' c + 1 keeps ColId 1-based, like sheet columns.
                            AddSSCol(s, c + 1, False)
                            RC += 1
                        End If

                    End If
                Next c
            End If

            CF = F
            ret = True

            If RC = 0 Then
                If Typ <> "" Then
                    MsgBox("No " & Typ & " headers found", MsgBoxStyle.Exclamation, "   Import Data")
                Else
                    MsgBox("No headers found", MsgBoxStyle.Exclamation, "   Import Data")
                End If
                ret = False
            ElseIf Not PerfectMatch() Then

                Dim F1 As New frmColHdrs
                F1.SetLabel(TitleField, HeaderField)
                PopLists(F1, "")
                F1.Ref = Me
                F1.ShowDialog()
                ret = F1.IsOK
            End If

            NR = 0
            ' Counts the remaining records even after a cancel. A line that fails to parse has its
            ' exception ignored but has already been counted.
            Do While Not Flds.EndOfData
                NR += 1

                Try
                    CurrentRow = Flds.ReadFields()
                Catch ex As Exception
                End Try

            Loop
            Flds.Close()

            ' The rewrite runs only after a successful mapping, and only when the invoice number
            ' field has a source column.
            If ret AndAlso GenMissingInvNo Then
                If HasRow("InvoiceNumber") Then
                    SaveCalcDataCSV(F, Del, DE, PreFix)
                End If
            End If

            ' Grows the progress bar by two steps per record minus one; 10 records add 19.
            Dim I1 As Integer = CInt((NR * 2) - 1)
            IncPBMax(I1)
        Catch ex As Exception
            If Flds IsNot Nothing Then Flds.Close()
            Throw New Exception(ex.Message, ex)
        End Try
        Return ret
    End Function
    ''' <summary>
    ''' Returns how many rows below row RC the first row with text in any of columns 1 to 10 lies,
    ''' or -1 when no such row exists within the used row count.
    ''' </summary>
    Protected Function GetHeaderRowOffset(ByVal WS As Excel.Worksheet, ByVal RC As Integer) As Integer
        Dim ret As Integer = -1
        Dim TURC As Integer = WS.UsedRange.Rows.Count
        Dim R As Integer
        For R = RC + 1 To TURC
            If CBool(WS.Cells(R, 1).Text <> "") _
                OrElse CBool(WS.Cells(R, 2).Text <> "") _
                OrElse CBool(WS.Cells(R, 3).Text <> "") _
                OrElse CBool(WS.Cells(R, 4).Text <> "") _
                OrElse CBool(WS.Cells(R, 5).Text <> "") _
                OrElse CBool(WS.Cells(R, 6).Text <> "") _
                OrElse CBool(WS.Cells(R, 7).Text <> "") _
                OrElse CBool(WS.Cells(R, 8).Text <> "") _
                OrElse CBool(WS.Cells(R, 9).Text <> "") _
                OrElse CBool(WS.Cells(R, 10).Text <> "") Then
                ret = R - RC
                Exit For
            End If
        Next R
        Return ret
    End Function
    ''' <summary>
    ''' Checks A1 first with a case-insensitive InStr. Failing that, it uses UsedRange.Find, which
    ''' returns Nothing when the text is absent; callers test for Nothing.
    ''' </summary>
    Protected Function findRange(ByVal WS As Excel.Worksheet, ByVal STxt As String) As Excel.Range
        Dim ret As Excel.Range = WS.Range("A1")
        If InStr(ret.Text, STxt, CompareMethod.Text) = 0 Then ret = WS.UsedRange.Find(STxt)
        Return ret
    End Function

    ''' <summary>
    ''' Appends header N with column Col to SCols and looks up its field through
    ''' ColMatching.GetColID. On a match, the field records the header text and this SCols index, so
    ''' a later header matching the same field replaces the earlier link.
    ''' </summary>
    Protected Sub AddSSCol(ByRef N As String, ByRef Col As Integer, ByVal IsCN As Boolean)
        ReDim Preserve SCols(SC)
        SCols(SC).Nm = N
        SCols(SC).ColId = Col
        Dim p As Integer = InStr(N, "!")
        If IsCN AndAlso p > 0 Then
            ' With IsCN, only the text after "!" is matched: "Data!Total" is matched as "Total".
            SCols(SC).FID = ColMatching.GetColID(DCols, Mid(N, p + 1))
        Else
            SCols(SC).FID = ColMatching.GetColID(DCols, N)
        End If


        If SCols(SC).FID > -1 Then
            DCols(SCols(SC).FID).SrcName = N
            DCols(SCols(SC).FID).SrcCol = SC
        End If
        SC += 1
    End Sub
    ''' <summary>
    ''' Rebuilds every link from the dialog's list view. All header-side FIDs and field-side links
    ''' are cleared first. Each item's Tag is a DCols index and its second subitem's Tag an SCols
    ''' index. A blank source text gives -1.
    ''' </summary>
    Protected Sub IImport_GetResData(ByRef lv As ListView) Implements _IImport.GetResData
        Dim I As Integer
        Dim c As Integer = SC - 1
        For I = 0 To c
            SCols(I).FID = -1

        Next I

        Dim Maxz As Integer = DC - 1
        For I = 0 To Maxz
            DCols(I).SrcCol = -1
            DCols(I).SrcName = ""
        Next I

        Maxz = lv.Items.Count - 1
        For I = 0 To Maxz
            Dim DID As Integer = Val(lv.Items(I).Tag)
            Dim SID As Integer = -1
            If lv.Items(I).SubItems.Count > 0 Then
                If lv.Items(I).SubItems(1).Text <> "" Then SID = Val(lv.Items(I).SubItems(1).Tag)
            End If
            DCols(DID).SrcName = lv.Items(I).SubItems(1).Text
            DCols(DID).SrcCol = SID

        Next I

    End Sub
    ''' <summary>
    ''' Returns False only when at least one header is unmatched and at least one field has no
    ''' source. For example, 5 headers with one unknown but all 4 fields mapped returns True, so no
    ''' dialog is shown.
    ''' </summary>
    Protected Function PerfectMatch() As Boolean
        Dim ret As Boolean = True
        Dim I As Integer
        Dim c As Integer = SC - 1
        For I = 0 To c
            If SCols(I).FID = -1 Then
                ret = False
                Exit For
            End If

        Next I
        If Not ret Then
            ret = True
            Dim Maxz As Integer = DC - 1
            For I = 0 To Maxz
                If DCols(I).SrcCol < 0 Then
                    ret = False
                    Exit For
                End If
            Next I
        End If
        Return ret
    End Function
    ''' <summary>
    ''' Signatures of the callbacks handed to frmColHdrs; SaveMapping, PopulateMappingProf and
    ''' ListMappings match them.
    ''' </summary>
    Public Delegate Function dlg_SaveMapping(ByVal lv As ListView, ByVal ProfileName As String, ByVal Def As Boolean) As Boolean
    Public Delegate Sub dlg_PopulateMappingProf(ByVal lv As ListView, ByVal PNm As String)
    Public Delegate Sub dlg_ListMappings(ByVal lst As ListBox, ByVal CurrName As String)

    ''' <summary>
    ''' Prepares the mapping dialog. It wires the profile callbacks and fills lvPairings with one
    ''' row per field: the item Tag holds the field index and the second subitem holds the source
    ''' name, with its Tag holding the SCols index or -1. lstH lists only the headers that no field
    ''' claimed.
    ''' </summary>
    Protected Sub PopLists(ByRef frm As frmColHdrs, ByVal subTyp As String)

        frm.SaveMappingProfDlg = AddressOf SaveMapping
        frm.ListProfMapsDlg = AddressOf ListMappings
        frm.PopulateMappingProfDlg = AddressOf PopulateMappingProf
        frm.SubTyp = subTyp
        frm.LoadedMapping = DefMappingName
        frm.UpdatedMapping = False

        frm.lvPairings.Items.Clear()
        Dim I As Integer
        Dim Maxz As Integer = DC - 1
        For I = 0 To Maxz
            With frm.lvPairings.Items.Add(DCols(I).Nm)
                .Text = DCols(I).Nm
                .Tag = CStr(I)
                If DCols(I).SrcCol >= 0 Then
                    .SubItems.Add(DCols(I).SrcName)
                Else
                    .SubItems.Add("")
                End If
                .SubItems(1).Tag = CStr(DCols(I).SrcCol)
            End With
        Next I
        ' Each unmatched header is listed with its SCols index as the value, which the dialog can
        ' put back into the subitem Tag.
        frm.lstH.Items.Clear()
        Maxz = SC - 1
        For I = 0 To Maxz
            If SCols(I).FID < 0 Then
                Dim ct As Object = frm.lstH.Items.Count
                frm.lstH.Items.Insert(ct, New LandaVio.Lists.ListFld(SCols(I).Nm, I))
            End If
        Next I

    End Sub
    ''' <summary>
    ''' Name of the profile chosen by LoadDefMapping; the dialog shows it as the loaded mapping.
    ''' </summary>
    Protected DefMappingName As String

    Protected Function SaveMapping(ByVal lv As ListView, ByVal ProfileName As String, ByVal Def As Boolean) As Boolean
        Try
            Dim sn = SectionName
            Dim FName As String = MappingsFile
            Dim xMLDom As New XmlDocument
            If My.Computer.FileSystem.FileExists(FName) Then
                xMLDom.Load(FName)
            End If
            Dim Node As XmlNode
            Node = xMLDom.SelectSingleNode("mappings")
            If Node Is Nothing Then
                Node = xMLDom.CreateElement("mappings")
                xMLDom.AppendChild(Node)
            End If
            Dim SNode As XmlNode = Nothing
            ' The section type is quoted directly in the XPath, while the profile name goes
            ' through XPathLiteral.
            SNode = Node.SelectSingleNode("section[@Type='" & sn & "']")
            If SNode Is Nothing Then
                SNode = xMLDom.CreateElement("section")
                Dim sa As XmlAttribute = xMLDom.CreateAttribute("Type")
                sa.Value = sn
                SNode.Attributes.Append(sa)
                Node.AppendChild(SNode)
            End If
            Dim PNode As XmlNode = SNode.SelectSingleNode("Profile[@Name=" & XPathLiteral(ProfileName) & "]")
            If PNode Is Nothing Then
                PNode = xMLDom.CreateElement("Profile")
                Dim nn As XmlAttribute = xMLDom.CreateAttribute("Name")
                nn.Value = ProfileName
                PNode.Attributes.Append(nn)
                SNode.AppendChild(PNode)
            Else
                ' RemoveAll clears attributes as well as the child Map nodes, so the Name
                ' attribute has to be added back.
                PNode.RemoveAll()

                Dim nn As XmlAttribute = xMLDom.CreateAttribute("Name")
                nn.Value = ProfileName
                PNode.Attributes.Append(nn)
            End If

            ' Only rows that have a source are written. The field name is upper-cased because
            ' every lookup searches with UCase.
            For Each ls As ListViewItem In lv.Items
                Dim E As String = ls.SubItems(1).Text
                If E <> "" Then

                    Dim nd As XmlNode
                    Dim Fld As String = UCase(ls.Text)
                    nd = xMLDom.CreateElement("Map")
                    Dim na As XmlAttribute = xMLDom.CreateAttribute("Field")
                    na.Value = Fld
                    nd.Attributes.Append(na)
                    Dim na2 As XmlAttribute = xMLDom.CreateAttribute("Src")
                    na2.Value = E
                    nd.Attributes.Append(na2)
                    PNode.AppendChild(nd)
                End If
            Next ls

            ' Def stores this profile's name in the section's Default attribute, creating the
            ' attribute if needed.
            If Def Then
                Dim d As XmlAttribute = SNode.SelectSingleNode("@Default")
                If d Is Nothing Then
                    d = xMLDom.CreateAttribute("Default")
                    d.Value = ProfileName
                    SNode.Attributes.Append(d)
                Else
                    d.Value = ProfileName
                End If

            End If
            xMLDom.Save(FName)
            Return True

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Error Occurred")
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Fills the dialog's list view with one row per field, taking each field's source from profile
    ''' PNm. A missing file or profile gives rows with empty sources. A read error is ignored, and
    ''' the rows built so far are still added.
    ''' </summary>
    Protected Sub PopulateMappingProf(ByVal lv As ListView, ByVal PNm As String)
        Dim sn = SectionName
        Dim FName As String = MappingsFile
        Dim LN As New List(Of ListViewItem)
        lv.Items.Clear()
        If My.Computer.FileSystem.FileExists(FName) Then

            Try
                Dim xdoc As New XmlDocument
                xdoc.Load(FName)

                Dim xrd As String = "mappings/section[@Type='" & sn & "']"

                Dim xp As String = xrd & "/Profile[@Name=" & XPathLiteral(PNm) & "]/Map"
                Dim Maxz1 As Integer = UBound(DCols)
                For I As Integer = 0 To Maxz1
                    Dim lvi As New ListViewItem
                    lvi.Name = DCols(I).Nm
                    lvi.Text = DCols(I).Nm
                    Dim sd As String = ""
                    Dim na As XmlNode = xdoc.SelectSingleNode(xp & "[@Field='" & UCase(DCols(I).Nm) & "']/@Src")
                    If Not na Is Nothing Then sd = na.Value
                    ' The subitem Tag gets the index of the loaded header whose name matches the
                    ' saved source, or -1.
                    lvi.SubItems.Add(sd).Tag = GetID(sd)
                    LN.Add(lvi)
                Next I

            Catch ex As Exception

            End Try

        End If

        lv.Items.AddRange(LN.ToArray)
    End Sub

    ''' <summary>
    ''' Compares names ignoring spaces and case, so "Net Amount" matches "NETAMOUNT". Returns the
    ''' first matching SCols index, or -1 when nothing matches or SCols is empty.
    ''' </summary>
    Private Function GetID(ByVal nm As String) As Long
        Dim Ret As Long = -1
        Dim S As String = Replace(nm, " ", "")
        If Not (SCols Is Nothing) Then
            Dim Maxz As Integer = UBound(SCols)
            For I As Integer = 0 To Maxz
                If StrComp(S, Replace(SCols(I).Nm, " ", ""), CompareMethod.Text) = 0 Then
                    Ret = I
                    Exit For
                End If
            Next I
        End If
        Return Ret
    End Function

    ''' <summary>
    ''' Lists the profile names of this section. The default profile shows " (Default)" in the text,
    ''' while the ListFld value keeps the plain name. CurrName is selected; if it is absent, the
    ''' index stays -1 and nothing is selected.
    ''' </summary>
    Protected Sub ListMappings(ByVal lst As ListBox, ByVal CurrName As String)
        Dim sn = SectionName
        Dim ind As Integer = -1
        Dim FName As String = MappingsFile
        lst.Items.Clear()
        If My.Computer.FileSystem.FileExists(FName) Then
            Try
                Dim xdoc As New XmlDocument
                xdoc.Load(FName)

                Dim xp As String = "mappings/section[@Type='" & sn & "']"
                Dim ndDef As XmlNode = xdoc.SelectSingleNode(xp & "/@Default")

                Dim Def As String = ""
                If Not ndDef Is Nothing Then Def = ndDef.Value

                Dim xpName As String = xp & "/Profile/@Name"
                Dim ns As XmlNodeList = xdoc.SelectNodes(xpName)
                Dim Maxz As Integer = ns.Count - 1
                For I As Integer = 0 To Maxz
                    Dim nm As String = ns(I).Value
                    If nm = CurrName Then ind = I
                    Dim DNm As String = nm
                    If Def = nm Then DNm = DNm & " (Default)"
                    lst.Items.Insert(I, New LandaVio.Lists.ListFld(DNm, nm))
                Next I
                lst.SelectedIndex = ind
            Catch ex As Exception

            End Try
        End If
    End Sub
    ''' <summary>
    ''' Names the section of the mappings file used by this importer and the type passed to
    ''' CreateImportRec.
    ''' </summary>
    Protected MustOverride ReadOnly Property SectionName() As String
    ''' <summary>
    ''' 0-based position of the include-flag column in a data row, or -1 when there is none.
    ''' ValidRow and ValidRowSF read it.
    ''' </summary>
    Public HSCol As Integer = -1
    ''' <summary>
    ''' Appends E to m, separated by ", " when m already has text.
    ''' </summary>
    Protected Sub AddToMsg(ByRef m As String, ByVal E As String)
        If m <> "" Then m = m & ", "
        m = m & E
    End Sub
    ''' <summary>
    ''' Layout used by GetCellDataDt to slice CSV dates into yyyy-mm-dd; it starts as DateFormat.
    ''' </summary>
    Public CSV_DateForm As String = DateFormat
    ''' <summary>
    ''' Accepts only digits, spaces, dashes and commas. It strips the separators and left-pads to
    ''' nine digits: "12-345" becomes "000012345". Longer numbers, other characters, or input with
    ''' no digits come back unchanged.
    ''' </summary>
    Protected Function ProcessVRN(ByVal s As String) As String
        Dim ret As String = s
        If s <> "" AndAlso System.Text.RegularExpressions.Regex.IsMatch(s, "^[0-9 \-,]+$") Then
            Dim S2 As String = s.Replace(" ", "").Replace("-", "").Replace(",", "")
            If Len(S2) > 0 AndAlso Not Len(S2) > 9 Then
                ret = Right(New String("0"c, 9) & S2, 9)
            End If
        End If
        Return ret
    End Function

    ''' <summary>
    ''' Normalises a reporting period word to M, Q, A or O, case-insensitively. Anything else is
    ''' returned unchanged, with its original case.
    ''' </summary>
    Protected Function ProcRP(ByVal s As String) As String
        Dim Ret As String = s
        Dim Uc As String = UCase(s)
        Select Case Uc
            Case "M", "MONTH", "MONTHLY"
                Return "M"
            Case "Q", "QUARTER", "QUARTERLY"
                Return "Q"
            Case "Y", "A", "YEAR", "ANNUAL", "YEARLY", "ANNUALLY"
                Return "A"
            Case "O", "OTHER"
                Return "O"
            Case Else
                Return Ret
        End Select

    End Function

    ''' <summary>
    ''' Case-sensitive check for the codes ProcRP produces; an empty value is accepted.
    ''' </summary>
    Protected Function ValidReportingPeriod(ByVal s As String) As Boolean
        Dim ret As String = s
        Select Case ret
            Case "", "M", "Q", "A", "O"
                Return True
            Case Else
                Return False
        End Select
    End Function
    ''' <summary>
    ''' Period O requires an empty start month. A blank month or blank period passes. Otherwise the
    ''' month must be an integer in range: only 1 for M, 1 to 3 for Q, 1 to 12 for A. Any other
    ''' period code fails.
    ''' </summary>
    Protected Function ValidStartMonth(ByVal s As String, ByVal rp As String) As Boolean
        If UCase(rp) = "O" Then
            Return CBool(s = "")
        Else
            If s = "" Or rp = "" Then Return True
            Dim iVal As Integer
            If Int32.TryParse(s, iVal) Then
                Select Case UCase(rp)
                    Case "M"
                        Return iVal = 1
                    Case "Q"
                        Return iVal >= 1 And iVal <= 3
                    Case "A"
                        Return iVal >= 1 And iVal <= 12
                    Case Else
                        Return False
                End Select
            Else
                Return False
            End If
        End If

    End Function

    ''' <summary>
    ''' Uses the positions of yyyy, mm and dd in format F (case-insensitive) to cut the parts out of
    ''' S at the same offsets. With F "dd/mm/yyyy", the day comes from characters 1 to 2, the month
    ''' from 4 to 5 and the year from 7 to 10. A part that isn't all digits becomes YYYY, MM or DD.
    ''' Blank S is returned as is.
    ''' </summary>
    Private Function GenDateString(ByVal S As String, ByVal F As String) As String
        If Trim(S) <> "" Then
            Dim yp As Integer = InStr(F, "yyyy", CompareMethod.Text)
            Dim yy As String = ""
            If yp > 0 Then yy = Mid(S, yp, 4)
            If Not yy Like "[0-9][0-9][0-9][0-9]" Then yy = "YYYY"
            Dim mp As Integer = InStr(F, "mm", CompareMethod.Text)
            Dim mm As String = ""
            If mp > 0 Then mm = Mid(S, mp, 2)
            If Not mm Like "[0-9][0-9]" Then mm = "MM"
            Dim dp As Integer = InStr(F, "dd", CompareMethod.Text)
            Dim dd As String = ""
            If dp > 0 Then dd = Mid(S, dp, 2)
            If Not dd Like "[0-9][0-9]" Then dd = "DD"
            Return yy & "-" & mm & "-" & dd
        Else
            Return S
        End If
    End Function

    ''' <summary>
    ''' Keeps a leading minus and removes one currency character directly after it: "-$12.50"
    ''' becomes "-12.50". Separators inside the number are left alone.
    ''' </summary>
    Protected Function StripOutSymbols(ByVal s As String) As String
        Dim Sgn As String = ""
        Dim ret As String = s
        If ret.StartsWith("-") Then
            Sgn = "-"
            ret = Mid(ret, 2)
        End If
        If ret.StartsWith("$") OrElse ret.StartsWith("£") OrElse Left(ret, 1) = "�" Then ret = Mid(ret, 2)
        ret = Sgn & ret
        Return ret
    End Function

#Region "Progress Bar"
    ''' <summary>
    ''' Both controls must be assigned before any progress method runs, because the methods use PB
    ''' directly.
    ''' </summary>
    Public PB As System.Windows.Forms.ProgressBar
    Public Lbl As System.Windows.Forms.Label
    ''' <summary>
    ''' Resets the bar with a base maximum of 3 when GO is set, otherwise 5. The loaders then grow
    ''' it with IncPBMax.
    ''' </summary>
    Protected Sub InitPB(Optional ByRef GO As Boolean = False)
        PB.Minimum = 0
        PB.Maximum = IIf(GO, 3, 5)
        PB.Value = 0
    End Sub

    ''' <summary>
    ''' Stops at Maximum instead of overflowing, and lets the UI process messages every 20 steps.
    ''' </summary>
    Protected Sub IncPB()
        If PB.Value < PB.Maximum Then PB.Value += 1
        If PB.Value Mod 20 = 0 Then My.Application.DoEvents()
    End Sub
    ''' <summary>
    ''' Adds the size of N to the maximum, so a negative count still enlarges it.
    ''' </summary>
    Protected Sub IncPBMax(ByRef N As Integer)
        PB.Maximum += Math.Abs(N)
    End Sub

    ''' <summary>
    ''' Total row count used by InitPBRC as the bar maximum.
    ''' </summary>
    Public RC As Long

    Protected Sub InitPBRC()
        PB.Minimum = 0
        PB.Maximum = CInt(RC)
        PB.Value = 0

    End Sub
    ''' <summary>
    ''' Replaces the maximum with the size of N.
    ''' </summary>
    Protected Sub InitPBMax(ByRef N As Integer)
        PB.Maximum = Math.Abs(N)
    End Sub
#End Region

    ''' <summary>
    ''' Case-insensitive extension check: "a.Xml" counts.
    ''' </summary>
    Protected Function IsXML(ByVal f As String) As Boolean
        Dim FI As System.IO.FileInfo = My.Computer.FileSystem.GetFileInfo(f)
        Dim Ext As String = UCase(FI.Extension)
        If Ext.StartsWith(".") Then Ext = Mid(Ext, 2)
        Return Ext = "XML"
    End Function
    Protected Function IsCSV(ByVal f As String) As Boolean
        Dim FI As System.IO.FileInfo = My.Computer.FileSystem.GetFileInfo(f)
        Dim Ext As String = UCase(FI.Extension)
        If Ext.StartsWith(".") Then Ext = Mid(Ext, 2)
        Return Ext = "CSV"
    End Function
    ''' <summary>
    ''' Registers the import of file f with the upper-cased section name.
    ''' </summary>
    Protected Function CreateImportRec(ByVal f As String) As Long
        Return My.Application.DataCon.CreateImportRec(f, UCase(SectionName))
    End Function

    ''' <summary>
    ''' Mappings.xml inside xmlPath, adding a backslash when xmlPath lacks one.
    ''' </summary>
    Protected ReadOnly Property MappingsFile() As String
        Get
            Dim Tmp As String = xmlPath
            If Not Tmp.EndsWith("\") Then Tmp = Tmp & "\"
            Tmp = Tmp & "Mappings.xml"
            Return Tmp
        End Get
    End Property

    ''' <summary>
    ''' Appends one record to E and advances the count EC. The message is also added to Msgs,
    ''' comma-separated.
    ''' </summary>
    Protected Sub AddExc(ByRef E() As Exceptions, ByRef EC As Integer, ByRef R As String, ByRef M As String, Optional ByRef Msgs As String = "")
        ReDim Preserve E(EC)
        E(EC).R = R
        E(EC).Msg = M
        EC += 1
        Msgs = Msgs & IIf(Msgs <> "", ", ", "") & M
    End Sub

    ''' <summary>
    ''' Returns the saved source label for one field from the section's chosen profile, or an empty
    ''' string when there is no file, no chosen profile, no entry, or a read error.
    ''' </summary>
    Protected Function LoadDefMappingForField(ByVal PNm As String) As String
        Dim ret As String = ""
        Dim sn = SectionName
        Dim FName As String = MappingsFile
        If My.Computer.FileSystem.FileExists(FName) Then

            Try
                Dim xdoc As New XmlDocument
                xdoc.Load(FName)
                Dim xp As String = "mappings/section[@Type='" & sn & "']"
                Dim ns As XmlNodeList = xdoc.SelectNodes(xp & "/Profile")
                Dim PFName As String = ""
                ' A single profile is used even without a Default. With two or more, only the
                ' Default attribute chooses; without one, no mapping applies.
                Select Case ns.Count
                    Case 0
                        PFName = ""
                    Case 1
                        PFName = ImportXML.GetXMLAttr(ns(0), "@Name")
                    Case Is >= 2

                        Dim na As XmlAttribute = xdoc.SelectSingleNode(xp & "/@Default")
                        If Not na Is Nothing Then PFName = na.Value
                End Select

                If PFName <> "" Then
                    Dim xpmap As String = xp & "/Profile[@Name=" & XPathLiteral(PFName) & "]/Map"
                    Dim nsmap As XmlNodeList = xdoc.SelectNodes(xpmap & "[@Field='" & UCase(PNm) & "']/@Src")
                    If nsmap.Count > 0 Then
                        ' When several Map entries exist for the field, the last one wins.
                        For cnt As Integer = 0 To nsmap.Count - 1
                            ret = Trim(nsmap(cnt).Value)

                        Next cnt

                    End If

                End If
            Catch ex As Exception

            End Try

        End If

        Return ret
    End Function

    ''' <summary>
    ''' Loads the chosen profile (same rule as LoadDefMappingForField) into every field's
    ''' PosSrcName, which holds all saved source labels for that field. It walks DCols, so the field
    ''' list must already exist; each loader calls LoadFormats2013 just before it.
    ''' </summary>
    Protected Sub LoadDefMapping()
        Dim sn = SectionName
        Dim FName As String = MappingsFile
        If My.Computer.FileSystem.FileExists(FName) Then

            Try
                Dim xdoc As New XmlDocument
                xdoc.Load(FName)
                Dim xp As String = "mappings/section[@Type='" & sn & "']"
                Dim ns As XmlNodeList = xdoc.SelectNodes(xp & "/Profile")
                Dim PFName As String = ""
                Select Case ns.Count
                    Case 0
                        PFName = ""
                    Case 1
                        PFName = ImportXML.GetXMLAttr(ns(0), "@Name")
                    Case Is >= 2

                        Dim na As XmlAttribute = xdoc.SelectSingleNode(xp & "/@Default")
                        If Not na Is Nothing Then PFName = na.Value
                End Select

                If PFName <> "" Then
                    Dim xpmap As String = xp & "/Profile[@Name=" & XPathLiteral(PFName) & "]/Map"
                    Dim Maxz1 As Integer = UBound(DCols)
                    For I As Integer = 0 To Maxz1
                        ' Set only when a profile is chosen, so a section without one leaves the
                        ' previous name in place.
                        DefMappingName = PFName
                        ' Cleared first, so a field with no entry in this profile keeps no labels
                        ' from an earlier load.
                        DCols(I).PosSrcName = Nothing
                        Dim nsmap As XmlNodeList = xdoc.SelectNodes(xpmap & "[@Field='" & UCase(DCols(I).Nm) & "']/@Src")
                        If nsmap.Count > 0 Then
                            ReDim Preserve DCols(I).PosSrcName(nsmap.Count - 1)
                            For cnt As Integer = 0 To nsmap.Count - 1
                                DCols(I).PosSrcName(cnt) = Trim(nsmap(cnt).Value)

                            Next cnt

                        End If

                    Next I
                End If
            Catch ex As Exception

            End Try

        End If
    End Sub
#Region "Get Cell Data"
    ''' <summary>
    ''' Like GetCellData, but for CSV input the value is rebuilt as yyyy-mm-dd using CSV_DateForm. A
    ''' whitespace-only result becomes empty.
    ''' </summary>
    Protected Function GetCellDataDt(ByVal Flds() As String, ByVal N As String, ByVal CSV As Boolean) As String

        Dim ret As String = ""

        ' Field name, then Keys, then the DCols entry, then its SCols entry, then ColId - 1 as the
        ' index into the row. A row shorter than that index gives an empty string.
        Dim C As Long = CLng(Keys(UCase(N)))
        Dim E As ColMatching.Frmts = DCols(C)
        If E.SrcCol >= 0 Then
            Dim c1 As Integer = SCols(E.SrcCol).ColId - 1
            If c1 < Flds.Length Then ret = Trim(Flds(c1))
            If CSV Then ret = GenDateString(ret, CSV_DateForm)

        End If
        If Trim(ret) = "" Then ret = ""
        Return ret
    End Function

    ''' <summary>
    ''' 0-based row index of the field's mapped column, or -1 when unmapped.
    ''' </summary>
    Protected Function GetCellIndex(ByVal N As String) As Integer
        Dim ret As Integer = -1


        Dim C As Long = CLng(Keys(UCase(N)))
        Dim E As ColMatching.Frmts = DCols(C)
        If E.SrcCol >= 0 Then
            Dim c1 As Integer = SCols(E.SrcCol).ColId - 1
            ret = c1
        End If

        Return ret
    End Function

    ''' <summary>
    ''' True when the field has a source column; HasRow makes the same check.
    ''' </summary>
    Protected Function HasColumnMapped(ByVal N As String) As Boolean
        Dim ret As Boolean = False


        Dim C As Long = CLng(Keys(UCase(N)))
        Dim E As ColMatching.Frmts = DCols(C)
        If E.SrcCol >= 0 Then
            ret = True
        End If

        Return ret
    End Function

    ''' <summary>
    ''' Trimmed text of the field's mapped column in row Flds. Unmapped fields and short rows give
    ''' an empty string. With TreatDashesAs0, a lone "-" becomes "0".
    ''' </summary>
    Protected Function GetCellData(ByVal Flds() As String, ByVal N As String, Optional ByVal TreatDashesAs0 As Boolean = False) As String

        Dim ret As String = ""


        Dim C As Long = CLng(Keys(UCase(N)))
        Dim E As ColMatching.Frmts = DCols(C)
        If E.SrcCol >= 0 Then
            Dim c1 As Integer = SCols(E.SrcCol).ColId - 1
            If c1 < Flds.Length Then ret = Trim(Flds(c1))
        End If
        If Trim(ret) = "-" And TreatDashesAs0 Then ret = "0"
        If Trim(ret) = "" Then ret = ""
        Return ret
    End Function

    ''' <summary>
    ''' Same check as HasColumnMapped; _LoadCSVColsHdr uses it to decide whether invoice numbers can
    ''' be filled.
    ''' </summary>
    Protected Function HasRow(ByVal N As String) As Boolean

        Dim ret As Boolean = False
        Dim C As Long = CLng(Keys(UCase(N)))
        Dim E As ColMatching.Frmts = DCols(C)
        If E.SrcCol >= 0 Then
            ret = True
        End If
        Return ret
    End Function
    ''' <summary>
    ''' As GetCellData, but a blank value or a lone dash comes back as "0", for numeric fields.
    ''' </summary>
    Protected Function GetCellData0IfBlank(ByVal Flds() As String, ByVal N As String) As String

        Dim ret As String = ""
        Dim C As Long = CLng(Keys(UCase(N)))
        Dim E As ColMatching.Frmts = DCols(C)
        If E.SrcCol >= 0 Then
            Dim c1 As Integer = SCols(E.SrcCol).ColId - 1
            If c1 < Flds.Length Then ret = Trim(Flds(c1))
        End If
        If Trim(ret) = "-" Then ret = "0"
        If Trim(ret) = "" Then ret = "0"
        Return ret
    End Function

    ''' <summary>
    ''' Upper-cased, trimmed value passed to RTI.PadString with length 9 and a space.
    ''' </summary>
    Protected Function GetCellDataN(ByVal Flds() As String, ByVal N As String) As String
        Dim ret As String = ""
        Dim C As Long = CLng(Keys(UCase(N)))
        Dim E As ColMatching.Frmts = DCols(C)
        Dim c1 As Integer
        If E.SrcCol >= 0 Then
            c1 = SCols(E.SrcCol).ColId - 1
            If c1 < Flds.Length Then ret = UCase(Trim(Flds(c1)))
        End If
        Return RTI.PadString(ret, 9, " ")
    End Function
#End Region
#Region "Data Validation"
    ''' <summary>
    ''' Inclusive length check: mn 1, mx 3 accepts "A" to "ABC".
    ''' </summary>
    Protected Function ValidStringL(ByVal S As String, ByVal mn As Integer, ByVal mx As Integer) As Boolean
        Dim ln As Integer = Len(S)
        Return ln >= mn And ln <= mx
    End Function
    ''' <summary>
    ''' Accepts only uppercase A to Z, exactly l letters, or any number of letters (including none)
    ''' when l is 0 or less.
    ''' </summary>
    Protected Function ValidNameLC(ByVal S As String, ByVal l As Integer) As Boolean
        Return Text.RegularExpressions.Regex.IsMatch(S, "^[A-Z]" & IIf(l <= 0, "*", "{" & l & "}") & "$")
    End Function
    ''' <summary>
    ''' Builds a digits-only pattern. Negative bounds count as 0. mn 0, mx 0 accepts any run of
    ''' digits, including an empty string. mn 9, mx 9 needs exactly nine digits, and reversed bounds
    ''' are swapped.
    ''' </summary>
    Protected Function ValidNumberL(ByVal S As String, ByVal mn As Integer, ByVal mx As Integer) As Boolean
        Dim LMin As Integer = IIf(mn < 0, 0, mn)
        Dim LMax As Integer = IIf(mx < 0, 0, mx)
        Dim Rxp As String = ""
        Select Case LMin
            Case Is < LMax
                Rxp = "^[0-9]{" & LMin & "," & LMax & "}$"
            Case LMax
                If LMin = 0 Then
                    Rxp = "^[0-9]*$"
                Else
                    Rxp = "^[0-9]{" & LMax & "}$"
                End If
            Case Is > LMax
                Rxp = "^[0-9]{" & LMax & "," & LMin & "}$"
        End Select

        Return Text.RegularExpressions.Regex.IsMatch(S, Rxp)
    End Function
    ''' <summary>
    ''' Accepts a single character that appears in TI.
    ''' </summary>
    Protected Function ValidSelectedTI(ByVal S As String, ByVal TI As String) As Boolean
        Dim RXP As String = "^[" & TI & "]$"
        Return Text.RegularExpressions.Regex.IsMatch(S, RXP)
    End Function

    ''' <summary>
    ''' Accepts exactly one character from 0, 2, 3, 4, 5 or 6.
    ''' </summary>
    Protected Function ValidTI(ByVal S As String) As Boolean
        Dim RXP As String = "^[023456]$"
        Return Text.RegularExpressions.Regex.IsMatch(S, RXP)
    End Function

    ''' <summary>
    ''' Case-insensitive: TRUE, YES, T, Y and 1 are True; everything else is False.
    ''' </summary>
    Protected Function YesNoVal(ByRef S As String) As Boolean
        Dim ret As Boolean = False
        Dim S1 As String = UCase(S)
        Select Case S1
            Case "TRUE", "YES", "T", "Y", "1"
                ret = True
            Case Else
                Return False
        End Select
        Return ret
    End Function

#End Region
#Region "CSV"
    ''' <summary>
    ''' Returns data row L. With InCols the table is read sideways, taking element L of every inner
    ''' array and using blanks where an array is missing or too short. Otherwise it returns D(L), or
    ''' Nothing past the end.
    ''' </summary>
    Protected Function GetRowCSV(ByVal D()() As String, ByVal L As String, ByVal InCols As Boolean) As String()
        Dim Ret() As String = Nothing
        If InCols Then
            Dim lst As New List(Of String)
            For I As Integer = 0 To UBound(D)
                Dim s As String = ""
                If Not (D(I) Is Nothing) AndAlso UBound(D(I)) >= L Then
                    s = D(I)(L)
                End If
                lst.Add(s)

            Next I
            Ret = lst.ToArray
        Else
            If D IsNot Nothing AndAlso L <= UBound(D) Then Ret = D(L)
        End If

        Return Ret
    End Function
    ''' <summary>
    ''' A row needs at least one non-empty field. When an include column is set, the result then
    ''' depends only on that column's value through RTI.SToB, with a blank value when the row is too
    ''' short.
    ''' </summary>
    Protected Function ValidRow(ByVal Fld() As String) As Boolean
        Dim ret As Boolean = False
        If Fld IsNot Nothing Then
            Dim i As Integer
            For i = 0 To UBound(Fld)
                If Fld(i) <> "" Then
                    ret = True
                    Exit For

                End If

            Next i
        End If

        If ret AndAlso HSCol > -1 Then
            Dim F As String = ""
            If HSCol <= UBound(Fld) Then F = Fld(HSCol)
            ret = RTI.SToB(F)
        End If

        Return ret
    End Function

    ''' <summary>
    ''' Same as ValidRow, but DataFnd is set True whenever any field has text; it is never reset
    ''' here. Without an include column, the field at index DF must pass IsDate, and an out-of-range
    ''' DF fails.
    ''' </summary>
    Protected Function ValidRowSF(ByVal Fld() As String, ByVal DF As Integer, ByRef DataFnd As Boolean) As Boolean
        Dim ret As Boolean = False
        If Fld IsNot Nothing Then
            Dim i As Integer
            For i = 0 To UBound(Fld)
                If Fld(i) <> "" Then
                    ret = True
                    Exit For

                End If

            Next i
        End If
        If ret Then DataFnd = True
        If ret AndAlso HSCol > -1 Then
            Dim F As String = ""
            If HSCol <= UBound(Fld) Then F = Fld(HSCol)
            ret = RTI.SToB(F)
        ElseIf ret Then
            Dim DT As String = ""
            If DF <= UBound(Fld) And DF >= 0 Then DT = Fld(DF)
            If Not IsDate(DT) Then ret = False
        End If

        Return ret
    End Function

#End Region
    ''' <summary>
    ''' Rewrites the delimited file with blank invoice numbers filled. Output goes to F &amp;
    ''' "_VELROLIX" first, and F is replaced only if at least one number was generated. The
    ''' temporary file is deleted in both cases.
    ''' </summary>
    Protected Sub SaveCalcDataCSV(ByVal F As String, ByVal Del As String, ByVal DE As Boolean, ByVal Prefix As String)
        ' LIN caches the last number per VAT number for this run, and PF adds the two-digit
        ' current year to the prefix, as in the worksheet path.
        Dim LIN As New Dictionary(Of String, Long)
        Dim PF As String = Prefix & Format(Now, "yy")

        Dim SW As StreamWriter = Nothing
        Dim FileP As TextFieldParser = Nothing
        Try
            Dim tempF As String = F & "_VELROLIX"
            SW = New IO.StreamWriter(tempF, False)
            FileP = New FileIO.TextFieldParser(F)
            FileP.TextFieldType = FileIO.FieldType.Delimited
            FileP.SetDelimiters(Del)
            FileP.HasFieldsEnclosedInQuotes = DE
            Dim LineR As Long = 1

            If Not FileP.EndOfData Then
                'Get Header row
                Dim headerS As String()

                ' The header record is written back unchanged.
                headerS = FileP.ReadFields
                SW.WriteLine(GenerateSting(headerS, Del))
                Do While Not FileP.EndOfData
                    Dim rd As String() = FileP.ReadFields
                    ' Rows with no text pass through unchanged; only rows with content can receive
                    ' a number.
                    If Array.Exists(rd, AddressOf NotIsBlank) Then
                        ' The VAT number is normalised with ProcessVRN before PrepNextInvNo checks
                        ' it for nine digits, so "123 456 789" is accepted.
                        Dim VRN As String = ProcessVRN(GetCellData(rd, "VATRegNo"))
                        If VRN = "" Then VRN = DefVRN
                        Dim INo As String = GetCellData(rd, "InvoiceNumber")
                        If INo = "" Then
                            INo = PrepNextInvNo(PF, LIN, VRN)
                            If INo <> "" Then SetCellDatacsv(rd, "InvoiceNumber", INo)
                        End If
                    End If

                    LineR += 1
                    ' Every record is written back, whether or not it changed.
                    SW.WriteLine(GenerateSting(rd, Del))
                Loop
                ' Stores the last number used for each VAT number so the next import continues
                ' from it.
                If LIN.Count > 0 Then
                    Dim VAT As String
                    For Each VAT In LIN.Keys
                        With My.Application.DataCon
                            .SetLastInvNoOnVRN(VAT, LIN(VAT))
                        End With
                    Next VAT
                End If
                ' Both files are closed before F is deleted and overwritten, since the open
                ' handles would block those operations.
                SW.Close()
                SW.Dispose()
                SW = Nothing
                FileP.Close()
                FileP.Dispose()
                FileP = Nothing
                System.Windows.Forms.Application.DoEvents()
                If LIN.Count > 0 Then
                    My.Computer.FileSystem.DeleteFile(F)
                    My.Computer.FileSystem.CopyFile(tempF, F, True)

                End If
                My.Computer.FileSystem.DeleteFile(tempF)

            End If

        Catch ex As Exception
            If SW IsNot Nothing Then SW.Close()
            If FileP IsNot Nothing Then FileP.Close()
            Throw ex
        End Try


    End Sub

    ''' <summary>
    ''' Joins the fields with Del. A field containing the delimiter is quoted, with inner quotes
    ''' doubled, unless it already starts and ends with a quote. For example, a,b becomes "a,b".
    ''' Fields without the delimiter are written as they are.
    ''' </summary>
    Protected Function GenerateSting(ByVal R() As String, ByVal Del As String) As String
        Dim s As String = ""
        If R IsNot Nothing Then
            Dim i As Integer
            For i = 0 To UBound(R)
                Dim v As String = R(i)
                If InStr(v, Del) > 0 Then
                    If Not (v.StartsWith("""") And v.EndsWith("""")) Then v = """" & Replace(v, """", """""") & """"
                End If
                If i > 0 Then s = s & Del
                s = s & v
            Next i

        End If
        Return s
    End Function
    ''' <summary>
    ''' Predicates for Array.Exists; SaveCalcDataCSV uses NotIsBlank to detect rows with content.
    ''' </summary>
    Protected Function IsBlank(ByVal s As String) As Boolean
        Return CBool(s = "")
    End Function

    Protected Function NotIsBlank(ByVal s As String) As Boolean
        Return CBool(s <> "")
    End Function

    ''' <summary>
    ''' Writes V into the field's mapped column. A row shorter than that column is grown, and since
    ''' Flds is ByRef the caller gets the longer array: ColId 7 on a 5-field row resizes it to 7
    ''' entries and sets index 6. Unmapped fields are left unchanged.
    ''' </summary>
    Private Sub SetCellDatacsv(ByRef Flds() As String, ByVal N As String, ByVal V As String)

        Dim C As Long = CLng(Keys(UCase(N)))
        Dim E As ColMatching.Frmts = DCols(C)
        If E.SrcCol >= 0 Then
            Dim c1 As Integer = SCols(E.SrcCol).ColId - 1
            If c1 >= Flds.Length Then ReDim Preserve Flds(0 To c1)
            Flds(c1) = V
        End If
    End Sub


End Class
