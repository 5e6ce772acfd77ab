''' <summary>
''' Maps two-character pay-period codes, the ones CalcPerNoOld splits into letter and multiple, to
''' display labels. GetText upper-cases its key, so "w1" finds Weekly, and an unknown code gives an
''' empty string.
''' </summary>
Public Class PayPeriodList

    Dim Recs As New Generic.Dictionary(Of String, String)
    Public Sub New()
        Recs.Clear()
        Recs.Add("W1", "Weekly")
        Recs.Add("W2", "Two Weekly")
        Recs.Add("W4", "Four Weekly")
        Recs.Add("M1", "Monthly")
        Recs.Add("M3", "Quarterly")
        Recs.Add("M6", "Six Monthly")
        Recs.Add("MA", "Annually")
        Recs.Add("IO", "One-off")
        Recs.Add("IR", "Irregular")
    End Sub
    Public Function GetText(ByVal fKY As String) As String
        Dim R As String = ""
        Dim KY As String = UCase(fKY)
        If Recs.ContainsKey(KY) Then
            R = Recs(KY)
        End If
        Return R
    End Function

End Class
