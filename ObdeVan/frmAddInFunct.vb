Imports System.Windows.Forms
Imports System.Xml
Imports LandaVio.GlobalProcs

Public Class frmAddInFunct

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

    Public Con As LandaVio.DataConnection
    Public XML_Path As String
    Public PinNo As String

    Private Sub CloseBtn_Click(sender As Object, e As EventArgs) Handles CloseBtn.Click
        Me.Close()
    End Sub
    Public Sub PopList()
        Dim NewLVI As ListViewItem
        Dim Lst As New List(Of ListViewItem)
        Dim P As String
        Dim Doc As XmlDocument
        Dim Ndl As XmlNodeList
        Dim Dict As Dictionary(Of String, LandaVio.ProcFuncsRec)
        Dim L As Integer
        Dim S As String

        Try
            SortedLV1.Items.Clear()

            ' For "C:\Data" this reads "C:\Data\Addins.xml". With no path, no file or no Option
            ' nodes, the list is left empty.
            P = XML_Path
            If P = "" Then Exit Sub
            If Not P.EndsWith("\") Then P &= "\"
            P &= "Addins.xml"
            If Not My.Computer.FileSystem.FileExists(P) Then Exit Sub
            Doc = New XmlDocument
            Doc.Load(P)
            AddInCodes.AddCodeToXmlObj(Doc)
            Ndl = Doc.SelectNodes("AddIns/Option")
            If Ndl.Count <= 0 Then Exit Sub

            Dict = Con.GetProcFuncDict

            ' GUI Refresh bug prevents RowScope toggle affecting UI, so only checks second item if first is missing or disabled
            If Not (Dict.ContainsKey("DATAROWS") AndAlso Dict("DATAROWS").Enabled) Then
                If Dict.ContainsKey("DATACOLS") Then
                    If Not Dict("DATACOLS").Enabled Then
                        ' ADDED AT B.07 - Enable ROW SCOPE by default if column scope disabled
                        Con.SetProcFuncEnabled("DATACOLS", True)
                        Dict("DATACOLS").Enabled = True
                    End If
                Else
                    Con.SetProcFuncEnabled("DATACOLS", True)

                    Dim tmpP As New LandaVio.ProcFuncsRec
                    tmpP.Ref = "DATACOLS" : tmpP.Enabled = True
                    Dict.Add("DATACOLS", tmpP)
                End If
            End If

            ' Options that are not of type SYS are listed only when installed.
            For L = 0 To Ndl.Count - 1
                S = GetAtr(Ndl(L), "Key")
                ' add-ins with protection, or exclusive to other software should be omitted here
                If GetAtr(Ndl(L), "Typ") <> "SYS" AndAlso Not AddInCodes.IsAddInInstalled(Con, S, PinNo) Then Continue For
                ' keep setrate out of the list here : should only be available under Exch Rates, for now
                If S = "SETRATE" Then Continue For

                NewLVI = New ListViewItem
                NewLVI.Name = S : NewLVI.Tag = S : NewLVI.Text = ""
                NewLVI.SubItems.Add(Ndl(L).InnerText) ' Add description
                AddCheckedSubItem(NewLVI, GetAtrB(Ndl(L), "IsPurchase"))
                AddCheckedSubItem(NewLVI, GetAtrB(Ndl(L), "IsSales"))
                AddCheckedSubItem(NewLVI, GetAtrB(Ndl(L), "IsVATReturn"))

                ' Options with no stored record show unchecked. A stored non-empty Desc replaces
                ' the XML text.
                NewLVI.Checked = False
                If Dict.ContainsKey(S) Then
                    With Dict(S)
                        NewLVI.Checked = .Enabled
                        If .Desc <> "" Then NewLVI.SubItems(1).Text = .Desc ' Add new description
                    End With
                End If
                Lst.Add(NewLVI)
            Next

            ' Items are added in one call at the end, so any exception leaves the list empty after
            ' the clear above.
            SortedLV1.Items.AddRange(Lst.ToArray)

        Catch Ex As Exception
            MsgBox(Ex.Message & vbCr & "-----" & vbCr & Ex.StackTrace)
        End Try
    End Sub
    ''' <summary>
    ''' A missing attribute gives "".
    ''' </summary>
    Protected Function GetAtr(ByVal Nd As XmlNode, ByVal Nm As String) As String
        Dim B As XmlAttribute
        Dim S As String

        S = ""
        B = Nd.SelectSingleNode("@" & Nm)
        If Not B Is Nothing Then S = B.Value
        B = Nothing

        Return S
    End Function
    ''' <summary>
    ''' A missing attribute gives False.
    ''' </summary>
    Protected Function GetAtrB(ByVal Nd As XmlNode, ByVal Nm As String) As Boolean
        Dim B As XmlAttribute
        Dim F As Boolean

        F = False
        B = Nd.SelectSingleNode("@" & Nm)
        If Not B Is Nothing Then F = SToB(B.Value)
        B = Nothing

        Return F
    End Function

    Private Sub AddCheckedSubItem(ByVal itm As ListViewItem, ByVal fg As Boolean)
        If fg Then
            itm.SubItems.Add("✔")
        Else
            itm.SubItems.Add("")
        End If
    End Sub

    Private Sub frmAddInFunct_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Dim fg As Boolean

        fg = False
        '
        ' Check Date Format For CSV
        '
        If Not ValidDateString(DateFormat.Text) Then
            MsgBox("Please enter a valid CSV Date format.  e.g. DD/MM/YYYY, YYYY-MM-DD or DD.MM.YYYY", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "   Invalid Option")
            DateFormat.Focus()
        Else
            fg = True
        End If

        ' Save Data or Restore Current Values
        If fg Then
            Properties.IgnoreFormat = chkIDF.Checked
            Properties.DateFormat = Me.DateFormat.Text
        Else
            e.Cancel = True
        End If
    End Sub

    Protected fgLoading As Boolean = False
    Private Sub frmAddInFunct_Load(sender As Object, e As EventArgs) Handles Me.Load
        fgLoading = True

        PopList()
        chkIDF.Checked = Properties.IgnoreFormat
        Me.DateFormat.Text = Properties.DateFormat
        ' Any stored value other than XML or CSV selects XLS. The radio handler is not gated by
        ' fgLoading, so that value is saved back as "XLS" during load.
        Select Case UCase(Properties.DefaultIFT)
            Case "XML" : Me.optXML.Checked = True
            Case "CSV" : Me.optCSV.Checked = True
            Case Else : Me.optXLS.Checked = True
        End Select
        fgLoading = False
    End Sub
    Protected IsProcessing As Boolean

    ''' <summary>
    ''' Every check change, including the partner changes made below, is saved to Con before the
    ''' IsProcessing test, so both items of a pair are stored. Changes made while the form loads are
    ''' not saved.
    ''' </summary>
    Private Sub SortedLV1_ItemChecked(sender As Object, e As ItemCheckedEventArgs) Handles SortedLV1.ItemChecked
        If fgLoading Then Exit Sub
        ' Save change to enabled/disabled status over in the main Database connection
        Con.SetProcFuncEnabled(CStr(e.Item.Tag), e.Item.Checked)
        ' If ensures that programattically-set tags don't retrigger the AfterCheck event
        If Not IsProcessing Then
            ' Select checked item to prevent state image bug due to toggling
            IsProcessing = True
            e.Item.Selected = True
            If e.Item.Checked Then
                ' Selecting one of mutually exclusive options untoggles the other...
                Select Case e.Item.Tag
                    Case "DATAROWS" : SortedLV1.Items("DATACOLS").Checked = False
                    Case "DATACOLS" : SortedLV1.Items("DATAROWS").Checked = False
                    Case "SRCHFORDATA" : SortedLV1.Items("SRCHFORTAB").Checked = False
                    Case "SRCHFORTAB" : SortedLV1.Items("SRCHFORDATA").Checked = False
                    Case "GENVR1" : SortedLV1.Items("GENVR2").Checked = False
                    Case "GENVR2" : SortedLV1.Items("GENVR1").Checked = False
                End Select
            Else
                ' ...Deselcting returns them back to default option
                Select Case e.Item.Tag
                    Case "DATAROWS" : SortedLV1.Items("DATACOLS").Checked = True
                    Case "DATACOLS" : SortedLV1.Items("DATAROWS").Checked = True
                End Select
            End If
            'refresh screen while resetting background colour
            System.Windows.Forms.Application.DoEvents()
            IsProcessing = False
        End If

    End Sub

    Private Sub SortedLV1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles SortedLV1.SelectedIndexChanged
    End Sub

    Public ColMap As AddInFunctions.dlgEditMappings
    Private Sub EditCMBtn_Click(sender As Object, e As EventArgs) Handles EditCMBtn.Click
        ' With no ColMap set, the button does nothing.
        If Not ColMap Is Nothing Then
            ColMap.Invoke()
        End If
    End Sub
    ''' <summary>
    ''' Empty input fails. "DD/MM/YYYY" passes. "DDD/MM/YYYY" fails Part A with three D's.
    ''' "D-MM-YYYY-D" passes Part A but has no "DD", so it fails Part B.
    ''' </summary>
    Private Function ValidDateString(s As String) As Boolean
        Dim R As Boolean
        ' Checks that date format contains valid date segment elements and that there are no more D's M's or Y's than is allowed 
        R = False
        If s <> "" Then
            s = UCase(s)
            R = True
            ' Part A : Checks for exactly two D's and M's and four Y's
            If System.Text.RegularExpressions.Regex.Matches(s, "D").Count <> 2 Then R = False
            If System.Text.RegularExpressions.Regex.Matches(s, "M").Count <> 2 Then R = False
            If System.Text.RegularExpressions.Regex.Matches(s, "Y").Count <> 4 Then R = False
            ' Part B : Checks that the D, M and Y segments are appear exactly only once
            If System.Text.RegularExpressions.Regex.Matches(s, "DD").Count <> 1 Then R = False
            If System.Text.RegularExpressions.Regex.Matches(s, "MM").Count <> 1 Then R = False
            If System.Text.RegularExpressions.Regex.Matches(s, "YYYY").Count <> 1 Then R = False
        End If
        Return R
    End Function
    Private Sub optXLS_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles optXLS.CheckedChanged, optXML.CheckedChanged, optCSV.CheckedChanged
        ' Both the radio being cleared and the one being set raise this, so saving only when the
        ' sender is checked stores one value per switch.
        If CType(sender, RadioButton).Checked Then
            ' Need to do this because radio buttons have no index property in VB.Net 2010
            If optXLS.Checked Then
                Properties.DefaultIFT = "XLS"
            ElseIf optXML.Checked Then
                Properties.DefaultIFT = "XML"
            ElseIf optCSV.Checked Then
                Properties.DefaultIFT = "CSV"
            End If
        End If
    End Sub

    Private Sub ViewImpTempBtn_Click(sender As Object, e As EventArgs) Handles ViewImpTempBtn.Click
        Dim frm As New frmVTemps
        frm.ShowDialog()
    End Sub

    Private Sub TxnCodeBtn_Click(sender As Object, e As EventArgs) Handles TxnCodeBtn.Click
        ' NOTE : Need Con to  get SAP SQL Connection string for batch lookups
        Dim frm As New frmTxnCodes

        frm.DataCon = Con
        frm.ShowDialog()
    End Sub
End Class
