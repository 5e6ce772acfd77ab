'Form:					lstVATRets
'Purpose:				Screen for VAT Returns List
'Written:				September 2004

#region "Imports"
#end region
#Region "Options"
#end Region
Friend Class lstVATRets
    Inherits System.Windows.Forms.Form

    Dim fgLoading As Boolean        'Flag to show whether the routine is running


    Private Sub ClearScreen()
        Call ScrVATRets1.Init()         'Call screen setup
    End Sub

    Private Sub lstVATRets_Load(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles MyBase.Load

        ' The bridge is connected before the panel is reset and filled, and before fgLoading is
        ' set, so the flag is False during this call.
        Call ScrVATRets1.SetBridge()
        fgLoading = True                                'Say we're loading the screen
        Call ClearScreen()                              'Clear the screen ready for use
        Call ScrVATRets1.PopLV()                        'Populate the list
        ' Pending window messages are handled here while fgLoading is still True.
        System.Windows.Forms.Application.DoEvents()     'Make sure everything is done
        fgLoading = False                               'Say we're not loading the screen
    End Sub

    Private Sub ScrVATRets1_Load(sender As Object, e As EventArgs) Handles ScrVATRets1.Load

    End Sub
End Class
