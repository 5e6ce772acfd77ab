''' <summary>
''' Shows a registration number and company name in labels, with Sep setting where the company-name
''' labels start.
''' </summary>
Friend Class ucVatRegDets

  Public Property VRN() As String
    Get
      Return lblVRNCap.Text
    End Get
    Set(ByVal Value As String)
      lblVRNCap.Text = Value
    End Set
  End Property

  Public Property CompName() As String
    Get
      Return lblCNcap.Text
    End Get
      Set(ByVal Value As String)
      lblCNcap.Text = Value
    End Set
  End Property

  Public Property Sep() As Integer
    Get
      Return lblCNcap.Left
    End Get
      Set(ByVal Value As Integer)
      lblCNcap.Left = Value
      lblCNTtl.Left = Value
      ' The caption fills the space right of Sep, clamped at zero: with Width 200 and Sep 250 its
      ' width becomes 0.
      Dim lWidth As Integer = Width - Value
      If lWidth < 0 Then lWidth = 0
      lblCNcap.Width = lWidth
      Me.Refresh()
    End Set
  End Property
End Class
