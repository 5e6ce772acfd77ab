''' <summary>
''' The statistics of one submission run; VATPro keeps an array of them and reads no member.
''' </summary>
Public Class SubmitterStats
End Class
