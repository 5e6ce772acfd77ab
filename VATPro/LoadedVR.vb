' Keeps the selected VAT registration as shared state (ID, number and name) and derives display
' labels from it. An ID of 0 or less means all registrations.
Imports Microsoft.VisualBasic.Compatibility.VB6
Module LoadedVR
    Public SelectedVRID As Long = 0
    Public SelectedVRN As String = ""
    Public SelectedName As String = ""
    Public IncInActive As Boolean = False
    ''' <summary>
    ''' Returns True only if SelectedVRID differs after the dialog closes. The main menu's name
    ''' display is refreshed either way.
    ''' </summary>
    Public Function SetSelectedVR() As Boolean
        Dim L As Long = SelectedVRID
        Using F As New frmSetVatReg
            F.ShowDialog()
        End Using
        mainMenu.SetVRCompName()
        Return Not (L = SelectedVRID)
    End Function
    Public Sub SetInitVRID()
        ' The ID comes from the data connection call, which is handed SelectedVRN and
        ' SelectedName.
        SelectedVRID = My.Application.DataCon.GetVATRegIfSingle(SelectedVRN, SelectedName)
    End Sub
    ''' <summary>
    ''' When nothing is selected, Label and NameLabel fall back to "All Vat Registrations", while
    ''' Caption and NoLabel return an empty string.
    ''' </summary>
    Public ReadOnly Property SelectVRLabel As String
        Get
            If SelectedVRID > 0 Then
                Return SelectedVRN & " - " & SelectedName
            Else
                Return "All Vat Registrations"
            End If
        End Get
    End Property
    Public ReadOnly Property SelectVRCaption As String
        Get
            If SelectedVRID > 0 Then
                Return SelectedVRN & " - " & SelectedName
            Else
                Return ""
            End If
        End Get
    End Property
    Public ReadOnly Property SelectVRNameLabel As String
        Get
            If SelectedVRID > 0 Then
                Return SelectedName
            Else
                Return "All Vat Registrations"
            End If
        End Get
    End Property
    Public ReadOnly Property SelectVRNoLabel As String
        Get
            If SelectedVRID > 0 Then
                Return SelectedVRN
            Else
                Return ""
            End If
        End Get
    End Property

End Module
