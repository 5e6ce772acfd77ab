Imports LandaVio

''' <summary>
''' Lists the add-ins and whether each is installed, takes new add-in codes and opens an installed
''' add-in. The caller sets Con and PIN first.
''' </summary>
Public Class AddIns
    ''' <summary>
    ''' Set Con and PIN before the form is shown, because Load calls PopList, which passes both to
    ''' IsAddInInstalled for each add-in.
    ''' </summary>
    Public Con As DataConnection
    Public PIN As String = ""

    Private Sub AddIns_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        PopList()
    End Sub

    ''' <summary>
    ''' The list is rebuilt in AddInsCol order. Each item keeps its add-in key in Tag for
    ''' RunBtn_Click, and its second column shows whether a stored code unpacks to that key.
    ''' </summary>
    Private Sub PopList()
        lvAddIns.Items.Clear()
        For Each A As AddInCodes.AddIn In AddInCodes.AddInsCol
            Dim Itm As ListViewItem = lvAddIns.Items.Add(A.Desc)
            Itm.Tag = A.Key
            Itm.SubItems.Add(IIf(AddInCodes.IsAddInInstalled(Con, A.Key, PIN), "Installed", "Not installed"))
        Next
    End Sub

    Private Sub CodeBtn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CodeBtn.Click
        Dim F As New capAIRef
        F.Pin = PIN
        F.Con = Con
        F.ShowDialog()
        ' The list is refreshed only when capAIRef reports a new code.
        If F.IsNewCode Then PopList()
    End Sub

    ''' <summary>
    ''' Opens the selected add-in, if it is installed.
    ''' </summary>
    Private Sub RunBtn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RunBtn.Click, lvAddIns.DoubleClick
        ' A double click on the list also runs this, and with no row selected it only warns.
        If lvAddIns.SelectedItems.Count = 0 Then
            MsgBox("Please select an add-in", MsgBoxStyle.Exclamation, "   Invalid Value")
            Exit Sub
        End If
        Dim Key As String = CStr(lvAddIns.SelectedItems(0).Tag)
        ' The installed state is checked again against the stored codes rather than read from the
        ' list text.
        If Not AddInCodes.IsAddInInstalled(Con, Key, PIN) Then
            MsgBox("This add-in is not installed. Please enter its Add-In Code first.", MsgBoxStyle.Exclamation, "   Add-In Not Installed")
            Exit Sub
        End If
        ' A key with no Case here opens nothing. Both GENVR forms are set up through InitForm with
        ' 0.
        Select Case Key
            Case "DATIMP"
                Dim F As New frmDateImpV1
                F.Con = Con
                F.ShowDialog()
            Case "GENVR1"
                Dim F As New frmDataImportV2
                F.InitForm(Con, 0)
                F.ShowDialog()
            Case "GENVR2"
                Dim F As New frmDataImportV3
                F.InitForm(Con, 0)
                F.ShowDialog()
        End Select
    End Sub

    Private Sub CloseBtn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CloseBtn.Click
        Me.Close()
    End Sub
End Class
