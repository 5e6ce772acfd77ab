Imports System.Xml
Imports LandaVio

''' <summary>
''' The add-ins that are bought with an activation code, and whether one is installed.
''' </summary>
Module AddInCodes

    Public Class AddIn
        Public Key As String
        Public Desc As String
        Public IsPurchase As Boolean
        Public IsSales As Boolean
        Public IsVATReturn As Boolean
    End Class

    Public Class AddInList
        Inherits List(Of AddIn)

        ''' <summary>
        ''' True when Ref is the reference of one of the add-ins, in any case.
        ''' </summary>
        Public Function IsValidRef(ByVal Ref As String) As Boolean
            Return Exists(Function(A) A.Key = UCase(Ref))
        End Function
    End Class

    Public ReadOnly AddInsCol As New AddInList From {
        New AddIn With {.Key = "DATIMP", .Desc = "Batch import of accounting reports from each VAT registration's import folder", .IsPurchase = True, .IsSales = True},
        New AddIn With {.Key = "GENVR1", .Desc = "Generate a VAT return from a VAT report and an Intrastat return", .IsVATReturn = True},
        New AddIn With {.Key = "GENVR2", .Desc = "Generate a VAT return from a VAT report and up to three Intrastat returns", .IsVATReturn = True}}

    ''' <summary>
    ''' Adds an Option node to the AddIns document for each add-in it does not list yet, so the
    ''' processing functions list shows it once it is installed.
    ''' </summary>
    Public Sub AddCodeToXmlObj(ByVal Doc As XmlDocument)
        Dim Root As XmlNode = Doc.SelectSingleNode("AddIns")
        If Root Is Nothing Then Exit Sub
        For Each A As AddIn In AddInsCol
            If Root.SelectSingleNode("Option[@Key='" & A.Key & "']") IsNot Nothing Then Continue For
            Dim Nd As XmlElement = Doc.CreateElement("Option")
            Nd.SetAttribute("Key", A.Key)
            Nd.SetAttribute("Typ", "ADDIN")
            Nd.SetAttribute("IsPurchase", IIf(A.IsPurchase, "1", "0"))
            Nd.SetAttribute("IsSales", IIf(A.IsSales, "1", "0"))
            Nd.SetAttribute("IsVATReturn", IIf(A.IsVATReturn, "1", "0"))
            Nd.InnerText = A.Desc
            Root.AppendChild(Nd)
        Next
    End Sub

    ''' <summary>
    ''' True when one of the stored activation codes unpacks with Pin to the add-in Key.
    ''' </summary>
    Public Function IsAddInInstalled(ByVal Con As DataConnection, ByVal Key As String, ByVal Pin As String) As Boolean
        For Each Code As String In Con.ListtAddIn().Keys
            If CodeGen.Unpack(Pin, Code) = Key Then Return True
        Next
        Return False
    End Function

End Module
