''' <summary>
''' Builds an employer payment schedule report from payroll rows read one at a time through an OleDb
''' reader. Each Add call files the row into a Sect keyed by its payment date: a Row parses the
''' columns, the Sect adds them to its subtotals, and the outer class adds the same columns to grand
''' totals over every row. SetOnP32 separately loads the period's tax, NI, levy, statutory recovery
''' and amount-due figures from a P32Rec, so those properties come from the last record passed and
''' not from the rows. Each level exposes a DataRow of seven display strings for one grid line.
''' </summary>
Public Class EmpPaytSchedRpt
    ''' <summary>
    ''' Kept as given to the constructor; the date properties reformat them on every read, and an
    ''' empty value yields an empty string.
    ''' </summary>
    Protected m_FromDate As String
    Protected m_ToDate As String
    Protected f_PenProv As Decimal
    Protected f_TotNonNICTermPayt As Decimal
    ''' <summary>
    ''' The fields from here to f_AmtDue are overwritten, not summed, by SetOnP32, so they hold only
    ''' the last P32Rec's figures.
    ''' </summary>
    Protected f_Tax As Decimal
    Protected f_NI As Decimal
    Protected f_StudentLn As Decimal
    Protected f_AppLevy As Decimal
    Protected f_NetCIS As Decimal
    Protected f_StatPaytRec As Decimal
    Protected f_EmpAll As Decimal
    Protected f_AmtDue As Decimal

    Public ReadOnly Property GTNet As Decimal
        Get
            Return f_GTNet
        End Get
    End Property

    Public ReadOnly Property GTTax As Decimal
        Get
            Return f_GTTax
        End Get
    End Property

    Public ReadOnly Property GTNI As Decimal
        Get
            Return f_GTNI
        End Get
    End Property

    Public ReadOnly Property GTPension As Decimal
        Get
            Return f_GTPension
        End Get
    End Property

    Public ReadOnly Property GTStudentLn As Decimal
        Get
            Return f_GTStudentLn
        End Get
    End Property

    Public ReadOnly Property FromDate_yyyyMMdd() As String
        Get
            Return GlobalProcs.FormatXD(m_FromDate)
        End Get
    End Property

    Public ReadOnly Property ToDate_yyyyMMdd() As String
        Get
            Return GlobalProcs.FormatXD(m_ToDate)
        End Get
    End Property

    ''' <summary>
    ''' Both date forms go through CDate, so a non-empty date that does not parse raises an
    ''' exception on read.
    ''' </summary>
    Public ReadOnly Property FromDate_ddMMyyyy() As String
        Get
            Return GlobalProcs.FormatD(m_FromDate)
        End Get
    End Property

    Public ReadOnly Property ToDate_ddMMyyyy() As String
        Get
            Return GlobalProcs.FormatD(m_ToDate)
        End Get
    End Property

    Public ReadOnly Property PenProv() As Decimal
        Get
            Return f_PenProv
        End Get
    End Property

    Public ReadOnly Property Tax() As Decimal
        Get
            Return f_Tax
        End Get
    End Property

    Public ReadOnly Property NI() As Decimal
        Get
            Return f_NI
        End Get
    End Property

    Public ReadOnly Property StudentLn() As Decimal
        Get
            Return f_StudentLn
        End Get
    End Property

    Public ReadOnly Property AppLevy() As Decimal
        Get
            Return f_AppLevy
        End Get
    End Property

    Public ReadOnly Property NetCIS() As Decimal
        Get
            Return f_NetCIS
        End Get
    End Property

    Public ReadOnly Property StatPaytRec() As Decimal
        Get
            Return f_StatPaytRec
        End Get
    End Property

    Public ReadOnly Property EmpAll() As Decimal
        Get
            Return f_EmpAll
        End Get
    End Property

    Public ReadOnly Property AmtDue() As Decimal
        Get
            Return f_AmtDue
        End Get
    End Property
    ''' <summary>
    ''' Keyed by payment date as yyyy-MM-dd, zero-padded with the year first, so the SortedList's
    ''' text order is chronological order.
    ''' </summary>
    Public Sects As New SortedList(Of String, Sect)
    Public Sub New(ByVal f_FromDate As String, ByVal f_ToDate As String)
        m_FromDate = f_FromDate
        m_ToDate = f_ToDate
    End Sub
    ''' <summary>
    ''' Rows may arrive in any order because grouping uses the date key. Concatenating each column
    ''' with an empty string turns a database null into an empty string, so a missing PmtDate groups
    ''' under the key "" and a missing amount adds 0.
    ''' </summary>
    Public Sub Add(DR As OleDb.OleDbDataReader)
        Dim K As String = GlobalProcs.FormatXD(CStr("") & DR("PmtDate"))
        Dim Sect As Sect
        If Sects.ContainsKey(K) Then
            Sect = Sects.Item(K)
        Else
            Sect = New Sect
            Sect.PmtDate = K
            Sects.Add(K, Sect)
        End If
        ' Sect.Add builds the Row and adds its amounts to that date's subtotals, while the lines
        ' below add the same columns to the report's grand totals.
        Dim R As Row = Sect.Add(DR)
        f_PenProv += CDecS(CStr("") & DR("TotalPension"))
        f_GTNet += CDecS(CStr("") & DR("Net"))
        f_GTTax += CDecS(CStr("") & DR("PAYETax"))
        f_GTNI += CDecS(CStr("") & DR("TotalNIC"))
        f_GTPension += CDecS(CStr("") & DR("TotalPension"))
        f_GTStudentLn += CDecS(CStr("") & DR("StudentLoan"))
        f_TotNonNICTermPayt += CDecS(CStr("") & DR("TotNonNICTermPayt"))
    End Sub
    ''' <summary>
    ''' Grand totals across every section, filled only by Add and read through the GT properties and
    ''' DataRow.
    ''' </summary>
    Protected f_GTNet As Decimal
    Protected f_GTTax As Decimal
    Protected f_GTNI As Decimal
    Protected f_GTPension As Decimal
    Protected f_GTStudentLn As Decimal

    ''' <summary>
    ''' Replaces the P32 figures rather than adding to them, so a second call keeps only the second
    ''' record's values. Statutory payments recovered is the sum of the five recovery fields plus
    ''' their five NI compensation fields.
    ''' </summary>
    Public Sub SetOnP32(ByVal R As P32Rec)
        f_Tax = CDecS(R.PAYEIncTax)
        f_NI = CDecS(R.GrossNICs)
        f_StudentLn = CDecS(R.StudLoanDeds)
        f_AppLevy = CDecS(R.ALDueThisMonth)
        f_NetCIS = CDecS(R.IncTaxSubCont)
        f_StatPaytRec = CDecS(R.SMPRec)
        f_StatPaytRec += CDecS(R.OSPPRec)
        f_StatPaytRec += CDecS(R.ASPPRec)
        f_StatPaytRec += CDecS(R.SAPRec)
        f_StatPaytRec += CDecS(R.SPBPRec)
        f_StatPaytRec += CDecS(R.SMPNIComp)
        f_StatPaytRec += CDecS(R.OSPPNIComp)
        f_StatPaytRec += CDecS(R.ASPPNIComp)
        f_StatPaytRec += CDecS(R.SAPNIComp)
        f_StatPaytRec += CDecS(R.SPBPNIComp)
        f_EmpAll = CDecS(R.EmpAllow)
        ' Amount due is held net of employment allowance, e.g. AmountDue 1,500.00 with EmpAllow
        ' 250.00 gives 1,250.00.
        f_AmtDue = CDecS(R.AmountDue) - f_EmpAll
    End Sub

    ''' <summary>
    ''' Grand total line: a label, an empty date column, then net, tax, NI, pension and student
    ''' loan, each with thousands separators and two decimals.
    ''' </summary>
    Public ReadOnly Property DataRow As String()
        Get
            Return {"Total", "", GlobalProcs.FormatC(f_GTNet),
                    GlobalProcs.FormatC(f_GTTax),
                    GlobalProcs.FormatC(f_GTNI),
                    GlobalProcs.FormatC(f_GTPension),
                    GlobalProcs.FormatC(f_GTStudentLn)}
        End Get
    End Property
    Public Class Row

        Protected f_Employee As String
        Protected f_PmtDate As String
        Protected f_NetAmt As Decimal
        Protected f_Tax As Decimal
        Protected f_NI As Decimal
        Protected f_Pension As Decimal
        Protected f_StudentLn As Decimal


        ''' <summary>
        ''' Same comma-stripping Val conversion as GlobalProcs.CDecS, so "1,234.50" becomes 1234.5
        ''' and text that does not start with a number becomes 0.
        ''' </summary>
        Private Function CDecS(ByVal S As String) As Decimal
            Return Val(Replace(S, ",", ""))
        End Function
        Public ReadOnly Property Employee() As String
            Get
                Return f_Employee
            End Get
        End Property
        Public ReadOnly Property PmtDate() As String
            Get
                Return f_PmtDate
            End Get
        End Property
        Public ReadOnly Property NetAmt() As Decimal
            Get
                Return f_NetAmt
            End Get
        End Property
        Public ReadOnly Property Tax() As Decimal
            Get
                Return f_Tax
            End Get
        End Property
        Public ReadOnly Property NI() As Decimal
            Get
                Return f_NI
            End Get
        End Property
        Public ReadOnly Property Pension() As Decimal
            Get
                Return f_Pension
            End Get
        End Property
        Public ReadOnly Property StudentLn() As Decimal
            Get
                Return f_StudentLn
            End Get
        End Property

        Public Sub New(ByVal DR As OleDb.OleDbDataReader)
            f_Employee = CStr("") & DR("Name")
            ' Stored as yyyy-MM-dd to match the section key; DataRow converts it back to
            ' dd/MM/yyyy for display.
            f_PmtDate = GlobalProcs.FormatXD(CStr("") & DR("PmtDate"))
            f_NetAmt = CDecS(CStr("") & DR("Net"))
            f_Tax = CDecS(CStr("") & DR("PAYETax"))
            f_NI = CDecS(CStr("") & DR("TotalNIC"))
            f_Pension = CDecS(CStr("") & DR("TotalPension"))
            f_StudentLn = CDecS(CStr("") & DR("StudentLoan"))
        End Sub
        ''' <summary>
        ''' Column order matches the Sect and report total rows, so all three fit one grid.
        ''' </summary>
        Public ReadOnly Property DataRow As String()
            Get
                Return {f_Employee,
                        GlobalProcs.FormatD(f_PmtDate),
                        GlobalProcs.FormatC(f_NetAmt),
                        GlobalProcs.FormatC(f_Tax),
                        GlobalProcs.FormatC(f_NI),
                        GlobalProcs.FormatC(f_Pension),
                        GlobalProcs.FormatC(f_StudentLn)}
            End Get
        End Property

    End Class
    ''' <summary>
    ''' Groups every Row sharing one payment date and keeps running subtotals as rows are added.
    ''' </summary>
    Public Class Sect
        Public PmtDate As String
        Protected f_Net As Decimal
        Protected f_Tax As Decimal
        Protected f_NI As Decimal
        Protected f_Pension As Decimal
        Protected f_StudentLn As Decimal
        Public ReadOnly Property Net() As Decimal
            Get
                Return f_Net
            End Get
        End Property
        Public ReadOnly Property Tax() As Decimal
            Get
                Return f_Tax
            End Get
        End Property
        Public ReadOnly Property NI() As Decimal
            Get
                Return f_NI
            End Get
        End Property
        Public ReadOnly Property Pension() As Decimal
            Get
                Return f_Pension
            End Get
        End Property
        Public ReadOnly Property StudentLn() As Decimal
            Get
                Return f_StudentLn
            End Get
        End Property
        Public Rows As New List(Of Row)
        ''' <summary>
        ''' Rows and the subtotals stay consistent only while rows enter through this method and
        ''' Rows is not changed directly. The new Row goes back to the caller.
        ''' </summary>
        Public Function Add(DR As OleDb.OleDbDataReader)
            Dim Row As New Row(DR)
            Rows.Add(Row)
            f_Net += Row.NetAmt
            f_Tax += Row.Tax
            f_NI += Row.NI
            f_Pension += Row.Pension
            f_StudentLn += Row.StudentLn
            Return Row
        End Function
        Public ReadOnly Property DataRow As String()
            Get
                Return {"Totals", "", GlobalProcs.FormatC(f_Net),
                        GlobalProcs.FormatC(f_Tax),
                        GlobalProcs.FormatC(f_NI),
                        GlobalProcs.FormatC(f_Pension),
                        GlobalProcs.FormatC(f_StudentLn)}
            End Get
        End Property
    End Class
End Class
