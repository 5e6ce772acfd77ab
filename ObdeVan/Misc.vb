''' <summary>
''' Small form helpers of the add-in screens.
''' </summary>
Module Misc

    ''' <summary>
    ''' A disabled box stays readable but cannot be edited or tabbed into.
    ''' </summary>
    Public Sub EnabTB(ByVal TB As TextBox, ByVal Enab As Boolean)
        TB.ReadOnly = Not Enab
        TB.TabStop = Enab
        TB.BackColor = If(Enab, SystemColors.Window, SystemColors.Control)
    End Sub

End Module
