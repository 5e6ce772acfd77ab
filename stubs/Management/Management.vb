' Stands in for Windows Management Instrumentation (System.Management), which Mono does not
' implement: the one query the program makes, SELECT * FROM Win32_ComputerSystem, answered with
' the machine's maker and model as the firmware gives them in /sys/class/dmi/id (blank where
' the machine has none). Any other query is not supported.
Namespace System.Management

    ''' <summary>
    ''' One object of a query's answer, its properties read by name.
    ''' </summary>
    Public Class ManagementBaseObject
        Protected ReadOnly m_Props As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)

        Default Public ReadOnly Property Item(ByVal propertyName As String) As Object
            Get
                If Not m_Props.ContainsKey(propertyName) Then Throw New ManagementException("Not found")
                Return m_Props(propertyName)
            End Get
        End Property

        Friend Sub SetProp(ByVal Name As String, ByVal Value As Object)
            m_Props(Name) = Value
        End Sub
    End Class

    Public Class ManagementObject
        Inherits ManagementBaseObject
    End Class

    Public Class ManagementObjectCollection
        Inherits List(Of ManagementBaseObject)
        Implements IDisposable

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class ManagementException
        Inherits SystemException

        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub
    End Class

    Public Class ManagementObjectSearcher
        Implements IDisposable

        Protected ReadOnly m_Query As String

        Public Sub New(ByVal queryString As String)
            m_Query = queryString
        End Sub

        Public Function [Get]() As ManagementObjectCollection
            If Not Text.RegularExpressions.Regex.IsMatch(m_Query, "^\s*SELECT\s+\*\s+FROM\s+Win32_ComputerSystem\s*$", Text.RegularExpressions.RegexOptions.IgnoreCase) Then
                Throw New NotSupportedException("Only SELECT * FROM Win32_ComputerSystem is answered here: " & m_Query)
            End If
            Dim CS As New ManagementObject
            CS.SetProp("Manufacturer", Dmi("sys_vendor"))
            CS.SetProp("Model", Dmi("product_name"))
            CS.SetProp("Name", Environment.MachineName)
            Return New ManagementObjectCollection From {CS}
        End Function

        Private Shared Function Dmi(ByVal Name As String) As String
            Try
                Return IO.File.ReadAllText("/sys/class/dmi/id/" & Name).Trim()
            Catch ex As Exception When TypeOf ex Is IO.IOException OrElse TypeOf ex Is UnauthorizedAccessException
                Return ""
            End Try
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

End Namespace
