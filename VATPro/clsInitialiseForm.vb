''' <summary>
''' State shared by the forms while they initialise and save.
''' </summary>
Class clsInitialiseForm
    ''' <summary>
    ''' The name of the event being handled, set on entry so an error report can say where it
    ''' happened.
    ''' </summary>
    Public Shared Em As String = ""
End Class
