''' <summary>
''' What a printed VAT return shows: the business, the period and the nine boxes in pounds.
''' </summary>
Public Module Returns

    ''' <summary>
    ''' The printer reads a return through this, whether it comes from the database or from a
    ''' return held on screen.
    ''' </summary>
    Public Interface IVR_PrintData
        ''' <summary>
        ''' Every member is read-only, so code that prints a return can read it through this
        ''' interface but cannot change it.
        ''' </summary>
        ReadOnly Property CompanyName As String
        ReadOnly Property Add1 As String
        ReadOnly Property Add2 As String
        ReadOnly Property Add3 As String
        ReadOnly Property Add4 As String
        ReadOnly Property Postcode As String
        ReadOnly Property VRN As String
        ''' <summary>
        ''' The dates are strings, so each implementer formats them before handing them over; the
        ''' interface does no date conversion.
        ''' </summary>
        ReadOnly Property FromDate As String
        ReadOnly Property ToDate As String
        ReadOnly Property DueDate As String
        ReadOnly Property PrintedDate As String
        ''' <summary>
        ''' Nothing here ties the boxes together: Box3 and Box5 are whatever the implementer
        ''' supplies, not sums worked out from the other boxes.
        ''' </summary>
        ReadOnly Property Box1_VATSalesandOP As Decimal
        ReadOnly Property Box2_VATAcqEC As Decimal
        ReadOnly Property Box3_VATTotal As Decimal
        ReadOnly Property Box4_VATRec As Decimal
        ReadOnly Property Box5_VATNet As Decimal
        ReadOnly Property Box6_NetSalesandOP As Decimal
        ReadOnly Property Box7_NetPurchase As Decimal
        ReadOnly Property Box8_NetSupplies As Decimal
        ReadOnly Property Box9_NetAcqEC As Decimal
        ''' <summary>
        ''' Box_BalAmt is a further amount beside the nine numbered boxes.
        ''' </summary>
        ReadOnly Property Box_BalAmt As Decimal
        ''' <summary>
        ''' IsSubmitted and SubmittedDate are separate members, and nothing here requires
        ''' SubmittedDate to be filled when IsSubmitted is True.
        ''' </summary>
        ReadOnly Property IsSubmitted As Boolean
        ReadOnly Property SubmittedDate As String
    End Interface

    ''' <summary>
    ''' Dates are text as the caller formats them; amounts are pounds.
    ''' </summary>
    Public Class VatRetData
        Implements IVR_PrintData
        ''' <summary>
        ''' The string properties start as "" rather than Nothing, so a VatRetData that is only
        ''' partly filled still gives empty text for each field left unset.
        ''' </summary>
        Public Property CompanyName As String = "" Implements IVR_PrintData.CompanyName
        Public Property Add1 As String = "" Implements IVR_PrintData.Add1
        Public Property Add2 As String = "" Implements IVR_PrintData.Add2
        Public Property Add3 As String = "" Implements IVR_PrintData.Add3
        Public Property Add4 As String = "" Implements IVR_PrintData.Add4
        Public Property Postcode As String = "" Implements IVR_PrintData.Postcode
        Public Property VRN As String = "" Implements IVR_PrintData.VRN
        Public Property FromDate As String = "" Implements IVR_PrintData.FromDate
        Public Property ToDate As String = "" Implements IVR_PrintData.ToDate
        Public Property DueDate As String = "" Implements IVR_PrintData.DueDate
        Public Property PrintedDate As String = "" Implements IVR_PrintData.PrintedDate
        ''' <summary>
        ''' The Decimal boxes default to 0, so a box never set reads the same as one set to zero.
        ''' </summary>
        Public Property Box1_VATSalesandOP As Decimal Implements IVR_PrintData.Box1_VATSalesandOP
        Public Property Box2_VATAcqEC As Decimal Implements IVR_PrintData.Box2_VATAcqEC
        Public Property Box3_VATTotal As Decimal Implements IVR_PrintData.Box3_VATTotal
        Public Property Box4_VATRec As Decimal Implements IVR_PrintData.Box4_VATRec
        Public Property Box5_VATNet As Decimal Implements IVR_PrintData.Box5_VATNet
        Public Property Box6_NetSalesandOP As Decimal Implements IVR_PrintData.Box6_NetSalesandOP
        Public Property Box7_NetPurchase As Decimal Implements IVR_PrintData.Box7_NetPurchase
        Public Property Box8_NetSupplies As Decimal Implements IVR_PrintData.Box8_NetSupplies
        Public Property Box9_NetAcqEC As Decimal Implements IVR_PrintData.Box9_NetAcqEC
        Public Property Box_BalAmt As Decimal Implements IVR_PrintData.Box_BalAmt
        ''' <summary>
        ''' IsSubmitted starts False and SubmittedDate starts "", so a new object reads as a return
        ''' not yet submitted.
        ''' </summary>
        Public Property IsSubmitted As Boolean Implements IVR_PrintData.IsSubmitted
        Public Property SubmittedDate As String = "" Implements IVR_PrintData.SubmittedDate
    End Class

End Module
