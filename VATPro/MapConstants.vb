''' <summary>
''' Shared string constants naming each section, so callers within the assembly use one fixed
''' spelling per section.
''' </summary>
Friend Module MapConstants
    Public Const ECSales_SectionName As String = "ECSales"
    Public Const VATRet_SectionName As String = "VATRet"
    Public Const Sales_SectionName As String = "Sales"
    Public Const Purchases_SectionName As String = "Purchases"
    Public Const RegSndrs_SecitonName As String = "QuickStart"
    Public Const VATReg_SecitonName As String = "VATRegs"
End Module
