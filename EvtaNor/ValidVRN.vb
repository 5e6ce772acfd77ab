' Holds the result of a validation lookup: flags, an error message, a target name and number, up
' to five address lines, and processing details. Two read-only properties join the address lines
' through AddString, one with commas and one with line breaks. A third property reformats the
' processing date when it parses.
Imports LandaVio

Public Class ValidVRN
    Public IsSimple, IsErr, IsRequesterError As Boolean
    Public ErrMsg As String
    Public Target_Name As String
    Public Target_VATNumber As String
    Public Target_Address1 As String
    Public Target_Address2 As String
    Public Target_Address3 As String
    Public Target_Address4 As String
    Public Target_Address5 As String
    Public Target_Postcode As String
    Public Target_CountryCode As String
    Public ProcessingDate As String
    Public Requester As String
    Public ConsultationNumber As String

    Public ReadOnly Property Target_Address_CommaSep As String
        Get
            Dim ret As String = Target_Address1
            ret = AddString(ret, Target_Address2, ", ")
            ret = AddString(ret, Target_Address3, ", ")
            ret = AddString(ret, Target_Address4, ", ")
            ret = AddString(ret, Target_Address5, ", ")
            Return ret
        End Get
    End Property

    Public ReadOnly Property Target_Address As String
        Get
            Dim ret As String = Target_Address1
            ret = AddString(ret, Target_Address2)
            ret = AddString(ret, Target_Address3)
            ret = AddString(ret, Target_Address4)
            ret = AddString(ret, Target_Address5)
            Return ret
        End Get
    End Property

    ''' <summary>
    ''' Returns ProcessingDate unchanged unless DateTime.TryParse accepts it under the current
    ''' culture. When it parses, the date is turned back into text with CStr and passed to
    ''' GlobalProcs.FormatTs.
    ''' </summary>
    Public ReadOnly Property Frmt_Processing_Date As String
        Get
            Dim Outdt As Date
            Dim Ret As String = ProcessingDate
            If DateTime.TryParse(ProcessingDate, Outdt) Then
                Ret = GlobalProcs.FormatTs(CStr(Outdt))
            End If
            Return Ret
        End Get
    End Property

    ''' <summary>
    ''' Appends R only when it is non-empty, and adds Sep only when S already holds text. For
    ''' example, "" plus "Leeds" gives "Leeds" with no leading separator.
    ''' </summary>
    Protected Function AddString(S As String, R As String, Optional Sep As String = vbCrLf) As String
        Dim Ret As String = S
        If R <> "" Then
            If Ret <> "" Then Ret &= Sep
            Ret &= R
        End If
        Return Ret
    End Function
End Class
