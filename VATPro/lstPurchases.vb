#region "Imports"
#end region
#Region "Options"
#end Region
Friend Class lstPurchases
    Inherits System.Windows.Forms.Form
    'Form:					lstPurchases
    'Purpose:				Screen for Purchases List
    'Written:				September 2004

    Dim fgLoading As Boolean        'Flag to show whether the routine is running


    Private Sub ClearScreen()
        Call ScrPurchases1.Init()
    End Sub

    ''' <summary>
    ''' The panel is reset before PopLV, so each opening fills the list from the state Init leaves.
    ''' </summary>
    Private Sub lstPurchases_Load(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles MyBase.Load
        fgLoading = True                                'Say we're loading the screen
        Call ClearScreen()                              'Clear the screen ready for use
        Call ScrPurchases1.PopLV()                      'Populate the list
        ' Pending window messages are handled here, before Load returns, while fgLoading is still
        ' True.
        System.Windows.Forms.Application.DoEvents()     'Make sure everything is done
        fgLoading = False                               'Say we're not loading the screen
    End Sub

    Private Sub ScrPurchases1_Load(sender As Object, e As EventArgs) Handles ScrPurchases1.Load

    End Sub
End Class
