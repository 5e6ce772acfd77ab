' Text comparison here makes InStr in findRange case-insensitive. The fNbr functions filter key
' codes for numeric text entry: each one writes the result back through its ByRef argument, so a
' rejected key becomes 0. findRange looks up a search text on a worksheet.
Option Compare Text

Imports Microsoft.Office.Interop

Module miscCode
    ''' <summary>
    ''' Control codes below &amp;H20 are let through so keys such as backspace still work. Any other
    ''' key that is not allowed is returned as 0.
    ''' </summary>
    Public Function fNbr(ByRef fKey As Short) As Short
        Select Case fKey
            Case &H0 To &H1F, &H2D, &H2E, &H30 To &H39
                'Numerals 0-9 Decimal Point and Negative
                fNbr = fKey
            Case Else
                fNbr = 0
        End Select
        fKey = fNbr
    End Function

    Public Function fNbrI(ByRef fKey As Short) As Short
        Select Case fKey
            Case &H0 To &H1F, &H30 To &H39
                'Numerals 0-9
                fNbrI = fKey
            Case Else
                fNbrI = 0
        End Select
        fKey = fNbrI
    End Function

    Public Function fNbrD(ByRef fKey As Short) As Short
        Select Case fKey
            Case &H0 To &H1F, &H2D, &H2F, &H30 To &H39
                'Numerals 0-9 Dash and Slash
                fNbrD = fKey
            Case Else
                fNbrD = 0
        End Select
        fKey = fNbrD
    End Function
    Public Function findRange(ByVal WS As Microsoft.Office.Interop.Excel.Worksheet, ByVal STxt As String) As Microsoft.Office.Interop.Excel.Range

        findRange = WS.Range("A1")
        ' A1 is checked first. Only if A1 does not contain the text is the used range searched,
        ' and Find returns Nothing when there is no match.
        If InStr(findRange.Text, STxt) = 0 Then findRange = WS.UsedRange.Find(STxt)

    End Function
End Module
