''' <summary>
''' Holds a penalty summary as one object graph: scalar totals and summary figures on the outer
''' class, plus two lists, Details of Penalty_Details and latePaymentPenalty of
''' latePaymentPenalty_Details. Each item in those lists owns its own child lists of
''' late-submission, appeal or time-to-pay entries, and appealInformation_Details is used by both
''' item kinds. Every value sits in a Protected backing field behind a plain property with no
''' validation, so subclasses can reach the fields directly. Lists are created in constructors and
''' exposed read-only, so callers populate them with Add rather than by assigning new lists.
''' </summary>
Public Class Penalties
    ''' <summary>
    ''' The four total fields are text and hold Nothing until set, unlike the Integer, Date and
    ''' Decimal summary fields that follow, which default to 0 or Date.MinValue.
    ''' </summary>
    Protected m_total_LSPTotalValue As String
    Protected m_total_penalisedPrincipalTotal As String
    Protected m_total_LPPPostedTotal As String
    Protected m_total_LPPEstimatedTotal As String
    Protected m_summary_activePenaltyPoints As Integer
    Protected m_summary_inactivePenaltyPoints As Integer
    ''' <summary>
    ''' Date has no empty state: if never assigned, this holds Date.MinValue, so a reader cannot
    ''' tell an unset date from that value without a separate check.
    ''' </summary>
    Protected m_summary_PoCAchievementDate As Date
    Protected m_summary_regimeThreshold As Integer
    ''' <summary>
    ''' Decimal, whereas the total fields above are String. An unset value reads as 0, not Nothing.
    ''' </summary>
    Protected m_summary_penaltyChargeAmount As Decimal
    Protected m_Details As List(Of Penalty_Details)
    Protected m_latePaymentPenalty As List(Of latePaymentPenalty_Details)

    ''' <summary>
    ''' Creates both top-level lists up front so that the read-only Details and latePaymentPenalty
    ''' properties return an empty list instead of Nothing on a new instance. The scalar fields keep
    ''' their type defaults.
    ''' </summary>
    Public Sub New()
        m_Details = New List(Of Penalty_Details)
        m_latePaymentPenalty = New List(Of latePaymentPenalty_Details)
    End Sub
    ''' <summary>
    ''' One late-submission record, attached to a Penalty_Details through its LateSubmission list.
    ''' All seven values, including the period and receipt dates, are kept as text and are Nothing
    ''' until assigned.
    ''' </summary>
    Public Class LateSubmission_Details
        Protected m_lateSubmissionID As String
        Protected m_taxPeriod As String
        Protected m_taxReturnStatus As String
        Protected m_taxPeriodStartDate As String
        Protected m_taxPeriodEndDate As String
        Protected m_taxPeriodDueDate As String
        Protected m_returnReceiptDate As String
        ''' <summary>
        ''' This parameterless constructor initialises no field, so every property of a new instance
        ''' reads Nothing until it is set.
        ''' </summary>
        Public Sub New()

        End Sub
        Public Property lateSubmissionID As String
            Get
                Return m_lateSubmissionID
            End Get
            Set(value As String)
                m_lateSubmissionID = value
            End Set
        End Property
        Public Property taxPeriod As String
            Get
                Return m_taxPeriod
            End Get
            Set(value As String)
                m_taxPeriod = value
            End Set
        End Property
        Public Property taxReturnStatus As String
            Get
                Return m_taxReturnStatus
            End Get
            Set(value As String)
                m_taxReturnStatus = value
            End Set
        End Property
        ''' <summary>
        ''' The period dates here are strings, unlike the Date-typed fields on Penalty_Details, so
        ''' no parsing or format check happens on assignment.
        ''' </summary>
        Public Property taxPeriodStartDate As String
            Get
                Return m_taxPeriodStartDate
            End Get
            Set(value As String)
                m_taxPeriodStartDate = value
            End Set
        End Property
        Public Property taxPeriodEndDate As String
            Get
                Return m_taxPeriodEndDate
            End Get
            Set(value As String)
                m_taxPeriodEndDate = value
            End Set
        End Property
        Public Property taxPeriodDueDate As String
            Get
                Return m_taxPeriodDueDate
            End Get
            Set(value As String)
                m_taxPeriodDueDate = value
            End Set
        End Property
        Public Property returnReceiptDate As String
            Get
                Return m_returnReceiptDate
            End Get
            Set(value As String)
                m_returnReceiptDate = value
            End Set
        End Property

    End Class
    ''' <summary>
    ''' Appeal entry type reused by both Penalty_Details and latePaymentPenalty_Details, so any
    ''' change to its members affects both kinds of penalty item.
    ''' </summary>
    Public Class appealInformation_Details
        Protected m_appealStatus As String
        Protected m_appealLevel As String
        ''' <summary>
        ''' Leaves both values as Nothing until a caller sets them.
        ''' </summary>
        Public Sub New()

        End Sub
        Public Property appealStatus As String
            Get
                Return m_appealStatus
            End Get
            Set(value As String)
                m_appealStatus = value
            End Set
        End Property
        Public Property appealLevel As String
            Get
                Return m_appealLevel
            End Get
            Set(value As String)
                m_appealLevel = value
            End Set
        End Property

    End Class
    ''' <summary>
    ''' Time-to-pay entry held in latePaymentPenalty_Details.timeToPay. The start and end are text,
    ''' and nothing here checks that the end follows the start.
    ''' </summary>
    Public Class timeToPay_Details
        Protected m_TTPStartDate As String
        Protected m_TTPEndDate As String
        Public Sub New()

        End Sub
        Public Property TTPStartDate As String
            Get
                Return m_TTPStartDate
            End Get
            Set(value As String)
                m_TTPStartDate = value
            End Set
        End Property
        Public Property TTPEndDate As String
            Get
                Return m_TTPEndDate
            End Get
            Set(value As String)
                m_TTPEndDate = value
            End Set
        End Property
    End Class
    ''' <summary>
    ''' One entry in Penalties.Details. Scalars sit behind plain properties, while the two child
    ''' collections are created in the constructor and exposed read-only.
    ''' </summary>
    Public Class Penalty_Details
        Protected m_penaltyNumber As String
        ''' <summary>
        ''' penaltyOrder is text, so sorting on it compares characters, not numbers. For example,
        ''' "10" sorts before "9" because '1' comes before '9'.
        ''' </summary>
        Protected m_penaltyOrder As String
        Protected m_penaltyCategory As String
        Protected m_penaltyStatus As String
        Protected m_FAPIndicator As String
        ''' <summary>
        ''' These three Date fields default to Date.MinValue when not set, while the charge fields
        ''' further down are String and default to Nothing.
        ''' </summary>
        Protected m_penaltyCreationDate As Date
        Protected m_penaltyExpiryDate As Date
        Protected m_expiryReason As String
        Protected m_communicationsDate As Date
        Protected m_LateSubmission As List(Of LateSubmission_Details)
        Protected m_appealInformation As List(Of appealInformation_Details)
        Protected m_chargeReference As String
        Protected m_chargeAmount As String
        Protected m_chargeOutstandingAmount As String
        Protected m_chargeDueDate As String

        ''' <summary>
        ''' Creating the lists here lets callers Add late-submission and appeal entries straight
        ''' after New without a Nothing check.
        ''' </summary>
        Public Sub New()
            m_LateSubmission = New List(Of LateSubmission_Details)
            m_appealInformation = New List(Of appealInformation_Details)
        End Sub

        Public Property penaltyNumber As String
            Get
                Return m_penaltyNumber
            End Get
            Set(value As String)
                m_penaltyNumber = value
            End Set
        End Property
        Public Property penaltyOrder As String
            Get
                Return m_penaltyOrder
            End Get
            Set(value As String)
                m_penaltyOrder = value
            End Set
        End Property
        Public Property penaltyCategory As String
            Get
                Return m_penaltyCategory
            End Get
            Set(value As String)
                m_penaltyCategory = value
            End Set
        End Property
        Public Property penaltyStatus As String
            Get
                Return m_penaltyStatus
            End Get
            Set(value As String)
                m_penaltyStatus = value
            End Set
        End Property
        Public Property FAPIndicator As String
            Get
                Return m_FAPIndicator
            End Get
            Set(value As String)
                m_FAPIndicator = value
            End Set
        End Property
        Public Property penaltyCreationDate As Date
            Get
                Return m_penaltyCreationDate
            End Get
            Set(value As Date)
                m_penaltyCreationDate = value
            End Set
        End Property
        Public Property penaltyExpiryDate As Date
            Get
                Return m_penaltyExpiryDate
            End Get
            Set(value As Date)
                m_penaltyExpiryDate = value
            End Set
        End Property
        Public Property expiryReason As String
            Get
                Return m_expiryReason
            End Get
            Set(value As String)
                m_expiryReason = value
            End Set
        End Property
        Public Property communicationsDate As Date
            Get
                Return m_communicationsDate
            End Get
            Set(value As Date)
                m_communicationsDate = value
            End Set
        End Property
        ''' <summary>
        ''' Only the list reference is read-only. Callers can still Add, Remove or Clear entries,
        ''' and every holder of this object sees the same list.
        ''' </summary>
        Public ReadOnly Property LateSubmission As List(Of LateSubmission_Details)
            Get
                Return m_LateSubmission
            End Get
        End Property

        ''' <summary>
        ''' Same pattern as LateSubmission: appeal entries are added to the returned list, which was
        ''' created in the constructor.
        ''' </summary>
        Public ReadOnly Property appealInformation As List(Of appealInformation_Details)
            Get
                Return m_appealInformation
            End Get
        End Property
        Public Property chargeReference As String
            Get
                Return m_chargeReference
            End Get
            Set(value As String)
                m_chargeReference = value
            End Set
        End Property
        ''' <summary>
        ''' chargeAmount and chargeOutstandingAmount are text, so any total built from them must
        ''' parse them. An unset one is Nothing and needs handling before parsing.
        ''' </summary>
        Public Property chargeAmount As String
            Get
                Return m_chargeAmount
            End Get
            Set(value As String)
                m_chargeAmount = value
            End Set
        End Property
        Public Property chargeOutstandingAmount As String
            Get
                Return m_chargeOutstandingAmount
            End Get
            Set(value As String)
                m_chargeOutstandingAmount = value
            End Set
        End Property
        ''' <summary>
        ''' Unlike penaltyCreationDate and penaltyExpiryDate, this due date is a String, so it is
        ''' neither parsed nor compared as a date here.
        ''' </summary>
        Public Property chargeDueDate As String
            Get
                Return m_chargeDueDate
            End Get
            Set(value As String)
                m_chargeDueDate = value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' The outer total properties are plain pass-throughs with no parsing, rounding or cross-check
    ''' against the items in Details or latePaymentPenalty.
    ''' </summary>
    Public Property total_LSPTotalValue As String
        Get
            Return m_total_LSPTotalValue
        End Get
        Set(value As String)
            m_total_LSPTotalValue = value
        End Set
    End Property
    Public Property total_penalisedPrincipalTotal As String
        Get
            Return m_total_penalisedPrincipalTotal
        End Get
        Set(value As String)
            m_total_penalisedPrincipalTotal = value
        End Set
    End Property
    Public Property total_LPPPostedTotal As String
        Get
            Return m_total_LPPPostedTotal
        End Get
        Set(value As String)
            m_total_LPPPostedTotal = value
        End Set
    End Property
    Public Property total_LPPEstimatedTotal As String
        Get
            Return m_total_LPPEstimatedTotal
        End Get
        Set(value As String)
            m_total_LPPEstimatedTotal = value
        End Set
    End Property
    ''' <summary>
    ''' Point counts are Integer and default to 0, so an instance whose summary was never filled
    ''' reads as having zero active and zero inactive points.
    ''' </summary>
    Public Property summary_activePenaltyPoints As Integer
        Get
            Return m_summary_activePenaltyPoints
        End Get
        Set(value As Integer)
            m_summary_activePenaltyPoints = value
        End Set
    End Property
    Public Property summary_inactivePenaltyPoints As Integer
        Get
            Return m_summary_inactivePenaltyPoints
        End Get
        Set(value As Integer)
            m_summary_inactivePenaltyPoints = value
        End Set
    End Property
    ''' <summary>
    ''' Returns Date.MinValue when never assigned. Check for that before displaying or comparing
    ''' this date.
    ''' </summary>
    Public Property summary_PoCAchievementDate As Date
        Get
            Return m_summary_PoCAchievementDate
        End Get
        Set(value As Date)
            m_summary_PoCAchievementDate = value
        End Set
    End Property
    ''' <summary>
    ''' An Integer stored as given. Nothing in this class compares summary_activePenaltyPoints
    ''' against it.
    ''' </summary>
    Public Property summary_regimeThreshold As Integer
        Get
            Return m_summary_regimeThreshold
        End Get
        Set(value As Integer)
            m_summary_regimeThreshold = value
        End Set
    End Property
    Public Property summary_penaltyChargeAmount As Decimal
        Get
            Return m_summary_penaltyChargeAmount
        End Get
        Set(value As Decimal)
            m_summary_penaltyChargeAmount = value
        End Set
    End Property

    ''' <summary>
    ''' Exposes the list created in the Penalties constructor. The reference cannot be swapped
    ''' through this property, so filling it means calling Add on the returned list.
    ''' </summary>
    Public ReadOnly Property Details As List(Of Penalty_Details)
        Get
            Return m_Details
        End Get
    End Property
    ''' <summary>
    ''' One entry in Penalties.latePaymentPenalty. Its amount fields mix types: the accruing and
    ''' posted amounts are Decimal and default to 0, while the paid and outstanding amounts are
    ''' String and default to Nothing, so code that sums them must convert the text ones first.
    ''' </summary>
    Public Class latePaymentPenalty_Details
        Protected m_principalChargeReference As String
        Protected m_penaltyCategory As String
        Protected m_penaltyStatus As String
        Protected m_penaltyAmountAccruing As Decimal
        Protected m_penaltyAmountPosted As Decimal
        Protected m_penaltyAmountPaid As String
        Protected m_penaltyAmountOutstanding As String
        ''' <summary>
        ''' The LPP1 and LPP2 figures and percentages are stored as text exactly as assigned, and
        ''' nothing in this class computes a penalty from them.
        ''' </summary>
        Protected m_LPP1LRCalculationAmount As String
        Protected m_LPP1LRPercentage As String
        Protected m_LPP1HRCalculationAmount As String
        Protected m_LPP1HRPercentage As String
        Protected m_LPP2Days As String
        Protected m_LPP2Percentage As String
        Protected m_penaltyChargeCreationDate As Date
        Protected m_communicationsDate As Date
        Protected m_penaltyChargeReference As String
        Protected m_penaltyChargeDueDate As Date
        Protected m_appealInformation As List(Of appealInformation_Details)
        Protected m_principalChargeDocNumber As String
        Protected m_principalChargeMainTransaction As String
        Protected m_principalChargeSubTransaction As String
        Protected m_principalChargeBillingFrom As Date
        Protected m_principalChargeBillingTo As Date
        Protected m_principalChargeDueDate As Date
        Protected m_principalChargeLatestClearing As String
        Protected m_timeToPay As List(Of timeToPay_Details)
        ''' <summary>
        ''' Creates the appeal and time-to-pay lists so that both read-only properties return empty
        ''' lists on a new instance.
        ''' </summary>
        Public Sub New()
            m_appealInformation = New List(Of appealInformation_Details)
            m_timeToPay = New List(Of timeToPay_Details)
        End Sub
        Public Property principalChargeReference As String
            Get
                Return m_principalChargeReference
            End Get
            Set(value As String)
                m_principalChargeReference = value
            End Set
        End Property
        Public Property penaltyCategory As String
            Get
                Return m_penaltyCategory
            End Get
            Set(value As String)
                m_penaltyCategory = value
            End Set
        End Property
        Public Property penaltyStatus As String
            Get
                Return m_penaltyStatus
            End Get
            Set(value As String)
                m_penaltyStatus = value
            End Set
        End Property
        ''' <summary>
        ''' Decimal, so an unset accruing amount reads 0 and cannot be told apart from a real zero.
        ''' </summary>
        Public Property penaltyAmountAccruing As Decimal
            Get
                Return m_penaltyAmountAccruing
            End Get
            Set(value As Decimal)
                m_penaltyAmountAccruing = value
            End Set
        End Property
        Public Property penaltyAmountPosted As Decimal
            Get
                Return m_penaltyAmountPosted
            End Get
            Set(value As Decimal)
                m_penaltyAmountPosted = value
            End Set
        End Property
        Public Property penaltyAmountPaid As String
            Get
                Return m_penaltyAmountPaid
            End Get
            Set(value As String)
                m_penaltyAmountPaid = value
            End Set
        End Property
        Public Property penaltyAmountOutstanding As String
            Get
                Return m_penaltyAmountOutstanding
            End Get
            Set(value As String)
                m_penaltyAmountOutstanding = value
            End Set
        End Property
        Public Property LPP1LRCalculationAmount As String
            Get
                Return m_LPP1LRCalculationAmount
            End Get
            Set(value As String)
                m_LPP1LRCalculationAmount = value
            End Set
        End Property
        Public Property LPP1LRPercentage As String
            Get
                Return m_LPP1LRPercentage
            End Get
            Set(value As String)
                m_LPP1LRPercentage = value
            End Set
        End Property
        Public Property LPP1HRCalculationAmount As String
            Get
                Return m_LPP1HRCalculationAmount
            End Get
            Set(value As String)
                m_LPP1HRCalculationAmount = value
            End Set
        End Property
        Public Property LPP1HRPercentage As String
            Get
                Return m_LPP1HRPercentage
            End Get
            Set(value As String)
                m_LPP1HRPercentage = value
            End Set
        End Property
        Public Property LPP2Days As String
            Get
                Return m_LPP2Days
            End Get
            Set(value As String)
                m_LPP2Days = value
            End Set
        End Property
        Public Property LPP2Percentage As String
            Get
                Return m_LPP2Percentage
            End Get
            Set(value As String)
                m_LPP2Percentage = value
            End Set
        End Property
        ''' <summary>
        ''' The Date-typed properties in this class, including the penalty charge and principal
        ''' charge dates, read Date.MinValue when never set.
        ''' </summary>
        Public Property penaltyChargeCreationDate As Date
            Get
                Return m_penaltyChargeCreationDate
            End Get
            Set(value As Date)
                m_penaltyChargeCreationDate = value
            End Set
        End Property
        Public Property communicationsDate As Date
            Get
                Return m_communicationsDate
            End Get
            Set(value As Date)
                m_communicationsDate = value
            End Set
        End Property

        Public Property penaltyChargeReference As String
            Get
                Return m_penaltyChargeReference
            End Get
            Set(value As String)
                m_penaltyChargeReference = value
            End Set
        End Property
        Public Property penaltyChargeDueDate As Date
            Get
                Return m_penaltyChargeDueDate
            End Get
            Set(value As Date)
                m_penaltyChargeDueDate = value
            End Set
        End Property

        ''' <summary>
        ''' Uses the same appealInformation_Details type as Penalty_Details, but this is a separate
        ''' list owned by this entry.
        ''' </summary>
        Public ReadOnly Property appealInformation As List(Of appealInformation_Details)
            Get
                Return m_appealInformation
            End Get
        End Property
        Public Property principalChargeDocNumber As String
            Get
                Return m_principalChargeDocNumber
            End Get
            Set(value As String)
                m_principalChargeDocNumber = value
            End Set
        End Property
        Public Property principalChargeMainTransaction As String
            Get
                Return m_principalChargeMainTransaction
            End Get
            Set(value As String)
                m_principalChargeMainTransaction = value
            End Set
        End Property
        Public Property principalChargeSubTransaction As String
            Get
                Return m_principalChargeSubTransaction
            End Get
            Set(value As String)
                m_principalChargeSubTransaction = value
            End Set
        End Property
        ''' <summary>
        ''' The billing from and billing to values are independent Date properties. Nothing here
        ''' keeps the from date on or before the to date.
        ''' </summary>
        Public Property principalChargeBillingFrom As Date
            Get
                Return m_principalChargeBillingFrom
            End Get
            Set(value As Date)
                m_principalChargeBillingFrom = value
            End Set
        End Property
        Public Property principalChargeBillingTo As Date
            Get
                Return m_principalChargeBillingTo
            End Get
            Set(value As Date)
                m_principalChargeBillingTo = value
            End Set
        End Property
        Public Property principalChargeDueDate As Date
            Get
                Return m_principalChargeDueDate
            End Get
            Set(value As Date)
                m_principalChargeDueDate = value
            End Set
        End Property
        ''' <summary>
        ''' Kept as a String while the billing and due values beside it are Date, so it defaults to
        ''' Nothing rather than Date.MinValue.
        ''' </summary>
        Public Property principalChargeLatestClearing As String
            Get
                Return m_principalChargeLatestClearing
            End Get
            Set(value As String)
                m_principalChargeLatestClearing = value
            End Set
        End Property

        ''' <summary>
        ''' Same read-only pattern as appealInformation: callers add time-to-pay entries to the
        ''' returned list instead of assigning a new one.
        ''' </summary>
        Public ReadOnly Property timeToPay As List(Of timeToPay_Details)
            Get
                Return m_timeToPay
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Returns the list created in the Penalties constructor. Entries are added through it, and
    ''' every caller shares the same reference.
    ''' </summary>
    Public ReadOnly Property latePaymentPenalty As List(Of latePaymentPenalty_Details)
        Get
            Return m_latePaymentPenalty
        End Get
    End Property

End Class
