''' <summary>
''' An exception type with no members beyond those inherited from Exception.
''' </summary>
Public Class ExitExc
    Inherits Exception
End Class
