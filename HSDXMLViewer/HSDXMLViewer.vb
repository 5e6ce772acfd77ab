''' <summary>
''' Shows XML files (the receipts HMRC returned) in one window, a tab for each file with its
''' content laid out indented. A file that is not well-formed XML is shown as it stands.
''' </summary>
Public Module HSDXMLViewer

    Public Sub ShowXML(ByVal Files() As String, ByVal Modal As Boolean)
        If Files Is Nothing OrElse Files.Length = 0 Then Exit Sub
        Dim frm As New Form()
        frm.Text = "XML Viewer"
        frm.Size = New Size(800, 600)
        frm.StartPosition = FormStartPosition.CenterScreen
        Dim tabs As New TabControl()
        tabs.Dock = DockStyle.Fill
        For Each FN As String In Files
            Dim pg As New TabPage(IO.Path.GetFileName(FN))
            Dim tb As New TextBox()
            tb.Multiline = True
            tb.ReadOnly = True
            tb.ScrollBars = ScrollBars.Both
            tb.WordWrap = False
            tb.Font = New Font(FontFamily.GenericMonospace, 9)
            tb.Dock = DockStyle.Fill
            tb.Text = ReadXML(FN)
            pg.Controls.Add(tb)
            tabs.TabPages.Add(pg)
        Next
        frm.Controls.Add(tabs)
        If Modal Then
            frm.ShowDialog()
            frm.Dispose()
        Else
            frm.Show()
        End If
    End Sub

    Private Function ReadXML(ByVal FN As String) As String
        Dim txt As String = IO.File.ReadAllText(FN)
        Try
            Dim XD As New Xml.XmlDocument()
            XD.LoadXml(txt)
            Dim sb As New Text.StringBuilder()
            Dim st As New Xml.XmlWriterSettings()
            st.Indent = True
            st.NewLineChars = vbCrLf
            Using w As Xml.XmlWriter = Xml.XmlWriter.Create(sb, st)
                XD.Save(w)
            End Using
            Return sb.ToString()
        Catch ex As Xml.XmlException
            Return txt
        End Try
    End Function
End Module
