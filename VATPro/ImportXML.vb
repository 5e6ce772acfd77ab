' Loads an XML file into an XmlDocument and reads values from its nodes by XPath. LoadXMLObj
' either loads the file directly or first strips namespace declarations through StripOutNS, then
' checks that the expected nodes exist; the helpers return text, fixed-size lists or attribute
' values.
Imports System.Xml

Friend Module ImportXML
    ''' <summary>
    ''' Returns True only when loading and the check both pass: with SONS either Pth or Pth2 must
    ''' match, otherwise Pth alone. Msg is set only when the stripped text parses but neither path
    ''' matches, so a missing file gives False with an empty Msg.
    ''' </summary>
    Public Function LoadXMLObj(ByRef Doc As XmlDocument, ByVal FN As String, ByVal Pth As String, ByVal Pth2 As String, Optional ByVal SONS As Boolean = False, Optional ByRef Msg As String = "") As Boolean
        Dim C As Boolean = False
        Msg = ""
        If Doc Is Nothing Then Doc = New XmlDocument
        If SONS Then
            Try
                If Dir(FN) <> "" Then
                    Dim SN As String = StripOutNS(FN)
                    If SN <> "" Then
                        Doc.LoadXml(SN)
                        If Not (Doc.SelectSingleNode(Pth) Is Nothing AndAlso Doc.SelectSingleNode(Pth2) Is Nothing) Then
                            C = True
                        Else
                            Msg = "Invalid File Format"
                        End If
                    End If
                End If
            Catch ex As Exception
                ' Only the SONS path reports exceptions to the user; the other path returns False
                ' silently.
                MsgBox(ex.Message)
                C = False
            End Try
        Else
            Try
                Doc.Load(FN)
                If Not (Doc.SelectSingleNode(Pth) Is Nothing) Then C = True
            Catch ex2 As Exception
                C = False
            End Try
        End If
        Return C
    End Function

    Private Function StripOutNS(ByVal File As String) As String
        Dim Strip As String = ""
        Dim fs As New System.IO.FileStream(File, IO.FileMode.Open, IO.FileAccess.Read)
        Dim SR As New System.IO.StreamReader(fs)
        Strip = SR.ReadToEnd()
        SR.Close()
        fs.Close()

        ' Removes prefixed declarations such as xmlns:p="..." here and the default xmlns="..."
        ' below, so unprefixed elements lose their namespace and plain XPath matches them.
        Strip = System.Text.RegularExpressions.Regex.Replace(Strip, " xmlns:[^=]*=""[^""]*""", "")
        Strip = System.Text.RegularExpressions.Regex.Replace(Strip, " xmlns=""[^""=]*""", "")

        Return Strip
    End Function

    ''' <summary>
    ''' A profile name as an XPath string literal, so a name holding an apostrophe still matches.
    ''' </summary>
    Public Function XPathLiteral(ByVal s As String) As String
        If InStr(s, "'") = 0 Then Return "'" & s & "'"
        If InStr(s, """") = 0 Then Return """" & s & """"
        ' With both quote kinds present, a'b"c becomes concat('a', "'", 'b"c').
        Return "concat('" & Replace(s, "'", "', ""'"", '") & "')"
    End Function

    Public Function GetXMLVal(ByVal N As XmlNode, ByVal XP As String) As String
        Dim V As String = ""

        Dim X As XmlNode = N.SelectSingleNode(XP)
        If Not X Is Nothing Then V = X.InnerText

        Return V

    End Function

    Public Function GetXMLVals(ByVal N As XmlNode, ByVal XP As String, ByVal U As Long) As String()
        ' Always returns U entries: for U = 3 and two matches the result is {first, second, ""};
        ' matches past U are ignored.
        Dim V(U - 1) As String

        Dim X As XmlNodeList = N.SelectNodes(XP)

        For I As Long = 0 To U - 1
            If Not I < X.Count Then
                V(I) = ""
            Else
                V(I) = X.Item(I).InnerText
            End If
        Next I

        Return V

    End Function

    Public Function GetXMLAttr(ByVal N As XmlNode, ByVal XP As String) As String
        Dim V As String = ""

        Dim X As XmlNode = N.SelectSingleNode(XP)
        ' Value, unlike InnerText, is Nothing for an element, so XP should select an attribute or
        ' text node.
        If Not X Is Nothing Then V = X.Value

        Return V

    End Function

End Module
