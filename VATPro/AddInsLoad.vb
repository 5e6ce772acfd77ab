' Lets the user edit add-in settings in a modal dialog. Current values are copied in, and the
' process-function flags are read back after it closes, with column mapping reached through a
' callback.
Imports HSDVATControls
Imports ObdeVan
Module AddInsLoad


    Public Sub ShowAddSettings()
        Dim AI As New frmAddInFunct()
        AI.Con = My.Application.DataCon
        AI.XML_Path = xmlPath
        AI.PinNo = PinNo
        AI.chkPFPurchases.Checked = ProcFuncPurc
        AI.chkPFSales.Checked = ProcFuncSale
        AI.chkPFVATRets.Checked = ProcFuncVATRet
        AI.ColMap = AddressOf ShowColsMap
        AI.ShowDialog()
        ' These run after ShowDialog returns, so the flags take the box states however the dialog
        ' was closed.
        ProcFuncPurc = AI.chkPFPurchases.Checked
        ProcFuncSale = AI.chkPFSales.Checked
        ProcFuncVATRet = AI.chkPFVATRets.Checked
        AI.Dispose()

    End Sub
    Public Sub ShowColsMap()

        Dim F As New frmEditMp()
        F.ShowDialog()

    End Sub

End Module
