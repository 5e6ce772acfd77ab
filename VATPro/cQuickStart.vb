''' <summary>
''' Imports sender names and VAT registrations from a quick-start Excel sheet. ImportData opens the
''' workbook read-only, saves the chosen sheet as a CSV file, closes Excel and then reads the CSV
''' rows with a TextFieldParser. Rows are ignored until a marker row reading "Enter your information
''' below"; after it, the first column is a label and the second is its value. Values collect in a
''' QRRows buffer that pairs VRNs with company names, and SavHasSndr and SaveVATReg decide when the
''' buffer is written through QRRows.Save and replaced. Save writes the sender and then each
''' collected registration linked to that sender's ID through the application's data connection.
''' </summary>
Friend Class cQuickStart
    Inherits cImportBase
    Protected IsSales As Boolean
    Protected Proc As String
    Protected Overrides ReadOnly Property SectionName As String
        Get
            Return "QuickStart"
        End Get
    End Property

    Protected Overrides ReadOnly Property SrchTxt As String
        Get
            Return ""
        End Get
    End Property

    Protected Overrides Sub LoadFormats2013()
        DC = 0
        Keys = New Collection
    End Sub
    ''' <summary>
    ''' NoRecs is reset to 0 and counts only sender records written, not registrations. On any
    ''' failure the parser and Excel are closed and the exception is rethrown, so the function
    ''' returns only True.
    ''' </summary>
    Public Function ImportData(ByRef NoRecs As Long,
                               filename As String) As Boolean
        Dim OK As Boolean
        Dim xlWb As Microsoft.Office.Interop.Excel.Workbook
        Dim xlApp As Microsoft.Office.Interop.Excel.Application
        Dim Sht As Microsoft.Office.Interop.Excel.Worksheet
        Dim rng As Microsoft.Office.Interop.Excel.Range
        Dim sNewFIle As String = ""
        Dim NoRows As Long = 0
        NoRecs = 0
        Dim FParser As Microsoft.VisualBasic.FileIO.TextFieldParser = Nothing
        Try
            Dim LineNo As Integer
            LineNo = 1
            xlApp = New Microsoft.Office.Interop.Excel.Application
            xlWb = xlApp.Workbooks.Open(filename, , True)
            Sht = CType(xlWb.Worksheets(Sheet), Microsoft.Office.Interop.Excel.Worksheet)
            InitPBMax(Sht.UsedRange.Rows.Count)
            SC = 0
            NoRows = Sht.UsedRange.Rows.Count
            sNewFIle = FileProps.CSVFileName

            Sht.Activate()
            ' Local:=True makes Excel write the CSV with the machine's regional list separator,
            ' and the parser below splits on CSVDelimter.
            Sht.SaveAs(sNewFIle, Microsoft.Office.Interop.Excel.XlFileFormat.xlCSV, Local:=True)

            ' Excel is closed without saving before parsing, because after SaveAs the open
            ' workbook is the CSV file itself.
            Sht = Nothing
            xlWb.Close(False)
            xlWb = Nothing
            xlApp.Quit()
            xlApp = Nothing

            FParser = New Microsoft.VisualBasic.FileIO.TextFieldParser(sNewFIle)
            FParser.TextFieldType = FileIO.FieldType.Delimited
            FParser.SetDelimiters(CSVDelimter)
            Dim FndData As Boolean = False
            Dim InMultiLine As Boolean = False
            Dim Rec As New QRRows
            Do While Not FParser.EndOfData
                Lbl.Refresh()
                LineNo = FParser.LineNumber
                Dim Flds() As String = FParser.ReadFields
                If Not FndData Then
                    ' Spaces and colons are stripped before comparing, so "Enter your information
                    ' below:" in the first column turns on data mode from the next row.
                    FndData = UCase(Replace(Replace(Flds(0), " ", ""), ":", "")) = "ENTERYOURINFORMATIONBELOW"
                Else
                    Dim Value As String = ""
                    ' A row with only one field gets an empty value.
                    If UBound(Flds) > 0 Then Value = Flds(1)
                    ' Only spaces are stripped here, so a label with a trailing colon matches no
                    ' case and its row is ignored.
                    Select Case UCase(Replace(Flds(0), " ", ""))
                        ' A blank label row forces the current buffer to be written and a new one
                        ' started.
                        Case ""
                            SavHasSndr(NoRecs, Rec, True)
                        Case "SENDERNAME"
                            If Rec.HasSndrName Then
                                SavHasSndr(NoRecs, Rec, True)
                            End If
                            Rec.SndrName = Value
                            ' The name was just set, so HasSndrName is true and this call always
                            ' writes the buffer. For example, rows VRN A, Company X, Sender Name S
                            ' save S and then the pair (A, X) with S's ID.
                            SavHasSndr(NoRecs, Rec, False)
                        Case "VRN", "VATREG", "VATREGNO", "VATREGISTRATION"
                            ' A second VRN while one is pending pushes the pending pair first. For
                            ' example, VRN A, Company X, VRN B stores (A, X) and leaves B pending.
                            SaveVATReg(NoRecs, Rec, True)
                            Rec.VRN = Value
                        Case "COMPNAME", "COMPANYNAME"
                            SaveVATReg(NoRecs, Rec, False)
                            Rec.CN = Value
                    End Select
                End If
                IncPB()
            Loop
            FParser.Close()
            FParser = Nothing
            ' The last buffer is written after the loop, because the data need not end with a
            ' blank row.
            Rec.Save(NoRecs)
            OK = True
        Catch ex As Exception
            If FParser IsNot Nothing Then
                FParser.Close()
                FParser = Nothing
            End If
            If Sht IsNot Nothing Then Sht = Nothing
            If xlWb IsNot Nothing Then
                xlWb.Close(False)
                xlWb = Nothing
            End If
            If xlApp IsNot Nothing Then
                xlApp.Quit()
                xlApp = Nothing
            End If
            Throw ex
        End Try
        Return OK
    End Function

    ''' <summary>
    ''' Writes and replaces the buffer when forced or when it already holds a sender name; ByRef
    ''' lets the caller's Rec be swapped for the new buffer.
    ''' </summary>
    Private Sub SavHasSndr(ByRef NoRecs As Long,
                           ByRef Rec As QRRows,
                           Force As Boolean)

        If Force OrElse Rec.HasSndrName Then
            Rec.Save(NoRecs)
            Rec = New QRRows
        End If
    End Sub

    ''' <summary>
    ''' Called before a VRN (ISVRN True) or a company name is stored. It writes the buffer if it
    ''' holds a sender. Otherwise it closes the pending pair only when the incoming field is already
    ''' filled.
    ''' </summary>
    Private Sub SaveVATReg(ByRef NoRecs As Long,
                           ByRef Rec As QRRows,
                           ISVRN As Boolean)

        If Rec.HasSndrName Then
            Rec.Save(NoRecs)
            Rec = New QRRows
        Else
            If (ISVRN AndAlso Rec.HasVRN) OrElse
                (Not ISVRN AndAlso Rec.HasCompName) Then
                Rec.SaveReg()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Buffer for one sender and its registrations. Each Has flag records that its label was seen,
    ''' even when the value was empty.
    ''' </summary>
    Public Class QRRows
        Protected m_HasSndrName As Boolean = False
        Protected m_sndrName As String
        Protected m_HasVRN As Boolean = False
        Protected m_HasCN As Boolean = False
        Protected m_VRN As String
        Protected m_CompName As String
        Protected Regs As New List(Of SubVatReg)
        Public Sub Save(ByRef NoRecs As Long)
            Dim SndrID As String = ""

            ' A pending pair is moved into the list whether or not there is a sender name.
            If HasVRN Or HasCompName Then
                Me.SaveReg()
            End If
            If HasSndrName Then
                ' If the sender name is empty, no sender is saved and SndrID stays "", so the
                ' registrations are saved with an empty sender ID.
                If m_sndrName <> "" Then
                    Dim SndrRec As New LandaVio.SenderRec
                    SndrRec.SenderName = m_sndrName
                    My.Application.DataCon.SaveSenderRec(SndrRec, False)
                    ' The ID is read back after SaveSenderRec so the registrations below can point
                    ' to this sender.
                    SndrID = SndrRec.sndrID
                    NoRecs += 1
                End If
            End If
            If Regs.Count > 0 Then
                For Each VR In Regs
                    ' Pairs with both values empty are skipped. In VB a Nothing string compares
                    ' equal to "".
                    If VR.VRN <> "" OrElse VR.CompName <> "" Then
                        Dim VATRec As New LandaVio.VATReg
                        ' Input "123 456 789" gives "123 456 7" here, but without spaces it is
                        ' nine digits, so "123456789" is used. "GB123456789" fails the pattern and
                        ' stays "GB1234567".
                        VATRec.VRN = Left(VR.VRN, 9)
                        ' If(…, "") turns a Nothing result from Replace into "" before the regex
                        ' test.
                        Dim VAT2 As String = If(Replace(VR.VRN, " ", ""), "")
                        If System.Text.RegularExpressions.Regex.IsMatch(VAT2, "^[0-9]{9}$") Then
                            VATRec.VRN = VAT2
                        End If
                        VATRec.CompanyName = VR.CompName
                        VATRec.sndrID = SndrID
                        My.Application.DataCon.SaveVATReg(VATRec, False)
                    End If
                Next
            End If
        End Sub
        Public Property SndrName As String
            Get
                Return m_sndrName
            End Get
            Set(value As String)
                m_sndrName = value
                m_HasSndrName = True
            End Set
        End Property
        Public ReadOnly Property HasSndrName As Boolean
            Get
                HasSndrName = m_HasSndrName
            End Get
        End Property
        Public Property VRN As String
            Get
                Return m_VRN
            End Get
            Set(value As String)
                m_VRN = value
                m_HasVRN = True
            End Set
        End Property
        Public ReadOnly Property HasVRN As Boolean
            Get
                HasVRN = m_HasVRN
            End Get
        End Property
        Public Property CN As String
            Get
                Return m_CompName
            End Get
            Set(value As String)
                m_CompName = value
                m_HasCN = True
            End Set
        End Property
        Public ReadOnly Property HasCompName As Boolean
            Get
                HasCompName = m_HasCN
            End Get
        End Property
        ''' <summary>
        ''' Moves the pending VRN and company name into Regs as one pair and clears them, so the
        ''' next VRN or company name starts a new pair.
        ''' </summary>
        Public Sub SaveReg()
            If m_HasVRN OrElse m_HasCN Then
                Regs.Add(New SubVatReg(m_VRN, m_CompName))
                m_VRN = ""
                m_CompName = ""
                m_HasVRN = False
                m_HasCN = False
            End If
        End Sub
    End Class
    Public Rows() As QRRows = Nothing

    ''' <summary>
    ''' One VRN and company-name pair collected by QRRows.SaveReg.
    ''' </summary>
    Public Class SubVatReg
        Public VRN As String
        Public CompName As String
        Public Sub New(fVRN As String, fCompName As String)
            VRN = fVRN
            CompName = fCompName
        End Sub
    End Class
End Class
