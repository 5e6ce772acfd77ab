Imports System.Xml

Module LicFuncs

    ''' <summary>The text of the node at the path, or "" when there is none.</summary>
    Public Function ReadNode(ByVal Nd As XmlNode, ByVal Pth As String) As String
        Dim N As XmlNode = Nd.SelectSingleNode(Pth)
        Return If(N Is Nothing, "", N.InnerText)
    End Function

    ''' <summary>The node at the path, made (with any parents missing) when it is not there.</summary>
    Public Function GetNode(ByVal Doc As XmlDocument, ByVal Pth As String) As XmlNode
        Dim Nd As XmlNode = Doc
        For Each Nm As String In Split(Pth, "/")
            Dim Nxt As XmlNode = Nd.SelectSingleNode(Nm)
            If Nxt Is Nothing Then Nxt = Nd.AppendChild(Doc.CreateElement(Nm))
            Nd = Nxt
        Next
        Return Nd
    End Function

    ''' <summary>The number a string of digits stands for; 0 for an empty one.</summary>
    Public Function clngS(ByVal S As String) As Long
        Return CLng(Val(S))
    End Function

End Module
