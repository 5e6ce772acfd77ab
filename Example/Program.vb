''' <summary>
''' A host's part in using VAT Pro through its API class: it makes a cVELROLIXVatPro, calls
''' Initialise and shows the answer. Initialise runs VAT Pro's licence check first, so with no
''' licence the licence dialog and the About box show, and the answer is NON_LICENSED.
''' </summary>
Module Program
    <STAThread>
    Sub Main()
        Dim ErrCode As String = "", ErrDesc As String = ""
        Using VatPro As New VATPro.cVELROLIXVatPro
            If VatPro.Initialise(ErrCode, ErrDesc) Then
                Console.WriteLine("Initialise: True")
            Else
                Console.WriteLine("Initialise: False, " & ErrCode & ": " & ErrDesc)
            End If
        End Using
    End Sub
End Module
