' Edits the column-mapping profiles kept in one XML file, which groups them into three sections
' picked by the option buttons. Choosing a section reloads the profile list. Choosing a profile
' fills the grid with one row per expected column and its mapped source. Choosing a row copies it
' into the two text boxes for editing. Each save, default or delete action loads the whole file,
' creates any missing mappings, section or profile nodes, applies the change and saves it, and
' then the list and grid are rebuilt from disk. _ProfileName and _CurrName carry the selected
' profile across these rebuilds.
Imports LandaVio.Lists

Friend Class frmEditMp
	Inherits System.Windows.Forms.Form
	Public IsOK As Boolean = False
	''' <summary>
	''' The profile that Save, Set as Default and Delete act on; it is emptied on every showProfile
	''' call and is refilled only when a profile is selected.
	''' </summary>
	Public _ProfileName As String = ""
	''' <summary>
	''' The name ListMappings tries to reselect after a rebuild; showProfile does not clear it, so
	''' it survives the list being rebuilt.
	''' </summary>
	Public _CurrName As String = ""

	''' <summary>
	''' The value matched against a section's Type attribute; it falls back to VATRet whenever
	''' neither the purchases nor the sales option is checked.
	''' </summary>
	Protected ReadOnly Property SectionName() As String
		Get
			If optP.Checked Then
				SectionName = "Purchases"
			ElseIf optS.Checked Then
				SectionName = "Sales"
			Else
				SectionName = "VATRet"
			End If
		End Get
	End Property

	''' <summary>
	''' Builds a new array on each call, and its order sets the row order in the grid; for purchases
	''' and sales, DB_UseTxnCode swaps the VATRate and EC/overseas columns for TxnCode.
	''' </summary>
	Protected ReadOnly Property SpreadSheetName() As String()
		Get
			If optP.Checked Then
				If DB_UseTxnCode = True Then
					Return {"VATRegNo", "InvoiceNumber", "Description", "InvDate", "PaytDate", _
							"NetAmount", "GrossAmount", "Notes", "RecVAT", "NonRecVAT", "TxnCode"}
				Else
					Return {"VATRegNo", "InvoiceNumber", "Description", "InvDate", "PaytDate", _
							"NetAmount", "GrossAmount", "VATRate", "Notes", "ECMbrState", "RecVAT", _
							"NonRecVAT", "OverseasServTxn"}
				End If
			ElseIf optS.Checked Then
				If DB_UseTxnCode = True Then
					Return {"VATRegNo", "InvoiceNumber", "Description", "InvDate", "PaytDate", _
							"NetAmount", "GrossAmount", "Notes", "VATAmount", "TxnCode"}
				Else
					Return {"VATRegNo", "InvoiceNumber", "Description", "InvDate", "PaytDate", _
							"NetAmount", "GrossAmount", "VATRate", "Notes", "VATAmount", "ECMbrState"}
				End If
			Else
				Return {"VATRegNo", "PeriodStart", "PeriodEnd", "ReturnDue", "VATDueOnOutputs", _
						"VATDueOnECAcquisitions", "TotalVATDue", "VATReclaimedOnAllInputs", _
						"NetVATPaidOrReceived", "TotalValueOfAllOutputs", "TotalValueOfAllInputs", _
						"TotalValueOfECSupplies", "TotalValueOfECAcquisitions"}
			End If
		End Get
	End Property

	Private Sub CancelBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelBtn.Click
		Me.Close()
	End Sub

	Private Sub lstH_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstH.SelectedIndexChanged
		showProfile()
	End Sub

	''' <summary>
	''' Clears the text boxes and _ProfileName first so that, with no profile selected, nothing
	''' stale can be saved, and an empty selection also empties the grid.
	''' </summary>
	Private Sub showProfile()
		txtSS.Text = ""
		txtSys.Text = ""
		_ProfileName = ""
		Dim selProf As ListFld = lstH.SelectedItem
		If selProf Is Nothing Then
			lvPairings.Items.Clear()
			Exit Sub
		End If
		_ProfileName = selProf.Ref
		_CurrName = selProf.Ref
		PopulateMappingProf(lvPairings, selProf.Ref, SpreadSheetName)
	End Sub

	Private Sub frmEditMp_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
		InitList(True)
	End Sub

	''' <summary>
	''' With Reset set, the remembered profile is forgotten so that the first listed profile gets
	''' selected; the closing showProfile call also clears the grid when the list is empty.
	''' </summary>
	Protected Sub InitList(ByVal Reset As Boolean)
		If Reset = True Then
			_CurrName = ""
			_ProfileName = ""
		End If
		ListMappings(lstH)
		showProfile()
	End Sub

	''' <summary>
	''' Adds a backslash only when xmlPath lacks one, so "C:\Data" and "C:\Data\" both give
	''' "C:\Data\Mappings.xml".
	''' </summary>
	Protected ReadOnly Property MappingsFile() As String
		Get
			Dim Pth As String = xmlPath
			If Not Pth.EndsWith("\") Then Pth = Pth & "\"
			Return Pth & "Mappings.xml"
		End Get
	End Property

	''' <summary>
	''' Sets or removes one field's Src for a profile in the current section; an empty FN still
	''' creates the section and profile and saves the file; on any error a message is shown and
	''' False is returned, so callers refresh only on success.
	''' </summary>
	Protected Function SaveMapping(ByVal ProfileName As String, ByVal FN As String, ByVal Val As String) As Boolean
		Try
			Dim Sect As String = SectionName
			Dim MapPath As String = MappingsFile
			Dim res As New Xml.XmlDocument
			' When the file is missing the document starts out empty, so the first save creates
			' the file.
			If My.Computer.FileSystem.FileExists(MapPath) Then res.Load(MapPath)
			Dim mpg As Xml.XmlNode = res.SelectSingleNode("mappings")
			If mpg Is Nothing Then
				mpg = res.CreateElement("mappings")
				res.AppendChild(mpg)
			End If
			Dim secNd As Xml.XmlNode = Nothing
			' The section type is quoted directly because it is one of three fixed values, while
			' profile names are passed through XPathLiteral.
			secNd = mpg.SelectSingleNode("section[@Type='" & Sect & "']")
			If secNd Is Nothing Then
				secNd = res.CreateElement("section")
				Dim attrN As Xml.XmlAttribute = res.CreateAttribute("Type")
				attrN.Value = Sect
				secNd.Attributes.Append(attrN)
				mpg.AppendChild(secNd)
			End If
			Dim ProfNd As Xml.XmlNode
			ProfNd = secNd.SelectSingleNode("Profile[@Name=" & XPathLiteral(ProfileName) & "]")
			If ProfNd Is Nothing Then
				ProfNd = res.CreateElement("Profile")
				Dim attrN As Xml.XmlAttribute = res.CreateAttribute("Name")
				attrN.Value = ProfileName
				ProfNd.Attributes.Append(attrN)
				secNd.AppendChild(ProfNd)
			End If
			If FN <> "" Then
				' Field names are stored upper-cased, for example InvDate becomes INVDATE, to
				' match the UCase lookup in PopulateMappingProf.
				Dim fieldName As String = UCase(FN)
				Dim MpNd As Xml.XmlNode
				MpNd = ProfNd.SelectSingleNode("Map[@Field='" & fieldName & "']")
				' An empty value removes the Map element instead of storing a blank Src.
				If Val = "" Then
					'Delete
					If Not MpNd Is Nothing Then ProfNd.RemoveChild(MpNd)
				Else
					If MpNd Is Nothing Then
						MpNd = res.CreateElement("Map")
						Dim atFN As Xml.XmlAttribute = res.CreateAttribute("Field")
						atFN.Value = fieldName
						MpNd.Attributes.Append(atFN)
						ProfNd.AppendChild(MpNd)
					End If
					Dim nd As Xml.XmlAttribute
					nd = MpNd.SelectSingleNode("@Src")
					If nd Is Nothing Then
						nd = res.CreateAttribute("Src")
						nd.Value = Val
						MpNd.Attributes.Append(nd)
					Else
						nd.Value = Val
					End If
				End If
			End If
			res.Save(MapPath)
			Return True
		Catch ex As Exception
			MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Error Occurred")
			Return False
		End Try
	End Function

	''' <summary>
	''' Makes sure the profile exists and, when IsDef is set, points the section's Default attribute
	''' at it, replacing any earlier default; with IsDef clear the existing default is left alone.
	''' </summary>
	Protected Function UpdateProf(ByVal ProfileName As String, ByVal IsDef As Boolean) As Boolean
		Try
			Dim Sect As String = SectionName
			Dim MapPath As String = MappingsFile
			Dim res As New Xml.XmlDocument
			If My.Computer.FileSystem.FileExists(MapPath) Then res.Load(MapPath)
			Dim mpg As Xml.XmlNode = res.SelectSingleNode("mappings")
			If mpg Is Nothing Then
				mpg = res.CreateElement("mappings")
				res.AppendChild(mpg)
			End If
			Dim secNd As Xml.XmlNode = Nothing
			secNd = mpg.SelectSingleNode("section[@Type='" & Sect & "']")
			If secNd Is Nothing Then
				secNd = res.CreateElement("section")
				Dim attrN As Xml.XmlAttribute = res.CreateAttribute("Type")
				attrN.Value = Sect
				secNd.Attributes.Append(attrN)
				mpg.AppendChild(secNd)
			End If
			Dim ProfNd As Xml.XmlNode
			ProfNd = secNd.SelectSingleNode("Profile[@Name=" & XPathLiteral(ProfileName) & "]")
			If ProfNd Is Nothing Then
				ProfNd = res.CreateElement("Profile")
				Dim attrN As Xml.XmlAttribute = res.CreateAttribute("Name")
				attrN.Value = ProfileName
				ProfNd.Attributes.Append(attrN)
				secNd.AppendChild(ProfNd)
			End If
			If IsDef Then
				Dim attrN As Xml.XmlAttribute = secNd.SelectSingleNode("@Default")
				If attrN Is Nothing Then
					attrN = res.CreateAttribute("Default")
					attrN.Value = ProfileName
					secNd.Attributes.Append(attrN)
				Else
					attrN.Value = ProfileName
				End If
			End If
			res.Save(MapPath)
			Return True
		Catch ex As Exception
			MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Error Occurred")
			Return False
		End Try
	End Function

	''' <summary>
	''' Removes the profile if it is present; the Default attribute is dropped only when it names
	''' this profile, and a missing section is still created and saved.
	''' </summary>
	Protected Function DeleteProfile(ByVal ProfileName As String, ByVal IsDef As Boolean) As Boolean
		Try
			Dim Sect As String = SectionName
			Dim MapPath As String = MappingsFile
			Dim res As New Xml.XmlDocument
			If My.Computer.FileSystem.FileExists(MapPath) Then res.Load(MapPath)
			Dim mpg As Xml.XmlNode = res.SelectSingleNode("mappings")
			If mpg Is Nothing Then
				mpg = res.CreateElement("mappings")
				res.AppendChild(mpg)
			End If
			Dim secNd As Xml.XmlNode = Nothing
			secNd = mpg.SelectSingleNode("section[@Type='" & Sect & "']")
			If secNd Is Nothing Then
				secNd = res.CreateElement("section")
				Dim attrN As Xml.XmlAttribute = res.CreateAttribute("Type")
				attrN.Value = Sect
				secNd.Attributes.Append(attrN)
				mpg.AppendChild(secNd)
			End If
			Dim ProfNd As Xml.XmlNode
			ProfNd = secNd.SelectSingleNode("Profile[@Name=" & XPathLiteral(ProfileName) & "]")
			If Not ProfNd Is Nothing Then secNd.RemoveChild(ProfNd)
			If IsDef Then
				Dim defAt As Xml.XmlAttribute = secNd.Attributes("Default")
				If Not defAt Is Nothing AndAlso defAt.Value = ProfileName Then secNd.Attributes.Remove(defAt)
			End If
			res.Save(MapPath)
			Return True
		Catch ex As Exception
			MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Error Occurred")
			Return False
		End Try
	End Function

	''' <summary>
	''' Builds one row per header with the mapped Src, or an empty string, as its subitem, and adds
	''' all rows at once at the end; a missing file gives an empty grid, and if reading fails the
	''' rows built before the failure are still shown.
	''' </summary>
	Protected Sub PopulateMappingProf(ByVal lv As ListView, ByVal PNm As String, ByVal Hdrs() As String)
		Dim prName As String = SectionName
		Dim MapPath As String = MappingsFile
		Dim collc As New List(Of System.Windows.Forms.ListViewItem)
		lv.Items.Clear()
		If My.Computer.FileSystem.FileExists(MapPath) Then
			Try
				Dim res As New Xml.XmlDocument
				res.Load(MapPath)
				Dim secPath As String = "mappings/section[@Type='" & prName & "']"
				Dim SrPath As String = secPath & "/Profile[@Name=" & XPathLiteral(PNm) & "]/Map"
				' The bound comes from SpreadSheetName while Hdrs is indexed, so Hdrs must have at
				' least that many entries.
				For I As Integer = 0 To UBound(SpreadSheetName)
					Dim Itx As New ListViewItem
					Itx.Name = Hdrs(I)
					Itx.Text = Hdrs(I)
					Dim vl As String = ""
					' For example, header InvDate in the Sales section queries
					' mappings/section[@Type='Sales']/Profile[@Name=…]/Map[@Field='INVDATE']/@Src.
					Dim nd As Xml.XmlNode = res.SelectSingleNode(SrPath & "[@Field='" & UCase(Hdrs(I)) & "']/@Src")
					If Not nd Is Nothing Then vl = nd.Value
					Itx.SubItems.Add(vl)
					collc.Add(Itx)
				Next I
			Catch ex As Exception
			End Try
		End If
		lv.Items.AddRange(collc.ToArray)
	End Sub

	''' <summary>
	''' Lists the section's profiles in file order, showing " (Default)" after the default while
	''' ListFld keeps the bare name as Ref, then reselects _CurrName or else the first item.
	''' </summary>
	Protected Sub ListMappings(ByVal lst As ListBox)
		Dim prName As String = SectionName
		Dim selI As Integer = -1
		Dim MapPath As String = MappingsFile
		lst.Items.Clear()
		If My.Computer.FileSystem.FileExists(MapPath) Then
			Try
				Dim res As New Xml.XmlDocument
				res.Load(MapPath)
				Dim secPath As String = "mappings/section[@Type='" & prName & "']"
				Dim nm As Xml.XmlAttribute = res.SelectSingleNode(secPath & "/@Default")
				Dim DefT As String = ""
				If Not nm Is Nothing Then DefT = nm.Value
				Dim profExpr As String = secPath & "/Profile/@Name"
				Dim vls As Xml.XmlNodeList = res.SelectNodes(profExpr)
				For I As Integer = 0 To vls.Count - 1
					Dim vl As String = vls(I).Value
					' If two profiles share a name, the later one is the one selected.
					If vl = _CurrName Then selI = I
					Dim dsp As String = vl
					If DefT = vl Then dsp = dsp & " (Default)"
					lst.Items.Insert(I, New ListFld(dsp, vl))
				Next I
				' For example, an empty _CurrName with three profiles gives index 0, so the first
				' profile is selected.
				If selI < 0 And lst.Items.Count > 0 Then selI = 0
				lst.SelectedIndex = selI
				' The handler is called directly as well; if setting SelectedIndex already raised
				' the event, the grid is simply rebuilt a second time.
				If selI > -1 Then lstH_SelectedIndexChanged(Nothing, Nothing)
			Catch ex As Exception
			End Try
		End If
	End Sub

	''' <summary>
	''' A switch fires this for both the unchecked and the newly checked button, and only the
	''' checked one reloads, so each switch reloads once.
	''' </summary>
	Private Sub opt_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optS.CheckedChanged, optVR.CheckedChanged, optP.CheckedChanged
		Dim b As RadioButton = sender
		If b.Checked Then
			InitList(True)
		End If
	End Sub

	''' <summary>
	''' Copies the field name and its mapped source into the edit boxes; the source box is set only
	''' when a subitem exists.
	''' </summary>
	Private Sub lvPairings_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lvPairings.SelectedIndexChanged
		If lvPairings.SelectedItems.Count > 0 Then
			Dim itm As ListViewItem = lvPairings.SelectedItems(0)
			txtSys.Text = itm.Text
			If itm.SubItems.Count > 1 Then txtSS.Text = itm.SubItems(1).Text
			itm = Nothing
		End If
	End Sub

	''' <summary>
	''' Writes whatever the two boxes hold, so editing txtSys retargets the field, and an empty
	''' txtSS deletes the mapping.
	''' </summary>
	Private Sub SaveBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveBtn.Click
		If lvPairings.SelectedItems.Count > 0 Then
			If SaveMapping(_ProfileName, txtSys.Text, txtSS.Text) = True Then showProfile()
		End If
	End Sub

	''' <summary>
	''' _CurrName still holds the selected name, so the rebuilt list keeps it selected with its new
	''' " (Default)" label.
	''' </summary>
	Private Sub SetAsDefBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SetAsDefBtn.Click
		If lstH.SelectedIndex >= 0 Then
			If UpdateProf(_ProfileName, True) = True Then
				ListMappings(lstH)
				showProfile()
			End If
		End If
	End Sub

	''' <summary>
	''' After the dialog, the profile is created, and made the default if chosen, and _CurrName is
	''' set so that the rebuild selects the new profile; UpdateProf's result is not checked.
	''' </summary>
	Private Sub NewBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NewBtn.Click
		Dim f As New frmCapMap
		f.SetUpForNew()
		f.ShowDialog()
		If f.CanContinue = True Then
			UpdateProf(f.PrfName, f.IsDef)
			_CurrName = f.PrfName
			ListMappings(lstH)
			showProfile()
		End If
	End Sub

	''' <summary>
	''' The confirmation defaults to No; passing True drops the Default attribute if it named this
	''' profile, and since _CurrName then matches nothing, the first remaining profile is selected.
	''' </summary>
	Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
		If lstH.SelectedIndex >= 0 Then
			Dim C As MsgBoxResult = MsgBox("Are you sure that you wish to delete this Column Mapping Profile?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2, "   Delete Profile")
			If C = MsgBoxResult.Yes Then
				If DeleteProfile(_ProfileName, True) = True Then
					ListMappings(lstH)
					showProfile()
				End If
			End If
		End If
	End Sub
End Class
