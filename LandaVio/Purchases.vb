''' <summary>
''' Holds one purchase record for VAT processing, keeping each value twice: an m_ field that the
''' public properties read and write, and an o_ baseline that only SetOrigs fills from it. The
''' per-field Touched_ properties and the whole-record IsTouched compare current values against the
''' baselines, while IsBlank checks current values only against the defaults Clear sets. New calls
''' InitNew, which runs Clear and SetOrigs, so a new object is blank and untouched. Callers that
''' fill the properties from stored data need to call SetOrigs afterwards, or every loaded value
''' reads as an edit.
''' </summary>
Public Class Purchases
    '
    '   class to hold and manage Purchase data for VAT processing
    '
    Protected m_purchaseID As Long
    ''' <summary>
    ''' Each o_ field is the baseline for the m_ field beside it; no public property sets them, and
    ''' SetOrigs is the only method here that writes them.
    ''' </summary>
    Protected o_purchaseID As Long
    Protected m_vatRegID As String
    Protected o_vatRegID As String

    Protected m_vatRetID As String
    Protected o_vatRetID As String

    Protected m_InvoiceNo As String
    Protected o_InvoiceNo As String

    Protected m_purchaseDesc As String
    Protected o_purchaseDesc As String

    Protected m_invDate As String
    Protected o_invDate As String

    Protected m_netAmt As Decimal
    Protected o_netAmt As Decimal

    Protected m_grossAmt As Decimal
    ''' <summary>
    ''' Unlike the other amount baselines this one is kept as text: SetOrigs stores
    ''' CStr(m_grossAmt), and Old_grossAmt and Touched_grossAmt convert it back before use.
    ''' </summary>
    Protected o_grossAmt As String

    Protected m_vatRate As String
    Protected o_vatRate As String

    Protected m_purchaseNotes As String
    Protected o_purchaseNotes As String

    ''' <summary>
    ''' Yes/no flags held as text; Clear sets this one and m_OverSeasServTxn to "False", and IsBlank
    ''' treats "False" the same as empty.
    ''' </summary>
    Protected m_toECMbrState As String
    Protected o_toECMbrState As String

    Protected m_RecVAT As Decimal
    Protected o_RecVAT As Decimal
    Protected m_NonRecVAT As Decimal
    Protected o_NonRecVAT As Decimal

    Protected m_OverSeasServTxn As String
    Protected o_OverSeasServTxn As String

    Protected m_PaytDate As String
    Protected o_PaytDate As String

    '
    Protected m_ImportID As String
    Protected o_ImportID As String
    Protected m_TxnCode As String
    Protected o_TxnCode As String

    ''' <summary>
    ''' Zero after Clear; IsBlank treats any value above zero as an existing record, whatever its
    ''' other fields hold.
    ''' </summary>
    Public Property purchaseID As Long
        '   internal unique id value
        Get
            Return m_purchaseID
        End Get
        Set(value As Long)
            m_purchaseID = value
        End Set
    End Property
    Public ReadOnly Property Old_purchaseID As Long
        Get
            Return o_purchaseID
        End Get
    End Property
    ''' <summary>
    ''' Each Touched_ property compares one current value with its baseline by plain inequality, so
    ''' it turns True after a setter changes the value and back to False if the old value is set
    ''' again or SetOrigs runs.
    ''' </summary>
    Public ReadOnly Property Touched_purchaseID() As Boolean
        Get
            Return o_purchaseID <> m_purchaseID
        End Get
    End Property

    Public Property vatRegID As String
        '   VAT registration ID
        Get
            Return m_vatRegID
        End Get
        Set(value As String)
            m_vatRegID = value
        End Set
    End Property
    Public ReadOnly Property Old_vatRegID As String
        Get
            Return o_vatRegID
        End Get
    End Property
    Public ReadOnly Property Touched_vatRegID() As Boolean
        Get
            Return o_vatRegID <> m_vatRegID
        End Get
    End Property

    Public Property vatRetID As String
        '   retailer ID (? who uses)
        Get
            Return m_vatRetID
        End Get
        Set(value As String)
            m_vatRetID = value
        End Set
    End Property
    Public ReadOnly Property Old_vatRetID As String
        Get
            Return o_vatRetID
        End Get
    End Property
    Public ReadOnly Property Touched_vatRetID() As Boolean
        Get
            Return o_vatRetID <> m_vatRetID
        End Get
    End Property

    Public Property InvoiceNo As String
        '   invoice number used for purchase
        Get
            Return m_InvoiceNo
        End Get
        Set(value As String)
            m_InvoiceNo = value
        End Set
    End Property
    Public ReadOnly Property Old_InvoiceNo As String
        Get
            Return o_InvoiceNo
        End Get
    End Property
    Public ReadOnly Property Touched_InvoiceNo() As Boolean
        Get
            Return o_InvoiceNo <> m_InvoiceNo
        End Get
    End Property

    Public Property purchaseDesc As String
        '   purchase description
        Get
            Return m_purchaseDesc
        End Get
        Set(value As String)
            m_purchaseDesc = value
        End Set
    End Property
    Public ReadOnly Property Old_purchaseDesc As String
        Get
            Return o_purchaseDesc
        End Get
    End Property
    Public ReadOnly Property Touched_purchaseDesc() As Boolean
        Get
            Return o_purchaseDesc <> m_purchaseDesc
        End Get
    End Property

    Public Property invDate As String
        '   invoice date
        Get
            Return m_invDate
        End Get
        Set(value As String)
            m_invDate = value
        End Set
    End Property
    Public ReadOnly Property Old_invDate() As String
        Get
            Return o_invDate
        End Get
    End Property
    Public ReadOnly Property Touched_invDate() As Boolean
        Get
            Return o_invDate <> m_invDate
        End Get
    End Property

    Public Property netAmt As Decimal
        '   net purchase amount
        Get
            Return m_netAmt
        End Get
        Set(value As Decimal)
            m_netAmt = value
        End Set
    End Property
    Public ReadOnly Property Old_netAmt() As Decimal
        Get
            Return o_netAmt
        End Get
    End Property
    Public ReadOnly Property Touched_netAmt() As Boolean
        Get
            Return o_netAmt <> m_netAmt
        End Get
    End Property

    Public Property grossAmt As Decimal
        '   gross purchase amount
        Get
            Return m_grossAmt
        End Get
        Set(value As Decimal)
            m_grossAmt = value
        End Set
    End Property
    Public ReadOnly Property Old_grossAmt() As Decimal
        Get
            ' CDec parses the text that SetOrigs wrote with CStr, giving back the gross amount as
            ' it stood at the last SetOrigs.
            Return CDec(o_grossAmt)
        End Get
    End Property
    Public ReadOnly Property Touched_grossAmt() As Boolean
        Get
            ' Both sides are compared as Double, so a stored "12.50" and a current 12.5 count as
            ' unchanged.
            Return CDbl(o_grossAmt) <> CDbl(m_grossAmt)
        End Get
    End Property

    Public Property vatRate As String
        '   vat rate for item
        Get
            Return m_vatRate
        End Get
        Set(value As String)
            m_vatRate = value
        End Set
    End Property
    Public ReadOnly Property Old_vatRate As String
        Get
            Return o_vatRate
        End Get
    End Property
    Public ReadOnly Property Touched_vatRate() As Boolean
        Get
            ' This reports any difference in the raw text, for example "20%" against "20", whereas
            ' IsTouched compares the two rates only after passing both through
            ' GlobalProcs.formatPercentString.
            Return o_vatRate <> m_vatRate
        End Get
    End Property

    Public Property purchaseNotes As String
        '   notes for purchase
        Get
            Return m_purchaseNotes
        End Get
        Set(value As String)
            m_purchaseNotes = value
        End Set
    End Property
    Public ReadOnly Property Old_purchaseNotes As String
        Get
            Return o_purchaseNotes
        End Get
    End Property
    Public ReadOnly Property Touched_purchaseNotes() As Boolean
        Get
            Return o_purchaseNotes <> m_purchaseNotes
        End Get
    End Property

    Public Property toECMbrState As String
        '   to ECMbr state
        Get
            Return m_toECMbrState
        End Get
        Set(value As String)
            m_toECMbrState = value
        End Set
    End Property
    Public ReadOnly Property Old_toECMbrState As String
        Get
            Return o_toECMbrState
        End Get
    End Property
    Public ReadOnly Property Touched_toECMbrState() As Boolean
        Get
            ' Raw text comparison, so "False" against "" counts as touched here even though
            ' IsBlank treats both as unset.
            Return o_toECMbrState <> m_toECMbrState
        End Get
    End Property

    Public Property RecVAT As Decimal
        '   Recoverable VAT (in GBP)
        Get
            Return m_RecVAT
        End Get
        Set(value As Decimal)
            m_RecVAT = value
        End Set
    End Property
    Public ReadOnly Property Old_RecVAT As Decimal
        Get
            Return o_RecVAT
        End Get
    End Property
    Public ReadOnly Property Touched_RecVAT() As Boolean
        Get
            Return o_RecVAT <> m_RecVAT
        End Get
    End Property

    Public Property NonRecVAT As Decimal
        '   Non-Recoverable VAT (in GBP)
        Get
            Return m_NonRecVAT
        End Get
        Set(value As Decimal)
            m_NonRecVAT = value
        End Set
    End Property
    Public ReadOnly Property Old_NonRecVAT As Decimal
        Get
            Return o_NonRecVAT
        End Get
    End Property
    Public ReadOnly Property Touched_NonRecVAT() As Boolean
        Get
            Return o_NonRecVAT <> m_NonRecVAT
        End Get
    End Property

    Public Property OverSeasServTxn As String
        '   Overseas Services Transaction
        Get
            Return m_OverSeasServTxn
        End Get
        Set(value As String)
            m_OverSeasServTxn = value
        End Set
    End Property
    Public ReadOnly Property Old_OverSeasServTxn As String
        Get
            Return o_OverSeasServTxn
        End Get
    End Property
    Public ReadOnly Property Touched_OverSeasServTxn() As Boolean
        Get
            Return o_OverSeasServTxn <> m_OverSeasServTxn
        End Get
    End Property

    Public Property PaytDate As String
        '   payment date
        Get
            Return m_PaytDate
        End Get
        Set(value As String)
            m_PaytDate = value
        End Set
    End Property
    Public ReadOnly Property Old_PaytDate() As String
        Get
            Return o_PaytDate
        End Get
    End Property
    Public ReadOnly Property Touched_PaytDate() As Boolean
        Get
            Return o_PaytDate <> m_PaytDate
        End Get
    End Property

    Public Property ImportID As String
        '   import ID (e.g. ymd-hms of import)
        Get
            Return m_ImportID
        End Get
        Set(value As String)
            m_ImportID = value
        End Set
    End Property
    Public ReadOnly Property Old_ImportID As String
        Get
            Return o_ImportID
        End Get
    End Property
    Public ReadOnly Property Touched_ImportID() As Boolean
        Get
            Return o_ImportID <> m_ImportID
        End Get
    End Property

    Public Property TxnCode As String
        '   Transaction Code
        Get
            Return m_TxnCode
        End Get
        Set(value As String)
            m_TxnCode = value
        End Set
    End Property
    Public ReadOnly Property Old_TxnCode As String
        Get
            Return o_TxnCode
        End Get
    End Property
    Public ReadOnly Property Touched_TxnCode() As Boolean
        Get
            Return o_TxnCode <> m_TxnCode
        End Get
    End Property

    Public Sub New()
        ' A new object holds the cleared values with matching baselines, so IsBlank is True and
        ' IsTouched False until a property is set.
        InitNew()
    End Sub

    ReadOnly Property IsBlank As Boolean
        Get
            Dim nTouched As Integer = 0
            Dim result As Boolean = True

            ' Any positive ID ends the check at once as not blank; a zero or negative ID falls
            ' through to the field count below.
            If m_purchaseID > 0 Then result = False : Exit Property

            ' Counts fields that differ from what Clear leaves; only whether the count is above
            ' zero matters. Example: after Clear, setting just netAmt to 10 gives nTouched = 1 and
            ' a result of False, while leaving every field as cleared gives 0 and True.
            If m_vatRegID <> "" Then nTouched += 1                  ' registration ID
            If m_vatRetID <> "" Then nTouched += 1                  ' retailer ID
            If m_InvoiceNo <> "" Then nTouched += 1                 ' invoice no.
            If m_purchaseDesc <> "" Then nTouched += 1              ' description
            If m_invDate <> "" Then nTouched += 1                   ' invoice date
            If m_netAmt <> 0 Then nTouched += 1                     ' net amount
            If m_grossAmt <> 0 Then nTouched += 1                   ' gross amount
            If m_vatRate <> "" Then nTouched += 1                   ' vat rate
            If m_purchaseNotes <> "" Then nTouched += 1             ' notes
            ' A flag counts only when it is neither empty nor "False", so "True" or any other text
            ' makes the record non-blank.
            If m_toECMbrState <> "" AndAlso m_toECMbrState <> "False" Then nTouched += 1 ' to ECMbr code
            If m_RecVAT <> 0 Then nTouched += 1                     ' recoverable VAT
            If m_NonRecVAT <> 0 Then nTouched += 1                  ' non-recoverable VAT
            If m_OverSeasServTxn <> "" AndAlso m_OverSeasServTxn <> "False" Then nTouched += 1 ' Overseas Services Txn
            If m_PaytDate <> "" Then nTouched += 1                  ' payment date
            If m_ImportID <> "" Then nTouched += 1                  ' import ID
            If m_TxnCode <> "" Then nTouched += 1                   ' TxnCode

            If nTouched > 0 Then result = False   ' blank if nothing touched

            Return result
        End Get
    End Property
    '
    ReadOnly Property IsTouched As Boolean
        Get
            ' Starts False and turns True if any compared field differs from its baseline;
            ' purchaseID is not among the compared fields, so changing only the ID leaves this
            ' False.
            Dim result As Boolean = False
            '
            If m_vatRegID <> o_vatRegID Then result = True          ' registration ID
            If m_vatRetID <> o_vatRetID Then result = True          ' retailer ID
            If m_InvoiceNo <> o_InvoiceNo Then result = True        ' invoice no.
            If m_purchaseDesc <> o_purchaseDesc Then result = True  ' description
            If m_invDate <> o_invDate Then result = True            ' invoice date
            If m_netAmt <> o_netAmt Then result = True              ' net amount
            ' The gross baseline is text, so both sides go through CDbl before the comparison.
            If CDbl(m_grossAmt) <> CDbl(o_grossAmt) Then result = True   ' gross amount
            ' Both rates pass through GlobalProcs.formatPercentString first, so only a difference
            ' that remains after that formatting counts as a change.
            If GlobalProcs.formatPercentString(m_vatRate) _
                    <> GlobalProcs.formatPercentString(o_vatRate) Then result = True    ' vat rate
            If m_purchaseNotes <> o_purchaseNotes Then result = True    ' notes
            If m_toECMbrState <> o_toECMbrState Then result = True  ' to ECMbr code
            If m_RecVAT <> o_RecVAT Then result = True              ' recoverable VAT
            If m_NonRecVAT <> o_NonRecVAT Then result = True        ' non-recoverable VAT
            If m_OverSeasServTxn <> o_OverSeasServTxn Then result = True    ' Overseas Services Txn
            If m_PaytDate <> o_PaytDate Then result = True          ' Payt date
            If m_ImportID <> o_ImportID Then result = True          ' import ID

            Return result
        End Get
    End Property
    '
    Public Sub InitNew()
        '
        '   set to new blank reading
        Clear()
        ' Leaves the baselines equal to the cleared values, so IsTouched reads False straight
        ' after InitNew.
        SetOrigs()

    End Sub

    ''' <summary>
    ''' Sets the listed current values to the defaults IsBlank looks for (empty text, zero amounts,
    ''' "False" flags) and then calls SetOrigs, so the cleared state also becomes the baseline and
    ''' earlier edits no longer count as changes.
    ''' </summary>
    Public Sub Clear()
        '
        '   set members to initial values
        m_purchaseID = 0

        m_vatRegID = ""
        m_vatRetID = ""
        m_InvoiceNo = ""
        m_purchaseDesc = ""
        m_invDate = ""
        m_netAmt = 0
        m_grossAmt = 0
        m_vatRate = ""
        m_purchaseNotes = ""
        m_toECMbrState = "False"
        m_RecVAT = 0
        m_NonRecVAT = 0
        m_OverSeasServTxn = "False"
        m_PaytDate = ""
        m_ImportID = ""

        SetOrigs()
    End Sub

    ''' <summary>
    ''' Call after loading a record from storage or after saving it: it makes the current values the
    ''' new baseline, so IsTouched reads False until the next edit.
    ''' </summary>
    Public Sub SetOrigs()
        '
        '   update origs to match current 
        o_purchaseID = m_purchaseID

        o_vatRegID = m_vatRegID
        o_vatRetID = m_vatRetID
        o_InvoiceNo = m_InvoiceNo
        o_purchaseDesc = m_purchaseDesc
        o_invDate = m_invDate
        o_netAmt = m_netAmt
        ' Stored as text through CStr; Old_grossAmt converts it back with CDec, and the touched
        ' checks with CDbl.
        o_grossAmt = CStr(m_grossAmt)
        o_vatRate = m_vatRate
        o_purchaseNotes = m_purchaseNotes
        o_toECMbrState = m_toECMbrState
        o_RecVAT = m_RecVAT
        o_NonRecVAT = m_NonRecVAT
        o_OverSeasServTxn = m_OverSeasServTxn
        o_PaytDate = m_PaytDate
        o_ImportID = m_ImportID
    End Sub

End Class
