''' <summary>
''' A three-value result enum plus a class of plain string fields.
''' </summary>
Public Enum RefTokenType As Integer
    Success = 0
    Errored = 1
    ReAuth = 2
End Enum


Public Class VRDets
    Public vatRegID, CompName, VRN, PSD, PED, PKey, DueDate, SubDate As String
End Class
