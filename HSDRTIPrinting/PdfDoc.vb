''' <summary>
''' A plain PDF document of A4 pages holding text in Helvetica (regular and bold) and lines.
''' Positions are millimetres from the top left corner of the page.
''' </summary>
Friend Class PdfDoc
    Public Const PageWidth As Decimal = 210D
    Public Const PageHeight As Decimal = 297D

    ''' <summary>
    ''' Each entry holds one page's content stream as PDF drawing operators; the last entry is the
    ''' page that Text and Line write to.
    ''' </summary>
    Private ReadOnly m_Pages As New List(Of System.Text.StringBuilder)
    Private Shared ReadOnly Ansi As System.Text.Encoding = System.Text.Encoding.GetEncoding(1252)

    Public ReadOnly Property PageCount As Integer
        Get
            Return m_Pages.Count
        End Get
    End Property

    Public Sub NewPage()
        m_Pages.Add(New System.Text.StringBuilder())
    End Sub

    Private ReadOnly Property Page As System.Text.StringBuilder
        Get
            ' Makes a first page on demand, so Text or Line called before any NewPage still lands
            ' on page one.
            If m_Pages.Count = 0 Then NewPage()
            Return m_Pages(m_Pages.Count - 1)
        End Get
    End Property

    Private Shared Function Pt(ByVal mm As Decimal) As String
        ' Converts millimetres to points (72 per inch, 25.4 mm per inch) with an invariant decimal
        ' point, e.g. 210 mm gives "595.28" and 297 mm gives "841.89".
        Return (mm * 72D / 25.4D).ToString("0.##", Globalization.CultureInfo.InvariantCulture)
    End Function

    Public Sub Text(ByVal X As Decimal, ByVal Y As Decimal, ByVal Size As Decimal, ByVal Bold As Boolean, ByVal S As String)
        If S = "" Then Exit Sub
        ' Parentheses delimit a PDF string, so they are escaped. Backslashes go first so the
        ' backslashes added for the parentheses are not doubled.
        Dim esc As String = S.Replace("\", "\\").Replace("(", "\(").Replace(")", "\)")
        ' PDF measures Y up from the bottom, so Y is flipped: Y = 10 mm is placed at 287 mm,
        ' "813.54" points. F1 and F2 are the regular and bold fonts bound in Save.
        Page.AppendFormat("BT /{0} {1} Tf {2} {3} Td ({4}) Tj ET" & vbLf, If(Bold, "F2", "F1"),
                          Size.ToString(Globalization.CultureInfo.InvariantCulture), Pt(X), Pt(PageHeight - Y), esc)
    End Sub

    Public Sub Line(ByVal X1 As Decimal, ByVal Y1 As Decimal, ByVal X2 As Decimal, ByVal Y2 As Decimal)
        Page.AppendFormat("0.5 w {0} {1} m {2} {3} l S" & vbLf, Pt(X1), Pt(PageHeight - Y1), Pt(X2), Pt(PageHeight - Y2))
    End Sub

    ''' <summary>
    ''' The width in millimetres of S in Helvetica at Size points (figures and the pound sign are
    ''' exact; other letters are taken at an average width).
    ''' </summary>
    Public Shared Function TextWidth(ByVal S As String, ByVal Size As Decimal) As Decimal
        Dim u As Integer = 0
        For Each c As Char In S
            Select Case c
                Case "0"c To "9"c, "£"c : u += 556
                Case "."c, ","c, " "c, "/"c : u += 278
                Case "-"c, "("c, ")"c : u += 333
                Case Else : u += 556
            End Select
        Next
        ' u counts thousandths of the font size. "£1.00" sums to 2502, so at 10 points it is 25.02
        ' pt, about 8.83 mm.
        Return u / 1000D * Size * 25.4D / 72D
    End Function

    ''' <summary>
    ''' Text is written in the Windows-1252 code page; characters outside it are written as "?".
    ''' </summary>
    Public Sub Save(ByVal FileName As String)
        ' Saving with no pages still writes one empty page.
        If m_Pages.Count = 0 Then NewPage()
        Dim n As Integer = m_Pages.Count
        Dim objs As New List(Of String)
        Dim kids As New System.Text.StringBuilder()
        For i As Integer = 0 To n - 1
            ' Objects 1 to 4 are the catalog, page tree and two fonts. Page i then takes object
            ' 5+2i and its content takes 6+2i, matching the order objs is filled.
            kids.AppendFormat("{0} 0 R ", 5 + 2 * i)
        Next
        objs.Add("<< /Type /Catalog /Pages 2 0 R >>")
        objs.Add("<< /Type /Pages /Kids [" & kids.ToString().Trim() & "] /Count " & n & " >>")
        objs.Add("<< /Type /Font /Subtype /Type1 /BaseFont /Helvetica /Encoding /WinAnsiEncoding >>")
        objs.Add("<< /Type /Font /Subtype /Type1 /BaseFont /Helvetica-Bold /Encoding /WinAnsiEncoding >>")
        For i As Integer = 0 To n - 1
            Dim c As String = m_Pages(i).ToString()
            objs.Add("<< /Type /Page /Parent 2 0 R /MediaBox [0 0 " & Pt(PageWidth) & " " & Pt(PageHeight) &
                     "] /Resources << /Font << /F1 3 0 R /F2 4 0 R >> >> /Contents " & (6 + 2 * i) & " 0 R >>")
            ' Length counts Windows-1252 bytes, the same encoding W writes with, so it matches the
            ' stream as written.
            objs.Add("<< /Length " & Ansi.GetByteCount(c) & " >>" & vbLf & "stream" & vbLf & c & "endstream")
        Next
        Using ms As New MemoryStream()
            Dim offs As New List(Of Long)
            Dim W = Sub(s As String)
                        Dim b() As Byte = Ansi.GetBytes(s)
                        ms.Write(b, 0, b.Length)
                    End Sub
            W("%PDF-1.4" & vbLf)
            For i As Integer = 0 To objs.Count - 1
                ' The xref table needs each object's byte offset. The header is 9 bytes, so object
                ' 1 starts at 9.
                offs.Add(ms.Position)
                W((i + 1) & " 0 obj" & vbLf & objs(i) & vbLf & "endobj" & vbLf)
            Next
            Dim xref As Long = ms.Position
            ' Each xref entry is exactly 20 bytes: ten digits, space, five digits, space, flag,
            ' space, line feed. Entry 0 is the free head.
            W("xref" & vbLf & "0 " & (objs.Count + 1) & vbLf & "0000000000 65535 f " & vbLf)
            For Each o As Long In offs
                W(o.ToString("0000000000") & " 00000 n " & vbLf)
            Next
            W("trailer" & vbLf & "<< /Size " & (objs.Count + 1) & " /Root 1 0 R >>" & vbLf & "startxref" & vbLf & xref & vbLf & "%%EOF" & vbLf)
            File.WriteAllBytes(FileName, ms.ToArray())
        End Using
    End Sub
End Class
