' Keeps one VAT return record as current values, each paired with a snapshot copy, so callers can
' tell which values changed since the snapshot was taken. The constructor runs InitNew, which
' resets every value to its default and snapshots the result. SetOrigs takes a new snapshot
' whenever the current values should become the baseline. The per-field Touched_ properties and
' the record-wide IsTouched compare the two copies, and IsBlank reports whether the record holds
' any data. CalcAmounts and CalcAmountsAndSave fetch box amounts in whole hundredths from a
' DataConnection, scale them to currency and add the stored adjustments to get the actual sales
' and purchase VAT; RecalcAdj redoes that arithmetic from values already in memory.
#Region " Imports "

Imports HSDVALObjects

#End Region

''' <summary>
''' Each data member is a triple: a Protected m_ field holding the live value, a Protected o_ field
''' holding the value captured by the last SetOrigs, and public properties that expose the live
''' value, the captured value and whether the two differ. Setters store the value as given, with no
''' checks and no change tracking of their own; the difference is found only when a Touched_
''' property or IsTouched is read.
''' </summary>
Public Class VATReturn

#Region " Fields Code "

	''' <summary>
	''' Record key. CalcAmounts and CalcAmountsAndSave pass it to the connection to pick the return
	''' whose box amounts are fetched. IsBlank treats any value above zero as proof that the record
	''' is not blank, and Clear resets it to 0.
	''' </summary>
	Protected m_vatRetID As Long
	Protected o_vatRetID As Long
	Public Property vatRetID() As Long
		Get
			Return m_vatRetID
		End Get
		Set(ByVal Value As Long)
			m_vatRetID = Value
		End Set
	End Property
	Public ReadOnly Property Old_vatRetID() As Long
		Get
			Return o_vatRetID
		End Get
	End Property
	''' <summary>
	''' Written as Not (old = current), which gives the same result as the &lt;&gt; form used by the
	''' other Touched_ properties.
	''' </summary>
	Public ReadOnly Property Touched_vatRetID() As Boolean
		Get
			Return Not (o_vatRetID = m_vatRetID)
		End Get
	End Property

	Protected m_vatRegistrationID As String
	Protected o_vatRegistrationID As String
	Public Property vatRegistrationID() As String
		Get
			Return m_vatRegistrationID
		End Get
		Set(ByVal Value As String)
			m_vatRegistrationID = Value
		End Set
	End Property
	Public ReadOnly Property Old_vatRegistrationID() As String
		Get
			Return o_vatRegistrationID
		End Get
	End Property
	''' <summary>
	''' Visual Basic string comparison treats Nothing and an empty string as equal, so changing this
	''' value between "" and Nothing does not make it count as touched; the same holds for every
	''' String-typed Touched_ property.
	''' </summary>
	Public ReadOnly Property Touched_vatRegistrationID() As Boolean
		Get
			Return (o_vatRegistrationID <> m_vatRegistrationID)
		End Get
	End Property

	Protected m_periodEndDate As String
	Protected o_periodEndDate As String
	Public Property periodEndDate() As String
		Get
			Return m_periodEndDate
		End Get
		Set(ByVal Value As String)
			m_periodEndDate = Value
		End Set
	End Property
	Public ReadOnly Property Old_periodEndDate() As String
		Get
			Return o_periodEndDate
		End Get
	End Property
	Public ReadOnly Property Touched_periodEndDate() As Boolean
		Get
			Return (o_periodEndDate <> m_periodEndDate)
		End Get
	End Property

	Protected m_periodStartDate As String
	Protected o_periodStartDate As String
	Public Property periodStartDate() As String
		Get
			Return m_periodStartDate
		End Get
		Set(ByVal Value As String)
			m_periodStartDate = Value
		End Set
	End Property
	Public ReadOnly Property Old_periodStartDate() As String
		Get
			Return o_periodStartDate
		End Get
	End Property
	Public ReadOnly Property Touched_periodStartDate() As Boolean
		Get
			Return (o_periodStartDate <> m_periodStartDate)
		End Get
	End Property

	Protected m_returnDueDate As String
	Protected o_returnDueDate As String
	Public Property returnDueDate() As String
		Get
			Return m_returnDueDate
		End Get
		Set(ByVal Value As String)
			m_returnDueDate = Value
		End Set
	End Property
	Public ReadOnly Property Old_returnDueDate() As String
		Get
			Return o_returnDueDate
		End Get
	End Property
	Public ReadOnly Property Touched_returnDueDate() As Boolean
		Get
			Return (o_returnDueDate <> m_returnDueDate)
		End Get
	End Property

	Protected m_notes As String
	Protected o_notes As String
	Public Property notes() As String
		Get
			Return m_notes
		End Get
		Set(ByVal Value As String)
			m_notes = Value
		End Set
	End Property
	Public ReadOnly Property Old_notes() As String
		Get
			Return o_notes
		End Get
	End Property
	Public ReadOnly Property Touched_notes() As Boolean
		Get
			Return (o_notes <> m_notes)
		End Get
	End Property

	''' <summary>
	''' Sales VAT box in currency units. CalcAmounts fills it from a whole-hundredths count returned
	''' by the connection, so a returned 150075 becomes 1500.75; RecalcAdj reads it as the base to
	''' which the sales adjustment is added.
	''' </summary>
	Protected m_VATSales As Decimal
	Protected o_VATSales As Decimal
	Public Property VATSales() As Decimal
		Get
			Return m_VATSales
		End Get
		Set(ByVal Value As Decimal)
			m_VATSales = Value
		End Set
	End Property
	Public ReadOnly Property Old_VATSales() As Decimal
		Get
			Return o_VATSales
		End Get
	End Property
	Public ReadOnly Property Touched_VATSales() As Boolean
		Get
			Return (o_VATSales <> m_VATSales)
		End Get
	End Property

	''' <summary>
	''' Filled by the calculation methods from hundredths like VATSales. RecalcAdj also adds it to
	''' the actual sales VAT to rebuild VATTotal.
	''' </summary>
	Protected m_VATAquisitions As Decimal
	Protected o_VATAquisitions As Decimal
	Public Property VATAquisitions() As Decimal
		Get
			Return m_VATAquisitions
		End Get
		Set(ByVal Value As Decimal)
			m_VATAquisitions = Value
		End Set
	End Property
	Public ReadOnly Property Old_VATAquisitions() As Decimal
		Get
			Return o_VATAquisitions
		End Get
	End Property
	Public ReadOnly Property Touched_VATAquisitions() As Boolean
		Get
			Return (o_VATAquisitions <> m_VATAquisitions)
		End Get
	End Property

	''' <summary>
	''' Written in two places. CalcAmounts stores the connection's figure scaled by 100, and
	''' RecalcAdj replaces it with actual sales VAT plus VATAquisitions. Whichever of the two ran
	''' last decides the value held.
	''' </summary>
	Protected m_VATTotal As Decimal
	Protected o_VATTotal As Decimal
	Public Property VATTotal() As Decimal
		Get
			Return m_VATTotal
		End Get
		Set(ByVal Value As Decimal)
			m_VATTotal = Value
		End Set
	End Property
	Public ReadOnly Property Old_VATTotal() As Decimal
		Get
			Return o_VATTotal
		End Get
	End Property
	Public ReadOnly Property Touched_VATTotal() As Boolean
		Get
			Return (o_VATTotal <> m_VATTotal)
		End Get
	End Property

	''' <summary>
	''' Purchase VAT base in currency units, filled from hundredths by the calculation methods.
	''' RecalcAdj adds AdjVATPurchases to it to get the actual purchase VAT.
	''' </summary>
	Protected m_VATPurchases As Decimal
	Protected o_VATPurchases As Decimal
	Public Property VATPurchases() As Decimal
		Get
			Return m_VATPurchases
		End Get
		Set(ByVal Value As Decimal)
			m_VATPurchases = Value
		End Set
	End Property
	Public ReadOnly Property Old_VATPurchases() As Decimal
		Get
			Return o_VATPurchases
		End Get
	End Property
	Public ReadOnly Property Touched_VATPurchases() As Boolean
		Get
			Return (o_VATPurchases <> m_VATPurchases)
		End Get
	End Property

	''' <summary>
	''' After CalcAmounts it holds the connection's figure. After RecalcAdj it holds the absolute
	''' difference between VATTotal and the actual purchase VAT, so it is then never negative.
	''' </summary>
	Protected m_VATNet As Decimal
	Protected o_VATNet As Decimal
	Public Property VATNet() As Decimal
		Get
			Return m_VATNet
		End Get
		Set(ByVal Value As Decimal)
			m_VATNet = Value
		End Set
	End Property
	Public ReadOnly Property Old_VATNet() As Decimal
		Get
			Return o_VATNet
		End Get
	End Property
	Public ReadOnly Property Touched_VATNet() As Boolean
		Get
			Return (o_VATNet <> m_VATNet)
		End Get
	End Property

	''' <summary>
	''' This field and the three totals below it are only ever set by the calculation methods, from
	''' hundredths, or by a caller; RecalcAdj does not change them.
	''' </summary>
	Protected m_totalSales As Decimal
	Protected o_totalSales As Decimal
	Public Property totalSales() As Decimal
		Get
			Return m_totalSales
		End Get
		Set(ByVal Value As Decimal)
			m_totalSales = Value
		End Set
	End Property
	Public ReadOnly Property Old_totalSales() As Decimal
		Get
			Return o_totalSales
		End Get
	End Property
	Public ReadOnly Property Touched_totalSales() As Boolean
		Get
			Return (o_totalSales <> m_totalSales)
		End Get
	End Property

	Protected m_totalPurchases As Decimal
	Protected o_totalPurchases As Decimal
	Public Property totalPurchases() As Decimal
		Get
			Return m_totalPurchases
		End Get
		Set(ByVal Value As Decimal)
			m_totalPurchases = Value
		End Set
	End Property
	Public ReadOnly Property Old_totalPurchases() As Decimal
		Get
			Return o_totalPurchases
		End Get
	End Property
	Public ReadOnly Property Touched_totalPurchases() As Boolean
		Get
			Return (o_totalPurchases <> m_totalPurchases)
		End Get
	End Property

	Protected m_totalSupplies As Decimal
	Protected o_totalSupplies As Decimal
	Public Property totalSupplies() As Decimal
		Get
			Return m_totalSupplies
		End Get
		Set(ByVal Value As Decimal)
			m_totalSupplies = Value
		End Set
	End Property
	Public ReadOnly Property Old_totalSupplies() As Decimal
		Get
			Return o_totalSupplies
		End Get
	End Property
	Public ReadOnly Property Touched_totalSupplies() As Boolean
		Get
			Return (o_totalSupplies <> m_totalSupplies)
		End Get
	End Property

	Protected m_totalAquisitions As Decimal
	Protected o_totalAquisitions As Decimal
	Public Property totalAquisitions() As Decimal
		Get
			Return m_totalAquisitions
		End Get
		Set(ByVal Value As Decimal)
			m_totalAquisitions = Value
		End Set
	End Property
	Public ReadOnly Property Old_totalAquisitions() As Decimal
		Get
			Return o_totalAquisitions
		End Get
	End Property
	Public ReadOnly Property Touched_totalAquisitions() As Boolean
		Get
			Return (o_totalAquisitions <> m_totalAquisitions)
		End Get
	End Property

	''' <summary>
	''' Manual sales adjustment in currency units. The calculation methods send it to the connection
	''' as hundredths, so 12.34 goes out as cLongS of 1234. They also add it to VATSales to form
	''' ActVATSales.
	''' </summary>
	Protected m_AdjVATSales As Decimal
	Protected o_AdjVATSales As Decimal
	Public Property AdjVATSales() As Decimal
		Get
			Return m_AdjVATSales
		End Get
		Set(ByVal Value As Decimal)
			m_AdjVATSales = Value
		End Set
	End Property
	Public ReadOnly Property Old_AdjVATSales() As Decimal
		Get
			Return o_AdjVATSales
		End Get
	End Property
	Public ReadOnly Property Touched_AdjVATSales() As Boolean
		Get
			Return (o_AdjVATSales <> m_AdjVATSales)
		End Get
	End Property

	''' <summary>
	''' Manual purchase adjustment, sent to the connection as hundredths in the same way as
	''' AdjVATSales and added to VATPurchases to form ActVATPurchases.
	''' </summary>
	Protected m_AdjVATPurchases As Decimal
	Protected o_AdjVATPurchases As Decimal
	Public Property AdjVATPurchases() As Decimal
		Get
			Return m_AdjVATPurchases
		End Get
		Set(ByVal Value As Decimal)
			m_AdjVATPurchases = Value
		End Set
	End Property
	Public ReadOnly Property Old_AdjVATPurchases() As Decimal
		Get
			Return o_AdjVATPurchases
		End Get
	End Property
	Public ReadOnly Property Touched_AdjVATPurchases() As Boolean
		Get
			Return (o_AdjVATPurchases <> m_AdjVATPurchases)
		End Get
	End Property

	''' <summary>
	''' AdjTotalSales, AdjTotalPurchases and their Act counterparts are not read or written by any
	''' calculation method here; only their setters and Clear change them.
	''' </summary>
	Protected m_AdjTotalSales As Decimal
	Protected o_AdjTotalSales As Decimal
	Public Property AdjTotalSales() As Decimal
		Get
			Return m_AdjTotalSales
		End Get
		Set(ByVal Value As Decimal)
			m_AdjTotalSales = Value
		End Set
	End Property
	Public ReadOnly Property Old_AdjTotalSales() As Decimal
		Get
			Return o_AdjTotalSales
		End Get
	End Property
	Public ReadOnly Property Touched_AdjTotalSales() As Boolean
		Get
			Return (o_AdjTotalSales <> m_AdjTotalSales)
		End Get
	End Property

	Protected m_AdjTotalPurchases As Decimal
	Protected o_AdjTotalPurchases As Decimal
	Public Property AdjTotalPurchases() As Decimal
		Get
			Return m_AdjTotalPurchases
		End Get
		Set(ByVal Value As Decimal)
			m_AdjTotalPurchases = Value
		End Set
	End Property
	Public ReadOnly Property Old_AdjTotalPurchases() As Decimal
		Get
			Return o_AdjTotalPurchases
		End Get
	End Property
	Public ReadOnly Property Touched_AdjTotalPurchases() As Boolean
		Get
			Return (o_AdjTotalPurchases <> m_AdjTotalPurchases)
		End Get
	End Property

	''' <summary>
	''' Derived value: VATSales plus AdjVATSales. Both calculation methods always recompute it,
	''' while RecalcAdj recomputes it only when AdjVATSales is non-zero and otherwise leaves the
	''' stored value alone.
	''' </summary>
	Protected m_ActVATSales As Decimal
	Protected o_ActVATSales As Decimal
	Public Property ActVATSales() As Decimal
		Get
			Return m_ActVATSales
		End Get
		Set(ByVal Value As Decimal)
			m_ActVATSales = Value
		End Set
	End Property
	Public ReadOnly Property Old_ActVATSales() As Decimal
		Get
			Return o_ActVATSales
		End Get
	End Property
	Public ReadOnly Property Touched_ActVATSales() As Boolean
		Get
			Return (o_ActVATSales <> m_ActVATSales)
		End Get
	End Property

	''' <summary>
	''' Derived value: VATPurchases plus AdjVATPurchases. The calculation methods always recompute
	''' it, and RecalcAdj recomputes it only when AdjVATPurchases is non-zero.
	''' </summary>
	Protected m_ActVATPurchases As Decimal
	Protected o_ActVATPurchases As Decimal
	Public Property ActVATPurchases() As Decimal
		Get
			Return m_ActVATPurchases
		End Get
		Set(ByVal Value As Decimal)
			m_ActVATPurchases = Value
		End Set
	End Property
	Public ReadOnly Property Old_ActVATPurchases() As String
		Get
			Return o_ActVATPurchases
		End Get
	End Property
	Public ReadOnly Property Touched_ActVATPurchases() As Boolean
		Get
			Return (o_ActVATPurchases <> m_ActVATPurchases)
		End Get
	End Property

	Protected m_ActTotalSales As Decimal
	Protected o_ActTotalSales As Decimal
	Public Property ActTotalSales() As Decimal
		Get
			Return m_ActTotalSales
		End Get
		Set(ByVal Value As Decimal)
			m_ActTotalSales = Value
		End Set
	End Property
	Public ReadOnly Property Old_ActTotalSales() As Decimal
		Get
			Return o_ActTotalSales
		End Get
	End Property
	Public ReadOnly Property Touched_ActTotalSales() As Boolean
		Get
			Return (o_ActTotalSales <> m_ActTotalSales)
		End Get
	End Property

	Protected m_ActTotalPurchases As Decimal
	Protected o_ActTotalPurchases As Decimal
	Public Property ActTotalPurchases() As Decimal
		Get
			Return m_ActTotalPurchases
		End Get
		Set(ByVal Value As Decimal)
			m_ActTotalPurchases = Value
		End Set
	End Property
	Public ReadOnly Property Old_ActTotalPurchases() As Decimal
		Get
			Return o_ActTotalPurchases
		End Get
	End Property
	Public ReadOnly Property Touched_ActTotalPurchases() As Boolean
		Get
			Return (o_ActTotalPurchases <> m_ActTotalPurchases)
		End Get
	End Property

	Protected m_submittedDate As String
	Protected o_submittedDate As String
	Public Property submittedDate() As String
		Get
			Return m_submittedDate
		End Get
		Set(ByVal Value As String)
			m_submittedDate = Value
		End Set
	End Property
	Public ReadOnly Property Old_submittedDate() As String
		Get
			Return o_submittedDate
		End Get
	End Property
	Public ReadOnly Property Touched_submittedDate() As Boolean
		Get
			Return (o_submittedDate <> m_submittedDate)
		End Get
	End Property

	''' <summary>
	''' Flag kept as text. Clear sets it to "False", and CalcAmountsAndSave does its fetch and save
	''' only when SToB of this text yields True.
	''' </summary>
	Protected m_calcVatTots As String
	Protected o_calcVatTots As String
	Public Property calcVatTots() As String
		Get
			Return m_calcVatTots
		End Get
		Set(ByVal Value As String)
			m_calcVatTots = Value
		End Set
	End Property
	Public ReadOnly Property Old_calcVatTots() As String
		Get
			Return o_calcVatTots
		End Get
	End Property
	Public ReadOnly Property Touched_calcVatTots() As Boolean
		Get
			Return (o_calcVatTots <> m_calcVatTots)
		End Get
	End Property

	''' <summary>
	''' Also kept as text rather than Boolean, with "False" as the default that Clear sets.
	''' </summary>
	Protected m_IsSubmitted As String
	Protected o_IsSubmitted As String
	Public Property IsSubmitted() As String
		Get
			Return m_IsSubmitted
		End Get
		Set(ByVal Value As String)
			m_IsSubmitted = Value
		End Set
	End Property
	Public ReadOnly Property Old_IsSubmitted() As String
		Get
			Return o_IsSubmitted
		End Get
	End Property
	Public ReadOnly Property Touched_IsSubmitted() As Boolean
		Get
			Return (o_IsSubmitted <> m_IsSubmitted)
		End Get
	End Property

	Protected m_processingDate As String
	Protected o_processingDate As String
	Public Property processingDate() As String
		Get
			Return m_processingDate
		End Get
		Set(ByVal Value As String)
			m_processingDate = Value
		End Set
	End Property
	Public ReadOnly Property Old_processingDate() As String
		Get
			Return o_processingDate
		End Get
	End Property
	Public ReadOnly Property Touched_processingDate() As Boolean
		Get
			Return (o_processingDate <> m_processingDate)
		End Get
	End Property

	Protected m_PaymentIndicator As String
	Protected o_PaymentIndicator As String
	Public Property PaymentIndicator() As String
		Get
			Return m_PaymentIndicator
		End Get
		Set(ByVal Value As String)
			m_PaymentIndicator = Value
		End Set
	End Property
	Public ReadOnly Property Old_PaymentIndicator() As String
		Get
			Return o_PaymentIndicator
		End Get
	End Property
	Public ReadOnly Property Touched_PaymentIndicator() As Boolean
		Get
			Return (o_PaymentIndicator <> m_PaymentIndicator)
		End Get
	End Property

	Protected m_formBundleNumber As String
	Protected o_formBundleNumber As String
	Public Property formBundleNumber() As String
		Get
			Return m_formBundleNumber
		End Get
		Set(ByVal Value As String)
			m_formBundleNumber = Value
		End Set
	End Property
	Public ReadOnly Property Old_formBundleNumber() As String
		Get
			Return o_formBundleNumber
		End Get
	End Property
	Public ReadOnly Property Touched_formBundleNumber() As Boolean
		Get
			Return (o_formBundleNumber <> m_formBundleNumber)
		End Get
	End Property

	Protected m_chargeRefNumber As String
	Protected o_chargeRefNumber As String
	Public Property chargeRefNumber() As String
		Get
			Return m_chargeRefNumber
		End Get
		Set(ByVal Value As String)
			m_chargeRefNumber = Value
		End Set
	End Property
	Public ReadOnly Property Old_chargeRefNumber() As String
		Get
			Return o_chargeRefNumber
		End Get
	End Property
	Public ReadOnly Property Touched_chargeRefNumber() As Boolean
		Get
			Return (o_chargeRefNumber <> m_chargeRefNumber)
		End Get
	End Property

	Protected m_PeriodKey As String
	Protected o_PeriodKey As String
	Public Property PeriodKey() As String
		Get
			Return m_PeriodKey
		End Get
		Set(ByVal Value As String)
			m_PeriodKey = Value
		End Set
	End Property
	Public ReadOnly Property Old_PeriodKey() As String
		Get
			Return o_PeriodKey
		End Get
	End Property
	Public ReadOnly Property Touched_PeriodKey() As Boolean
		Get
			Return (o_PeriodKey <> m_PeriodKey)
		End Get
	End Property

	Protected m_Status As String
	Protected o_Status As String
	Public Property Status() As String
		Get
			Return m_Status
		End Get
		Set(ByVal Value As String)
			m_Status = Value
		End Set
	End Property
	Public ReadOnly Property Old_Status() As String
		Get
			Return o_Status
		End Get
	End Property
	Public ReadOnly Property Touched_Status() As Boolean
		Get
			Return (o_Status <> m_Status)
		End Get
	End Property

	Protected m_IsMTDSub As String
	Protected o_IsMTDSub As String
	Public Property IsMTDSub() As String
		Get
			Return m_IsMTDSub
		End Get
		Set(ByVal Value As String)
			m_IsMTDSub = Value
		End Set
	End Property
	Public ReadOnly Property Old_IsMTDSub() As String
		Get
			Return o_IsMTDSub
		End Get
	End Property
	Public ReadOnly Property Touched_IsMTDSub() As Boolean
		Get
			Return (o_IsMTDSub <> m_IsMTDSub)
		End Get
	End Property

	Protected m_PaytDueDate As String
	Protected o_PaytDueDate As String
	Public Property PaytDueDate() As String
		Get
			Return m_PaytDueDate
		End Get
		Set(ByVal Value As String)
			m_PaytDueDate = Value
		End Set
	End Property
	Public ReadOnly Property Old_PaytDueDate() As String
		Get
			Return o_PaytDueDate
		End Get
	End Property
	Public ReadOnly Property Touched_PaytDueDate() As Boolean
		Get
			Return (o_PaytDueDate <> m_PaytDueDate)
		End Get
	End Property

	Protected m_VATDecRef As String
	Protected o_VATDecRef As String
	Public Property VATDecRef() As String
		Get
			Return m_VATDecRef
		End Get
		Set(ByVal Value As String)
			m_VATDecRef = Value
		End Set
	End Property
	Public ReadOnly Property Old_VATDecRef() As String
		Get
			Return o_VATDecRef
		End Get
	End Property
	Public ReadOnly Property Touched_VATDecRef() As Boolean
		Get
			Return (o_VATDecRef <> m_VATDecRef)
		End Get
	End Property

	Protected m_PaytNotNarr As String
	Protected o_PaytNotNarr As String
	Public Property PaytNotNarr() As String
		Get
			Return m_PaytNotNarr
		End Get
		Set(ByVal Value As String)
			m_PaytNotNarr = Value
		End Set
	End Property
	Public ReadOnly Property Old_PaytNotNarr() As String
		Get
			Return o_PaytNotNarr
		End Get
	End Property
	Public ReadOnly Property Touched_PaytNotNarr() As Boolean
		Get
			Return (o_PaytNotNarr <> m_PaytNotNarr)
		End Get
	End Property

	''' <summary>
	''' None of the calculation methods or RecalcAdj writes this amount; it changes only through its
	''' setter and Clear.
	''' </summary>
	Protected m_NetVATDue As Decimal
	Protected o_NetVATDue As Decimal
	Public Property NetVATDue() As Decimal
		Get
			Return m_NetVATDue
		End Get
		Set(ByVal Value As Decimal)
			m_NetVATDue = Value
		End Set
	End Property
	Public ReadOnly Property Old_NetVATDue() As Decimal
		Get
			Return o_NetVATDue
		End Get
	End Property
	Public ReadOnly Property Touched_NetVATDue() As Boolean
		Get
			Return (o_NetVATDue <> m_NetVATDue)
		End Get
	End Property

	Protected m_NilPaytInd As String
	Protected o_NilPaytInd As String
	Public Property NilPaytInd() As String
		Get
			Return m_NilPaytInd
		End Get
		Set(ByVal Value As String)
			m_NilPaytInd = Value
		End Set
	End Property
	Public ReadOnly Property Old_NilPaytInd() As String
		Get
			Return o_NilPaytInd
		End Get
	End Property
	Public ReadOnly Property Touched_NilPaytInd() As Boolean
		Get
			Return (o_NilPaytInd <> m_NilPaytInd)
		End Get
	End Property

	Protected m_RepaytInd As String
	Protected o_RepaytInd As String
	Public Property RepaytInd() As String
		Get
			Return m_RepaytInd
		End Get
		Set(ByVal Value As String)
			m_RepaytInd = Value
		End Set
	End Property
	Public ReadOnly Property Old_RepaytInd() As String
		Get
			Return o_RepaytInd
		End Get
	End Property
	Public ReadOnly Property Touched_RepaytInd() As Boolean
		Get
			Return (o_RepaytInd <> m_RepaytInd)
		End Get
	End Property

	Protected m_DDColDate As String
	Protected o_DDColDate As String
	Public Property DDColDate() As String
		Get
			Return m_DDColDate
		End Get
		Set(ByVal Value As String)
			m_DDColDate = Value
		End Set
	End Property
	Public ReadOnly Property Old_DDColDate() As String
		Get
			Return o_DDColDate
		End Get
	End Property
	Public ReadOnly Property Touched_DDColDate() As Boolean
		Get
			Return (o_DDColDate <> m_DDColDate)
		End Get
	End Property

	Protected m_DDInstrStat As String
	Protected o_DDInstrStat As String
	Public Property DDInstrStat() As String
		Get
			Return m_DDInstrStat
		End Get
		Set(ByVal Value As String)
			m_DDInstrStat = Value
		End Set
	End Property
	Public ReadOnly Property Old_DDInstrStat() As String
		Get
			Return o_DDInstrStat
		End Get
	End Property
	Public ReadOnly Property Touched_DDInstrStat() As Boolean
		Get
			Return (o_DDInstrStat <> m_DDInstrStat)
		End Get
	End Property

	''' <summary>
	''' Like NetVATDue, this amount is changed only by its setter and by Clear.
	''' </summary>
	Protected m_AASBalPayt As Decimal
	Protected o_AASBalPayt As Decimal
	Public Property AASBalPayt() As Decimal
		Get
			Return m_AASBalPayt
		End Get
		Set(ByVal Value As Decimal)
			m_AASBalPayt = Value
		End Set
	End Property
	Public ReadOnly Property Old_AASBalPayt() As Decimal
		Get
			Return o_AASBalPayt
		End Get
	End Property
	Public ReadOnly Property Touched_AASBalPayt() As Boolean
		Get
			Return (o_AASBalPayt <> m_AASBalPayt)
		End Get
	End Property

	Protected m_InfNotNarr As String
	Protected o_InfNotNarr As String
	Public Property InfNotNarr() As String
		Get
			Return m_InfNotNarr
		End Get
		Set(ByVal Value As String)
			m_InfNotNarr = Value
		End Set
	End Property
	Public ReadOnly Property Old_InfNotNarr() As String
		Get
			Return o_InfNotNarr
		End Get
	End Property
	Public ReadOnly Property Touched_InfNotNarr() As Boolean
		Get
			Return (o_InfNotNarr <> m_InfNotNarr)
		End Get
	End Property

	Protected m_ImportID As String
	Protected o_ImportID As String
	Public Property ImportID() As String
		Get
			Return m_ImportID
		End Get
		Set(ByVal Value As String)
			m_ImportID = Value
		End Set
	End Property
	Public ReadOnly Property Old_ImportID() As String
		Get
			Return o_ImportID
		End Get
	End Property
	Public ReadOnly Property Touched_ImportID() As Boolean
		Get
			Return (o_ImportID <> m_ImportID)
		End Get
	End Property

	Protected m_AdjReason As String
	Protected o_AdjReason
	Public Property AdjReason() As String
		Get
			Return m_AdjReason
		End Get
		Set(ByVal Value As String)
			m_AdjReason = Value
		End Set
	End Property
	Public ReadOnly Property Old_AdjReason() As String
		Get
			Return o_AdjReason
		End Get
	End Property
	Public ReadOnly Property Touched_AdjReason() As Boolean
		Get
			Return (o_AdjReason <> m_AdjReason)
		End Get
	End Property


#End Region

	''' <summary>
	''' Runs InitNew right after base construction, so a new instance starts with default values and
	''' nothing reported as touched.
	''' </summary>
	Public Sub New()

		MyBase.New()
		InitNew()

	End Sub

	''' <summary>
	''' Answers whether the record holds no data. A positive record id ends the check at once with
	''' False. Otherwise each remaining field is compared with an empty string and Cnt counts the
	''' ones that differ.
	''' </summary>
	Public ReadOnly Property IsBlank() As Boolean
		Get
			Dim Cnt As Integer = 0
			Dim bVal As Boolean = True
			' The id test runs first, so a record with a key counts as not blank even if every
			' other field is empty.
			If m_vatRetID > 0 Then Return False

			If m_vatRegistrationID <> "" Then
				Cnt += 1
			End If

			If m_periodEndDate <> "" Then
				Cnt += 1
			End If

			If m_periodStartDate <> "" Then
				Cnt += 1
			End If

			If m_returnDueDate <> "" Then
				Cnt += 1
			End If

			If m_notes <> "" Then
				Cnt += 1
			End If

			If m_VATSales <> "" Then
				Cnt += 1
			End If

			If m_VATAquisitions <> "" Then
				Cnt += 1
			End If

			If m_VATTotal <> "" Then
				Cnt += 1
			End If

			If m_VATPurchases <> "" Then
				Cnt += 1
			End If

			If m_VATNet <> "" Then
				Cnt += 1
			End If

			If m_totalSales <> "" Then
				Cnt += 1
			End If

			If m_totalPurchases <> "" Then
				Cnt += 1
			End If

			If m_totalSupplies <> "" Then
				Cnt += 1
			End If

			If m_totalAquisitions <> "" Then
				Cnt += 1
			End If

			If m_AdjVATSales <> "" Then
				Cnt += 1
			End If

			If m_AdjVATPurchases <> "" Then
				Cnt += 1
			End If

			If m_AdjTotalSales <> "" Then
				Cnt += 1
			End If

			If m_AdjTotalPurchases <> "" Then
				Cnt += 1
			End If

			If m_ActVATSales <> "" Then
				Cnt += 1
			End If

			If m_ActVATPurchases <> "" Then
				Cnt += 1
			End If

			If m_ActTotalSales <> "" Then
				Cnt += 1
			End If

			If m_ActTotalPurchases <> "" Then
				Cnt += 1
			End If

			If m_submittedDate <> "" Then
				Cnt += 1
			End If

			If m_calcVatTots <> "" Then
				Cnt += 1
			End If

			If m_IsSubmitted <> "" Then
				Cnt += 1
			End If

			If m_processingDate <> "" Then
				Cnt += 1
			End If

			If m_PaymentIndicator <> "" Then
				Cnt += 1
			End If

			If m_formBundleNumber <> "" Then
				Cnt += 1
			End If

			If m_chargeRefNumber <> "" Then
				Cnt += 1
			End If

			If m_PeriodKey <> "" Then
				Cnt += 1
			End If

			If m_Status <> "" Then
				Cnt += 1
			End If

			If m_IsMTDSub <> "" Then
				Cnt += 1
			End If

			If m_PaytDueDate <> "" Then
				Cnt += 1
			End If

			If m_VATDecRef <> "" Then
				Cnt += 1
			End If

			If m_PaytNotNarr <> "" Then
				Cnt += 1
			End If

			If m_NetVATDue <> "" Then
				Cnt += 1
			End If

			If m_NilPaytInd <> "" Then
				Cnt += 1
			End If

			If m_RepaytInd <> "" Then
				Cnt += 1
			End If

			If m_DDColDate <> "" Then
				Cnt += 1
			End If

			If m_DDInstrStat <> "" Then
				Cnt += 1
			End If

			If m_AASBalPayt <> "" Then
				Cnt += 1
			End If

			If m_InfNotNarr <> "" Then
				Cnt += 1
			End If

			If m_ImportID <> "" Then
				Cnt += 1
			End If

			If m_AdjReason <> "" Then
				Cnt += 1
			End If

			' Cnt is only tested against zero, so a single non-empty field makes the record
			' non-blank. bVal is never changed from True, so it is returned only when nothing was
			' counted.
			If Cnt > 0 Then Return False
			Return bVal
		End Get
	End Property

	''' <summary>
	''' Reports True when any compared field differs from its snapshot. The OrElse chain stops at
	''' the first difference, so the order of the terms changes nothing but how many comparisons
	''' run.
	''' </summary>
	Public ReadOnly Property IsTouched() As Boolean
		Get
			Dim bVal As Boolean=False

			' vatRetID is not among the compared fields, so a record whose only change is its id
			' reads as untouched here, while Touched_vatRetID still reports it.
			If o_vatRegistrationID <> m_vatRegistrationID _
					OrElse o_periodEndDate <> m_periodEndDate _
					OrElse o_returnDueDate <> m_returnDueDate _
					OrElse o_notes <> m_notes _
					OrElse o_VATSales <> m_VATSales _
					OrElse o_VATAquisitions <> m_VATAquisitions _
					OrElse o_VATTotal <> m_VATTotal _
					OrElse o_VATPurchases <> m_VATPurchases _
					OrElse o_VATNet <> m_VATNet _
					OrElse o_totalSales <> m_totalSales _
					OrElse o_totalPurchases <> m_totalPurchases _
					OrElse o_totalSupplies <> m_totalSupplies _
					OrElse o_totalAquisitions <> m_totalAquisitions _
					OrElse o_AdjVATSales <> m_AdjVATSales _
					OrElse o_AdjVATPurchases <> m_AdjVATPurchases _
					OrElse o_AdjTotalSales <> m_AdjTotalSales _
					OrElse o_AdjTotalPurchases <> m_AdjTotalPurchases _
					OrElse o_ActVATSales <> m_ActVATSales _
					OrElse o_ActVATPurchases <> m_ActVATPurchases _
					OrElse o_ActTotalSales <> m_ActTotalSales _
					OrElse o_ActTotalPurchases <> m_ActTotalPurchases _
					OrElse o_submittedDate <> m_submittedDate _
					OrElse o_calcVatTots <> m_calcVatTots _
					OrElse o_periodStartDate <> m_periodStartDate _
					OrElse o_IsSubmitted <> m_IsSubmitted _
					OrElse m_processingDate <> o_processingDate _
					OrElse m_PaymentIndicator <> o_PaymentIndicator _
					OrElse m_formBundleNumber <> o_formBundleNumber _
					OrElse m_chargeRefNumber <> o_chargeRefNumber _
					OrElse m_PeriodKey <> o_PeriodKey _
					OrElse m_Status <> o_Status _
					OrElse m_IsMTDSub <> o_IsMTDSub _
					OrElse m_PaytDueDate <> o_PaytDueDate _
					OrElse m_VATDecRef <> o_VATDecRef _
					OrElse m_PaytNotNarr <> o_PaytNotNarr _
					OrElse m_NetVATDue <> o_NetVATDue _
					OrElse m_NilPaytInd <> o_NilPaytInd _
					OrElse m_RepaytInd <> o_RepaytInd _
					OrElse m_DDColDate <> o_DDColDate _
					OrElse m_DDInstrStat <> o_DDInstrStat _
					OrElse m_AASBalPayt <> o_AASBalPayt _
					OrElse m_InfNotNarr <> o_InfNotNarr _
					OrElse m_ImportID <> o_ImportID _
					OrElse m_AdjReason <> o_AdjReason Then
						bVal = True
			End If
			Return bVal

		End Get
	End Property


	''' <summary>
	''' Clear already ends with SetOrigs, so the second snapshot copies the same defaults again.
	''' After either call, every Touched_ property and IsTouched read False.
	''' </summary>
	Public Sub InitNew()

		Clear()
		SetOrigs()
	End Sub

	''' <summary>
	''' Resets every live value to its default: 0 for the id and amounts, "" for most text, and
	''' "False" for calcVatTots and IsSubmitted. It then snapshots, so a cleared record looks
	''' unchanged rather than edited.
	''' </summary>
	Public Sub Clear()

		m_vatRetID = 0
		m_vatRegistrationID = ""
		m_periodEndDate = ""
		m_periodStartDate = ""
		m_returnDueDate = ""
		m_notes = ""
		m_VATSales = 0.0
		m_VATAquisitions = 0.0
		m_VATTotal = 0.0
		m_VATPurchases = 0.0
		m_VATNet = 0.0
		m_totalSales = 0.0
		m_totalPurchases = 0.0
		m_totalSupplies = 0.0
		m_totalAquisitions = 0.0
		m_AdjVATSales = 0.0
		m_AdjVATPurchases = 0.0
		m_AdjTotalSales = 0.0
		m_AdjTotalPurchases = 0.0
		m_ActVATSales = 0.0
		m_ActVATPurchases = 0.0
		m_ActTotalSales = 0.0
		m_ActTotalPurchases = 0.0
		m_submittedDate = ""
		' These two flags default to the text "False" rather than an empty string.
		' CalcAmountsAndSave relies on calcVatTots being read through SToB.
		m_calcVatTots = "False"
		m_IsSubmitted = "False"
		m_processingDate = ""
		m_PaymentIndicator = ""
		m_formBundleNumber = ""
		m_chargeRefNumber = ""
		m_PeriodKey = ""
		m_Status = ""
		m_IsMTDSub = ""
		m_PaytDueDate = ""
		m_VATDecRef = ""
		m_PaytNotNarr = ""
		m_NetVATDue = 0.0
		m_NilPaytInd = ""
		m_RepaytInd = ""
		m_DDColDate = ""
		m_DDInstrStat = ""
		m_AASBalPayt = 0.0
		m_InfNotNarr = ""
		m_ImportID = ""
		m_AdjReason = ""
		' Without this snapshot, every field that held data before Clear would report as touched
		' against its old captured value.
		SetOrigs()

	End Sub

	''' <summary>
	''' Copies every live value into its o_ partner, making the current state the baseline that
	''' Touched_ properties and IsTouched compare against. Any change made before this call stops
	''' being reported once it runs.
	''' </summary>
	Public Sub SetOrigs()

		o_vatRetID = m_vatRetID
		o_vatRegistrationID = m_vatRegistrationID
		o_periodEndDate = m_periodEndDate
		o_periodStartDate = m_periodStartDate
		o_returnDueDate = m_returnDueDate
		o_notes = m_notes
		o_VATSales = m_VATSales
		o_VATAquisitions = m_VATAquisitions
		o_VATTotal = m_VATTotal
		o_VATPurchases = m_VATPurchases
		o_VATNet = m_VATNet
		o_totalSales = m_totalSales
		o_totalPurchases = m_totalPurchases
		o_totalSupplies = m_totalSupplies
		o_totalAquisitions = m_totalAquisitions
		o_AdjVATSales = m_AdjVATSales
		o_AdjVATPurchases = m_AdjVATPurchases
		o_AdjTotalSales = m_AdjTotalSales
		o_AdjTotalPurchases = m_AdjTotalPurchases
		o_ActVATSales = m_ActVATSales
		o_ActVATPurchases = m_ActVATPurchases
		o_ActTotalSales = m_ActTotalSales
		o_ActTotalPurchases = m_ActTotalPurchases
		o_submittedDate = m_submittedDate
		o_calcVatTots = m_calcVatTots
		o_IsSubmitted = m_IsSubmitted
		o_processingDate = m_processingDate
		o_PaymentIndicator = m_PaymentIndicator
		o_formBundleNumber = m_formBundleNumber
		o_chargeRefNumber = m_chargeRefNumber
		o_PeriodKey = m_PeriodKey
		o_Status = m_Status
		o_IsMTDSub = m_IsMTDSub
		o_PaytDueDate = m_PaytDueDate
		o_VATDecRef = m_VATDecRef
		o_PaytNotNarr = m_PaytNotNarr
		o_NetVATDue = m_NetVATDue
		o_NilPaytInd = m_NilPaytInd
		o_RepaytInd = m_RepaytInd
		o_DDColDate = m_DDColDate
		o_DDInstrStat = m_DDInstrStat
		o_AASBalPayt = m_AASBalPayt
		o_InfNotNarr = m_InfNotNarr
		o_ImportID = m_ImportID
		o_AdjReason = m_AdjReason
	End Sub
	''' <summary>
	''' Refreshes the computed VAT boxes for the return with key m_vatRetID. Amounts travel to and
	''' from the connection as whole hundredths in Long form. UseTxnCode picks which of the two
	''' connection queries fills them. Nothing is saved and no snapshot is taken, so the refreshed
	''' fields show as touched afterwards.
	''' </summary>
	Public Sub CalcAmounts(ByVal Con As DataConnection, ByVal UseTxnCode As Boolean)
		' Each local starts at 0. If the connection call leaves one unset, the matching field
		' becomes 0 after scaling.
		Dim VATSales As Long = 0
		Dim VATAquisitions As Long = 0
		Dim VATTotal As Long = 0
		Dim VATPurchases As Long = 0
		Dim VATNet As Long = 0
		Dim totalSales As Long = 0
		Dim totalPurchases As Long = 0
		Dim totalSupplies As Long = 0
		Dim totalAquisitions As Long = 0
		' Both branches pass the same arguments in the same order and differ only in the
		' connection method they call.
		If UseTxnCode Then
			' The adjustments are multiplied by 100 before cLongS, so the connection receives
			' hundredths: an AdjVATPurchases of -5.50 goes out as cLongS of -550.
			Con.GetBoxAmtForVRUseTxnCode(m_vatRetID, VATSales, VATAquisitions, VATTotal, VATPurchases, VATNet, totalSales, totalPurchases, totalSupplies, totalAquisitions, cLongS(m_AdjVATSales * 100), cLongS(m_AdjVATPurchases * 100))
		Else
			Con.GetBoxAmtForVR(m_vatRetID, VATSales, VATAquisitions, VATTotal, VATPurchases, VATNet, totalSales, totalPurchases, totalSupplies, totalAquisitions, cLongS(m_AdjVATSales * 100), cLongS(m_AdjVATPurchases * 100))
		End If

		' The / operator divides in floating point, so 150075 / 100 yields 1500.75 before it is
		' stored in the Decimal field; the divide by 100 undoes the hundredths scaling.
		m_VATSales = VATSales / 100
		m_VATAquisitions = VATAquisitions / 100
		m_VATTotal = VATTotal / 100
		m_VATPurchases = VATPurchases / 100
		m_VATNet = VATNet / 100
		m_totalSales = totalSales / 100
		m_totalPurchases = totalPurchases / 100
		m_totalSupplies = totalSupplies / 100
		m_totalAquisitions = totalAquisitions / 100

		' The actual figures use the freshly scaled bases plus the adjustments held in memory.
		' With VATSales 1500.75 and AdjVATSales 12.34, ActVATSales becomes 1513.09.
		m_ActVATSales = m_VATSales + m_AdjVATSales
		m_ActVATPurchases = m_VATPurchases + m_AdjVATPurchases
	End Sub

	''' <summary>
	''' Repeats the CalcAmounts work and then saves the record, but only when the calcVatTots flag
	''' allows it. When the flag does not allow it, no field changes and nothing is saved.
	''' </summary>
	Public Sub CalcAmountsAndSave(ByVal Con As DataConnection, ByVal UseTxnCode As Boolean)
		' The whole fetch, scale and save sequence sits inside this test, so a record whose flag
		' reads "False" keeps its stored box amounts untouched.
		If SToB(m_calcVatTots) Then
			Dim VATSales As Long = 0
			Dim VATAquisitions As Long = 0
			Dim VATTotal As Long = 0
			Dim VATPurchases As Long = 0
			Dim VATNet As Long = 0
			Dim totalSales As Long = 0
			Dim totalPurchases As Long = 0
			Dim totalSupplies As Long = 0
			Dim totalAquisitions As Long = 0
			If UseTxnCode Then
				Con.GetBoxAmtForVRUseTxnCode(m_vatRetID, VATSales, VATAquisitions, VATTotal, VATPurchases, VATNet, totalSales, totalPurchases, totalSupplies, totalAquisitions, cLongS(m_AdjVATSales * 100), cLongS(m_AdjVATPurchases * 100))
			Else
				Con.GetBoxAmtForVR(m_vatRetID, VATSales, VATAquisitions, VATTotal, VATPurchases, VATNet, totalSales, totalPurchases, totalSupplies, totalAquisitions, cLongS(m_AdjVATSales * 100), cLongS(m_AdjVATPurchases * 100))
			End If

			m_VATSales = VATSales / 100
			m_VATAquisitions = VATAquisitions / 100
			m_VATTotal = VATTotal / 100
			m_VATPurchases = VATPurchases / 100
			m_VATNet = VATNet / 100
			m_totalSales = totalSales / 100
			m_totalPurchases = totalPurchases / 100
			m_totalSupplies = totalSupplies / 100
			m_totalAquisitions = totalAquisitions / 100

			m_ActVATSales = m_VATSales + m_AdjVATSales
			m_ActVATPurchases = m_VATPurchases + m_AdjVATPurchases
			' The save comes after every field has been recomputed, so the object handed to
			' SaveVATRet already carries the new totals and actual figures.
			Con.SaveVATRet(Me, True)
		End If
	End Sub
	''' <summary>
	''' Rebuilds the adjusted figures from values already in memory, without the connection.
	''' Example: VATSales 100, AdjVATSales 0, VATAquisitions 20, VATPurchases 150, AdjVATPurchases
	''' -10. ActVATSales is left as it was, ActVATPurchases becomes 140, VATTotal 120 and VATNet
	''' |120 - 140| = 20.
	''' </summary>
	Public Sub RecalcAdj()
		Dim rActVATSales As Decimal
		Dim rActVATPurchases As Decimal

		' Both sums are always computed and used for VATTotal and VATNet below, even when the
		' matching Act field is not updated.
		rActVATSales = m_VATSales + m_AdjVATSales
		rActVATPurchases = m_VATPurchases + m_AdjVATPurchases
		' A zero adjustment leaves the stored Act value in place, so a previously set ActVATSales
		' survives even if it no longer equals VATSales.
		If m_AdjVATSales <> 0 Then
			m_ActVATSales = rActVATSales
		End If

		If m_AdjVATPurchases <> 0 Then
			m_ActVATPurchases = rActVATPurchases
		End If

		' VATTotal is rebuilt from the freshly computed sales sum, not from the stored
		' ActVATSales, so the two can disagree when AdjVATSales is zero.
		Dim rVATTotal As Decimal = rActVATSales + m_VATAquisitions
		m_VATTotal = rVATTotal
		' Math.Abs drops the sign, so a total 20 below purchases and one 20 above both give a
		' VATNet of 20.
		m_VATNet = Math.Abs(rVATTotal - rActVATPurchases)
	End Sub
End Class
