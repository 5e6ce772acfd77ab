''' <summary>
''' Shared helpers for running a database upgrade, sizing ListView columns, and formatting dates as
''' dd/MM/yyyy and amounts in pounds. The String overloads parse first and return the input
''' unchanged when parsing fails.
''' </summary>
Module MiscFunctions
    Public Function UpgradeDB(ByVal FullDB As Boolean) As Boolean
        UpgradeDB = False

        Dim rt As New DalnoRio.Converter(AppDataPath, TestMode, "DATA_PASSWORD_PLACEHOLDER")

        If Not (FullDB) Then
            If rt.BeginDBOnly Then UpgradeDB = True
        Else
            If rt.Begin Then UpgradeDB = True
        End If

    End Function

    Public Sub ScaleListViewColumns(lv As ListView, factor As SizeF)
        For Each c As ColumnHeader In lv.Columns
            c.Width = CInt(c.Width * factor.Width)
        Next
    End Sub

    Public Sub SetColWidth(ByVal lv As ListView, ByVal c As Integer)
        ' c is one-based, so c = 1 resizes Columns(0); the header-size pass runs last, so it sets
        ' the final width.
        lv.Columns(c - 1).AutoResize(ColumnHeaderAutoResizeStyle.ColumnContent)
        lv.Columns(c - 1).AutoResize(ColumnHeaderAutoResizeStyle.HeaderSize)
    End Sub

    Public Function FDate(ByVal V As String) As String
        Dim dRes As Date

        FDate = V
        If Date.TryParse(FDate, dRes) Then FDate = FDate(dRes)
    End Function

    Public Function FDate(ByVal V As Date) As String
        FDate = Format$(V, "dd/MM/yyyy")
    End Function

    Public Function FCurr(ByVal V As String) As String
        Dim dRes As Decimal
        FCurr = V
        ' Text that does not parse as Decimal is returned unchanged; "1234.5" becomes "£1,234.50"
        ' through the Decimal overload.
        If Decimal.TryParse(FCurr, dRes) Then FCurr = FCurr(dRes)
    End Function

    Public Function FCurr(ByVal V As Decimal) As String
        FCurr = Format$(V, "£#,##0.00")
    End Function

End Module
