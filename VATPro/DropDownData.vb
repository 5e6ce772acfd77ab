' Fills combo boxes and lookups from dropdownopts.xml, found under the common application data
' folder in company, product, Settings and xml subfolders. Ref names a child of DropDownData, and
' its opt elements are the options. The file is reloaded from disk on every call.
Imports System.Xml
Imports System.Windows.Forms
Module DropDownData
    Private ReadOnly Property AppDataPath() As String
        Get
            Dim v As String
            v = System.Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)
            ' Adds the separator only when missing, so the company folder never follows a doubled
            ' slash.
            If Not v.EndsWith("\") Then v += "\"
            v &= My.Application.Info.CompanyName
            v &= ("\" & My.Application.Info.ProductName)
            AppDataPath = v
        End Get
    End Property
    Private ReadOnly Property AppSettingsPath() As String
        Get
            AppSettingsPath = AppDataPath & "\Settings"

        End Get
    End Property
    Private ReadOnly Property ComputerName() As String
        Get
            Return SystemInformation.ComputerName

        End Get
    End Property
    Private ReadOnly Property xmlPath() As String
        Get

            Dim st As String = AppSettingsPath
            If Right(st, 1) <> "\" Then st += "\"
            Return st & "xml\"

        End Get
    End Property
    Private ReadOnly Property DataFile() As String
        Get
            Return xmlPath & "dropdownopts.xml"
        End Get
    End Property
    ''' <summary>
    ''' The combo is cleared before loading, so a failed Load leaves it empty. When no opt nodes
    ''' match, Ts has zero elements and nothing is added.
    ''' </summary>
    Public Sub PopDropDown(ByVal cbo As ComboBox, ByVal Ref As String)
        cbo.Items.Clear()
        Dim XD As New XmlDocument
        XD.Load(DataFile)
        Dim Lst As XmlNodeList = XD.SelectNodes("//DropDownData/" & Ref & "/opt")
        Dim Ts(Lst.Count - 1) As String
        For v As Integer = 0 To Lst.Count - 1
            Ts(v) = Lst(v).InnerText
        Next
        SortArr(Ts)

        cbo.Items.AddRange(Ts)
    End Sub
    ''' <summary>
    ''' Keys are upper-cased option texts mapping to the original text. Among options differing only
    ''' in case, the first one in the file is kept.
    ''' </summary>
    Public Function GetDDTypes(ByVal REf As String) As Dictionary(Of String, String)
        Dim RV As New Dictionary(Of String, String)
        Dim XD As New XmlDocument
        XD.Load(DataFile)
        Dim Lst As XmlNodeList = XD.SelectNodes("//DropDownData/" & REf & "/opt")
        Dim Ts(Lst.Count - 1) As String
        For v As Integer = 0 To Lst.Count - 1
            Dim S As String = Lst(v).InnerText
            Dim US As String = UCase(S)
            If Not RV.ContainsKey(US) Then RV.Add(US, S)
        Next
        GetDDTypes = RV
    End Function

    ''' <summary>
    ''' Sorts case-insensitively, so "apple" comes before "Banana".
    ''' </summary>
    Private Sub SortArr(ByRef S() As String)
        Dim ComCS As New System.Collections.CaseInsensitiveComparer
        System.Array.Sort(S, ComCS)
    End Sub

End Module
