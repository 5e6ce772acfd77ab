' A picker dialog for a VAT registration. The caller runs InitForm, which sets the
' include-deregistered checkbox, sizes the list columns and fills the list through PopLV. Editing
' either search box or toggling the checkbox refills the list with the current filter texts. OK,
' or a double-click on a row, stores the row's Tag as vrID, records the checkbox state and sets
' IsOK before closing. After the form closes, the caller reads IsOK, vrID and IncDereg.
Imports LandaVio
Imports AlnoDor
Imports HSDVATControls


Friend Class selectVatReg
    Inherits System.Windows.Forms.Form

#Region "Constants"
#End Region

#Region "Global variables"

#End Region

#Region "Local variables"
    Protected fgShown As Boolean = False
#End Region

#Region "Private Enums/Types"
#End Region

#Region "Form control variables"
    ''' <summary>
    ''' IsOK stays False unless OkBtn_Click gets past its selection check, so Cancel or closing the
    ''' window returns False.
    ''' </summary>
    Protected m_IsOK As Boolean = False
    Protected m_vrID As Long = 0
    Protected m_IncDereg As Boolean = False

#End Region

#Region "Form control procedures"

    ''' <summary>
    ''' Each key in findPRef is replaced by the code RTI.fNbrI returns, and a zero result swallows
    ''' the key.
    ''' </summary>
    Private Sub Nbr_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles findPRef.KeyPress
        Dim Keyascii As Short = CShort(Asc(eventArgs.KeyChar))
        Keyascii = RTI.fNbrI(Keyascii)
        eventArgs.KeyChar = Chr(Keyascii)
        If (Keyascii = 0) Then
            eventArgs.Handled = True
        End If
    End Sub


    Public ReadOnly Property IsOK() As Boolean
        Get
            IsOK = m_IsOK
        End Get
    End Property

    Public ReadOnly Property vrID() As Long
        Get
            vrID = m_vrID
        End Get
    End Property


    Public ReadOnly Property IncDereg() As Boolean
        Get
            IncDereg = m_IncDereg
        End Get
    End Property


    ''' <summary>
    ''' Call this before showing the form. Setting m_IncDereg here means IncDereg reports the
    ''' initial value even on Cancel. Column widths are fractions of the list width; a 367-pixel
    ''' list gives 98 and 234.
    ''' </summary>
    Public Sub InitForm(ByVal f_IncDereg As Boolean, ByVal IsVis As Boolean)
        Dim wd As Integer
        chkIncDereg.Visible = IsVis
        chkIncDereg.Checked = f_IncDereg
        m_IncDereg = f_IncDereg
        wd = lvVR.Width
        lvVR.Columns(0).Width = CInt(0.2670299727520436 * wd)
        lvVR.Columns(1).Width = CInt(0.6376021798365122 * wd)
        Call PopLV()
    End Sub

    Private Sub findPName_TextChanged(sender As Object, e As EventArgs) Handles findPRef.TextChanged, findPName.TextChanged, chkIncDereg.CheckedChanged
        Call PopLV()
    End Sub

    Private Sub PopLV()

        ' The flag passed on is the inverse of the checkbox: unchecked passes True.
        Dim f_triggered As Boolean = True
        If (chkIncDereg.Checked) Then f_triggered = False
        Call My.Application.DataCon.PopulateVatRegLV(lvVR, findPName.Text, findPRef.Text, f_triggered, True)


    End Sub

    Private Sub CancelBtn_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CancelBtn.Click
        Me.Close()
    End Sub
    Private Sub OkBtn_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OkBtn.Click
        If lvVR.SelectedItems.Count = 0 Then
            MsgBox("Please select a company")
            Exit Sub
        End If

        ' Only the first selected item is used, and its Tag is converted with cLongS.
        m_vrID = cLongS(CStr(lvVR.SelectedItems(0).Tag))
        m_IncDereg = chkIncDereg.Checked
        m_IsOK = True
        Me.Close()
    End Sub


    Private Sub lvPayrolls_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lvVR.DoubleClick
        ' DoubleClick carries no coordinates, so the last MouseMove position is hit-tested, and a
        ' double-click on empty space does nothing.
        Dim lvh As ListViewHitTestInfo = lvVR.HitTest(m_CurX, m_CurY)
        If lvh Is Nothing Then Exit Sub
        If lvh.Item Is Nothing Then Exit Sub
        lvh.Item.Selected = True
        Call OkBtn_Click(eventSender, eventArgs)
    End Sub

    Private Sub lvPayrolls_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles lvVR.MouseMove
        m_CurX = eventArgs.X
        m_CurY = eventArgs.Y
    End Sub

    Private Sub lvPayrolls_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lvVR.SelectedIndexChanged


    End Sub

    Protected m_CurX As Integer = 0
    Protected m_CurY As Integer = 0

#End Region

    Private Sub selectVatReg_Load(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

    End Sub

    Private Sub ClearBtn_Click(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles ClearBtn.Click
        findPName.Text = ""
        findPRef.Text = ""
        ' A hidden checkbox keeps the value set by InitForm.
        If chkIncDereg.Visible Then chkIncDereg.Checked = False
        Call PopLV()
    End Sub
End Class
