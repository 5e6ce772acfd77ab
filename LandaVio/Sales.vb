''' <summary>
''' Holds one sales record for VAT processing, keeping each value twice: an m_ field that the public
''' properties read and write, and an o_ baseline that only SetOrigs fills from it. Touched_
''' properties and IsTouched report edits since the last SetOrigs, while IsBlank tells whether the
''' current values still equal what Clear sets. New runs InitNew, so each new object starts blank
''' with matching baselines. After filling the properties from stored data, callers need to call
''' SetOrigs so the loaded values are not reported as edits.
''' </summary>
Public Class Sales
    '
    '   class to hold and manage Sales data for VAT processing
    '
    Protected m_salesID As Long
    ''' <summary>
    ''' Each o_ field is the baseline for the m_ field beside it; no public property sets them, and
    ''' SetOrigs copies every one of them from its m_ partner.
    ''' </summary>
    Protected o_salesID As Long
    Protected m_vatRegID As String
    Protected o_vatRegID As String

    Protected m_vatRetID As String
    Protected o_vatRetID As String

    Protected m_InvoiceNo As String
    Protected o_InvoiceNo As String

    Protected m_salesDesc As String
    Protected o_salesDesc As String

    Protected m_invDate As String
    Protected o_invDate As String

    Protected m_netAmt As Decimal
    Protected o_netAmt As Decimal

    ''' <summary>
    ''' VAT amount is kept on its own beside the net and gross amounts; nothing in this class
    ''' computes one of the three from the others, so each must be set separately.
    ''' </summary>
    Protected m_vatAmt As Decimal
    Protected o_vatAmt As Decimal

    Protected m_grossAmt As Decimal
    Protected o_grossAmt As Decimal

    Protected m_vatRate As String
    Protected o_vatRate As String

    Protected m_salesNotes As String
    Protected o_salesNotes As String

    ''' <summary>
    ''' Yes/no flag held as text; Clear sets it to "False", and IsBlank treats "False" the same as
    ''' empty.
    ''' </summary>
    Protected m_toECMbrState As String
    Protected o_toECMbrState As String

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
    Public Property salesID As Long
        '   internal unique id value
        Get
            Return m_salesID
        End Get
        Set(value As Long)
            m_salesID = value
        End Set
    End Property
    Public ReadOnly Property Old_salesID As Long
        Get
            Return o_salesID
        End Get
    End Property
    ''' <summary>
    ''' Each Touched_ property compares one current value with its baseline by plain inequality, so
    ''' it turns True after a setter changes the value and back to False if the old value is set
    ''' again or SetOrigs runs.
    ''' </summary>
    Public ReadOnly Property Touched_salesID() As Boolean
        Get
            Return o_salesID <> m_salesID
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
        '   invoice number used for sale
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

    Public Property salesDesc As String
        '   sales description
        Get
            Return m_salesDesc
        End Get
        Set(value As String)
            m_salesDesc = value
        End Set
    End Property
    Public ReadOnly Property Old_salesDesc As String
        Get
            Return o_salesDesc
        End Get
    End Property
    Public ReadOnly Property Touched_salesDesc() As Boolean
        Get
            Return o_salesDesc <> m_salesDesc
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
        '   net sales amount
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

    Public Property vatAmt As Decimal
        '   vat amount
        Get
            Return m_vatAmt
        End Get
        Set(value As Decimal)
            m_vatAmt = value
        End Set
    End Property
    Public ReadOnly Property Old_vatAmt() As Decimal
        Get
            Return o_vatAmt
        End Get
    End Property
    Public ReadOnly Property Touched_vatAmt() As Boolean
        Get
            Return o_vatAmt <> m_vatAmt
        End Get
    End Property

    Public Property grossAmt As Decimal
        '   gross sales amount
        Get
            Return m_grossAmt
        End Get
        Set(value As Decimal)
            m_grossAmt = value
        End Set
    End Property
    Public ReadOnly Property Old_grossAmt() As Decimal
        Get
            Return o_grossAmt
        End Get
    End Property
    Public ReadOnly Property Touched_grossAmt() As Boolean
        Get
            ' Compared as Decimal, so 12.5 and 12.50 count as equal.
            Return o_grossAmt <> m_grossAmt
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

    Public Property salesNotes As String
        '   notes for sale
        Get
            Return m_salesNotes
        End Get
        Set(value As String)
            m_salesNotes = value
        End Set
    End Property
    Public ReadOnly Property Old_salesNotes As String
        Get
            Return o_salesNotes
        End Get
    End Property
    Public ReadOnly Property Touched_salesNotes() As Boolean
        Get
            Return o_salesNotes <> m_salesNotes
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
            If m_salesID > 0 Then result = False : Exit Property

            ' Counts fields that differ from what Clear leaves; only whether the count is above
            ' zero matters. Example: after Clear, setting just vatAmt to 4 gives nTouched = 1 and
            ' a result of False, while leaving every field as cleared gives 0 and True.
            If m_vatRegID <> "" Then nTouched += 1                  ' registration ID
            If m_vatRetID <> "" Then nTouched += 1                  ' retailer ID
            If m_InvoiceNo <> "" Then nTouched += 1                 ' invoice no.
            If m_salesDesc <> "" Then nTouched += 1                 ' description
            If m_invDate <> "" Then nTouched += 1                   ' invoice date
            If m_netAmt <> 0 Then nTouched += 1                     ' net amount
            If m_vatAmt <> 0 Then nTouched += 1                     ' vat amount
            If m_grossAmt <> 0 Then nTouched += 1                   ' gross amount
            If m_vatRate <> "" Then nTouched += 1                   ' vat rate
            If m_salesNotes <> "" Then nTouched += 1                ' notes
            ' The flag counts only when it is neither empty nor "False", so "True" or any other
            ' text makes the record non-blank.
            If m_toECMbrState <> "" AndAlso m_toECMbrState <> "False" Then nTouched += 1 ' to ECMbr code
            If m_PaytDate <> "" Then nTouched += 1                  ' payment date
            If m_ImportID <> "" Then nTouched += 1                  ' import ID
            If m_TxnCode <> "" Then nTouched += 1                   ' TxnCode

            If nTouched > 0 Then result = False   ' not blank

            Return result
        End Get
    End Property
    '
    ReadOnly Property IsTouched As Boolean
        Get
            ' Starts False and turns True if any compared field differs from its baseline; salesID
            ' is not among the compared fields, so changing only the ID leaves this False.
            Dim result As Boolean = False
            '
            If m_vatRegID <> o_vatRegID Then result = True          ' registration ID
            If m_vatRetID <> o_vatRetID Then result = True          ' retailer ID
            If m_InvoiceNo <> o_InvoiceNo Then result = True        ' invoice no.
            If m_salesDesc <> o_salesDesc Then result = True        ' description
            If m_invDate <> o_invDate Then result = True            ' invoice date
            If m_netAmt <> o_netAmt Then result = True              ' net amount
            If m_vatAmt <> o_vatAmt Then result = True              ' vat amount
            If m_grossAmt <> o_grossAmt Then result = True          ' gross amount
            ' Both rates pass through GlobalProcs.formatPercentString first, so only a difference
            ' that remains after that formatting counts as a change.
            If GlobalProcs.formatPercentString(m_vatRate) _
                    <> GlobalProcs.formatPercentString(o_vatRate) Then result = True    ' vat rate
            If m_salesNotes <> o_salesNotes Then result = True      ' notes
            If m_toECMbrState <> o_toECMbrState Then result = True  ' to ECMbr code
            If m_PaytDate <> o_PaytDate Then result = True          ' Payt date
            If m_ImportID <> o_ImportID Then result = True          ' import ID
            If m_TxnCode <> o_TxnCode Then result = True            ' TxnCode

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
    ''' Sets every current value to the default IsBlank looks for (empty text, zero amounts, a
    ''' "False" flag) and then calls SetOrigs, so the cleared state also becomes the baseline and
    ''' earlier edits no longer count as changes.
    ''' </summary>
    Public Sub Clear()
        '
        '   set members to initial values
        m_salesID = 0

        m_vatRegID = ""
        m_vatRetID = ""
        m_InvoiceNo = ""
        m_salesDesc = ""
        m_invDate = ""
        m_netAmt = 0
        m_vatAmt = 0
        m_grossAmt = 0
        m_vatRate = ""
        m_salesNotes = ""
        m_toECMbrState = "False"            ' (flag)
        m_PaytDate = ""
        m_ImportID = ""
        m_TxnCode = ""

        SetOrigs()
    End Sub

    ''' <summary>
    ''' Call after loading a record from storage or after saving it: it makes all current values,
    ''' the ID included, the new baseline, so every Touched_ property and IsTouched read False until
    ''' the next edit.
    ''' </summary>
    Public Sub SetOrigs()
        '
        '   update origs to match current 
        o_salesID = m_salesID

        o_vatRegID = m_vatRegID
        o_vatRetID = m_vatRetID
        o_InvoiceNo = m_InvoiceNo
        o_salesDesc = m_salesDesc
        o_invDate = m_invDate
        o_netAmt = m_netAmt
        o_vatAmt = m_vatAmt
        o_grossAmt = m_grossAmt
        o_vatRate = m_vatRate
        o_salesNotes = m_salesNotes
        o_toECMbrState = m_toECMbrState
        o_PaytDate = m_PaytDate
        o_ImportID = m_ImportID
        o_TxnCode = m_TxnCode
    End Sub

End Class
