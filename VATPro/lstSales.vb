#region "Imports"
#end region
#Region "Options"
#end Region
Friend Class lstSales
    Inherits System.Windows.Forms.Form
    'Form:					lstSales
    'Purpose:				Screen for Sales List
    'Written:				September 2004

    Dim fgLoading As Boolean        'Flag to show whether the routine is running


    Private Sub ClearScreen()
        Call ScrSales1.Init()
    End Sub

    ''' <summary>
    ''' Init runs before PopLV, so each opening fills the sales list from the state Init leaves.
    ''' </summary>
    Private Sub lstSales_Load(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles MyBase.Load
        fgLoading = True                                'Say we're loading the screen
        Call ClearScreen()                              'Clear the screen ready for use
        Call ScrSales1.PopLV()                          'Populate the list
        ' Pending window messages are processed here, before Load returns and while fgLoading is
        ' still True.
        System.Windows.Forms.Application.DoEvents()     'Make sure everything is done
        fgLoading = False                               'Say we're not loading the screen
    End Sub

    Private Sub ScrSales1_Load(sender As Object, e As EventArgs) Handles ScrSales1.Load

    End Sub
End Class
