' Reads pending VAT return rows from the VPConnector table of a Jet database and writes each row's
' progress and submission results back to it. Each public method opens its own connection through
' GetConnection, runs one query or a loop of parameterised statements, and closes the connection
' on both success and failure, mostly wrapping errors with the original as inner exception. Reads
' use GetRdr and the Get*Value helpers, which turn column values into strings; writes use
' ExecuteCmd, which turns Param objects into OleDb parameters. The Progress Flag column carries
' each row's state between calls.
Imports LandaVio

''' <summary>
''' Holds the SQL text and the helper routines for the table but keeps no connection or other state
''' between calls, so each public method stands on its own.
''' </summary>
Friend Class cDatabaseAccess

    ''' <summary>
    ''' Describes one command parameter before ExecuteCmd turns it into an OleDbParameter: a name, a
    ''' string or boolean value, an OleDb type and a null marker. ExecuteCmd checks IsNull first,
    ''' then IsBool, then the type, so IsNull wins over any value that is set.
    ''' </summary>
    Public Class Param
        Protected m_Name As String = ""
        Public Property Name() As String
            Get
                Return m_Name
            End Get
            Set(ByVal value As String)
                m_Name = value
            End Set
        End Property
        Protected m_Value As String = ""
        Public Property Value() As String
            Get
                Return m_Value
            End Get
            Set(ByVal value As String)
                m_Value = value
            End Set
        End Property
        ''' <summary>
        ''' When True, ExecuteCmd sends BooleanValue and ignores Value.
        ''' </summary>
        Protected m_IsBool As Boolean = False
        Public Property IsBool() As Boolean
            Get
                Return m_IsBool
            End Get
            Set(ByVal value As Boolean)
                m_IsBool = value
            End Set
        End Property
        Protected m_BooleanValue As Boolean
        Public Property BooleanValue() As Boolean
            Get
                Return m_BooleanValue
            End Get
            Set(ByVal value As Boolean)
                m_BooleanValue = value
            End Set
        End Property
        ''' <summary>
        ''' When True, ExecuteCmd sends DBNull whatever Value or BooleanValue hold. The field starts
        ''' False, but the parameterless and name-only constructors set it True.
        ''' </summary>
        Protected m_IsNull As Boolean = False
        Public Property IsNull() As Boolean
            Get
                Return m_IsNull
            End Get
            Set(ByVal value As Boolean)
                m_IsNull = value
            End Set
        End Property
        Protected m_Type As OleDb.OleDbType
        Public Property Type() As OleDb.OleDbType
            Get
                Return m_Type
            End Get
            Set(ByVal value As OleDb.OleDbType)
                m_Type = value
            End Set
        End Property
        ''' <summary>
        ''' Starts as an unnamed null text parameter; until IsNull is cleared, ExecuteCmd sends
        ''' DBNull.
        ''' </summary>
        Public Sub New()
            m_Name = ""
            m_IsBool = False
            m_Value = ""
            m_IsNull = True
            m_Type = OleDb.OleDbType.VarWChar
        End Sub
        ''' <summary>
        ''' Same null text parameter as the parameterless form, but named.
        ''' </summary>
        Public Sub New(ByVal fName As String)
            m_Name = fName
            m_IsBool = False
            m_Value = ""
            m_IsNull = True
            m_Type = OleDb.OleDbType.VarWChar
        End Sub
        Public Sub New(ByVal fName As String, ByVal fValue As String, ByVal fType As OleDb.OleDbType)
            m_Name = fName
            m_Value = fValue
            m_IsBool = False
            m_Type = fType
            m_IsNull = (fValue = "")
        End Sub
        ''' <summary>
        ''' Stores the decimal as text through CStr, typed Currency and never null; ExecuteCmd
        ''' passes that text as the parameter value.
        ''' </summary>
        Public Sub New(ByVal fName As String, ByVal fValue As Decimal)
            m_Name = fName
            m_Value = CStr(fValue)
            m_IsBool = False
            m_Type = OleDb.OleDbType.Currency
            m_IsNull = False
        End Sub
        ''' <summary>
        ''' Boolean parameters built this way are never null; ExecuteCmd sends BooleanValue.
        ''' </summary>
        Public Sub New(ByVal fName As String, ByVal fValue As Boolean)
            m_Name = fName
            m_IsBool = True
            m_BooleanValue = fValue
            m_Type = OleDb.OleDbType.Boolean
            m_IsNull = False
        End Sub
        ''' <summary>
        ''' Lets the caller mark the value null explicitly instead of inferring it from an empty
        ''' string.
        ''' </summary>
        Public Sub New(ByVal fName As String, ByVal fValue As String, ByVal fType As OleDb.OleDbType, ByVal fIsNull As Boolean)
            m_Name = fName
            m_Value = fValue
            m_IsBool = False
            m_Type = fType
            m_IsNull = fIsNull
        End Sub
        ''' <summary>
        ''' Boolean form with an explicit null marker; SaveResData uses it to send DBNull when an
        ''' indicator string is empty.
        ''' </summary>
        Public Sub New(ByVal fName As String, ByVal fValue As Boolean, ByVal fIsNull As Boolean)
            m_Name = fName
            m_IsBool = True
            m_BooleanValue = fValue
            m_Type = OleDb.OleDbType.Boolean
            m_IsNull = fIsNull
        End Sub
    End Class
    ''' <summary>
    ''' Checks the database file each time it is read, so a file removed after start-up shows up on
    ''' the next call as this exception rather than as an open failure. The path is read from
    ''' Properties.DBLocation on every call, and the quotes around it keep a path with spaces or
    ''' semicolons intact inside the connection string.
    ''' </summary>
    Protected ReadOnly Property ConnectionString() As String
        Get
            Dim fName As String
            fName = Properties.DBLocation
            If Not My.Computer.FileSystem.FileExists(fName) Then
                Throw New Exception("Database file does not exist")
            Else
                Return "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=""" & fName & """"
            End If
        End Get
    End Property
    ''' <summary>
    ''' Names every column the other queries read or write, so running it fails when any column is
    ''' missing or misnamed; ValidTable relies on that. TOP 1 keeps the check to a single row.
    ''' </summary>
    Protected ReadOnly Property ValidTableQuery() As String
        Get
            Return "SELECT TOP 1 VPConnector.ID, " &
                "VPConnector.[Return Month], " & "VPConnector.[Return Year], " & "VPConnector.[Period Start Date], " & "VPConnector.[Period End Date], " & "VPConnector.[Vat Reg No], " & "VPConnector.[VAT due on sales], " &
                "VPConnector.[VAT due on acquisitions], " & "VPConnector.[Total VAT], " & "VPConnector.[VAT reclaimed on purchases], " & "VPConnector.[Net VAT], " & "VPConnector.[Total value of sales], " & "VPConnector.[Total value of purchases], " &
                "VPConnector.[Total value of supplies], " & "VPConnector.[Total value of acquisitions], " & "VPConnector.[AAS Balancing Payment], " & "VPConnector.[Final Return], " & "VPConnector.[Payment Due Date], " & "VPConnector.[VAT Declaration Reference], " &
                "VPConnector.[Receipt Timestamp], " & "VPConnector.[Payment Notification Narrative], " & "VPConnector.[Net VAT Due], " & "VPConnector.[Nil Payment Indicator], " & "VPConnector.[Repayment Indicator], " & "VPConnector.[Direct Debit Collection Date], " &
                "VPConnector.[Direct Debit Instruction Status], " & "VPConnector.[AAS Balancing Payment Due], " & "VPConnector.[Information Notification Narrative], " & "VPConnector.[Submission Reference], " & "VPConnector.[Receipt XML Filename], " &
                "VPConnector.[Progress Flag], " & "VPConnector.[Submission Complete], " & "VPConnector.CorrelationID " &
            "FROM VPConnector;"
        End Get
    End Property
    ''' <summary>
    ''' Returns one row per record and is used only for counting.
    ''' </summary>
    Protected ReadOnly Property GetNoRowsDataQuery() As String
        Get
            Return "SELECT ID FROM VPConnector"
        End Get
    End Property
    ''' <summary>
    ''' Selects the rows still to be processed: Submission Complete Null or 0, and Progress Flag
    ''' Null, 0, 11 or 12. Rows at other flags, such as 2, 4 or 13, are left out. ORDER BY ID keeps
    ''' the array GetVATRetData builds in ID order.
    ''' </summary>
    Protected ReadOnly Property GetDataQuery() As String
        Get
            Return "SELECT ID, " &
                      "[Return Month], " & "[Return Year], " & "[Return Year], " & "[Period Start Date], " & "[Period End Date], " & "[Vat Reg No], " & "[VAT due on sales], " & "[VAT due on acquisitions], " & "[Total VAT], " &
                      "[VAT reclaimed on purchases], " & "[Net VAT], " & "[Total value of sales], " & "[Total value of purchases], " & "[Total value of supplies], " & "[Total value of acquisitions], " &
                      "[AAS Balancing Payment], " & "[Final Return], " & "[CorrelationID], " & "[Progress Flag] " &
                      "FROM VPConnector WHERE ((([Submission Complete]) Is Null Or ([Submission Complete])=0) AND (([Progress Flag]) Is Null Or ([Progress Flag])=0 Or ([Progress Flag])=11 Or ([Progress Flag])=12)) ORDER BY ID;"

            End Get
    End Property
    ''' <summary>
    ''' For one row, nulls every result column, the progress flag and the correlation ID and sets
    ''' Submission Complete to 0. That state would match GetDataQuery, but ClearFields then moves
    ''' the row to flag 1.
    ''' </summary>
    Protected ReadOnly Property ClearFieldsQuery() As String
        Get
            Return "UPDATE VPConnector" &
                   " SET [Payment Due Date] = Null, [VAT Declaration Reference] = Null, [Receipt Timestamp] = Null, [Payment Notification Narrative] = Null, [Net VAT Due] = Null, [Nil Payment Indicator] = Null, [Repayment Indicator] = Null, [Direct Debit Collection Date] = Null, " &
                   "[Direct Debit Instruction Status] = Null, [AAS Balancing Payment Due] = Null, [Information Notification Narrative] = Null, [Submission Reference] = Null, [Receipt XML Filename] = Null, [Progress Flag] = Null, [Submission Complete] = 0, " &
                   " [CorrelationID]=Null " &
                   "WHERE (((ID)=[@RecID]));"
        End Get
    End Property
    ''' <summary>
    ''' Writes the result columns for one row with a caller-supplied flag; fourteen values plus the
    ''' row ID are bound in the order their placeholders appear here.
    ''' </summary>
    Protected ReadOnly Property UpdateFieldsQuery() As String
        Get
            Return "UPDATE VPConnector" &
                   " SET [Payment Due Date] = [@PaytDueDate], [VAT Declaration Reference] = [@DecRef], [Receipt Timestamp] = [@RecTimeStamp], [Payment Notification Narrative] = [@PaytNot], [Net VAT Due] = [@NetVAT], [Nil Payment Indicator] = [@NilInd], [Repayment Indicator] = [@RepayInd], [Direct Debit Collection Date] = [@DDColDate], " &
                   "[Direct Debit Instruction Status] = [@DDInsStat], [AAS Balancing Payment Due] = [@AASBalPayt], [Information Notification Narrative] = [@InfNot], [Receipt XML Filename] = [@RecFile], [Progress Flag] = [@Prog], [Submission Complete] = [@Comp] " &
                   "WHERE (((ID)=[@RecID]));"
        End Get
    End Property
    ''' <summary>
    ''' OleDb binds parameters by position, not by name, so only the order matters: the flag value
    ''' first, the row ID second. The placeholder names are not matched against the Param names.
    ''' </summary>
    Protected ReadOnly Property UpdateProgFieldsQuery() As String
        Get
            Return "UPDATE VPConnector" &
                   " SET [Progress Flag] = [@Prog] " &
                   "WHERE (((ID)=[RecID]));"
        End Get
    End Property
    ''' <summary>
    ''' Sets the flag and the information narrative together; values go flag, narrative, then ID.
    ''' </summary>
    Protected ReadOnly Property UpdateInvalidFieldsQuery() As String
        Get
            Return "UPDATE VPConnector" &
                   " SET [Progress Flag] = [@Prog], [Information Notification Narrative] = [@InfNot] " &
                   "WHERE (((ID)=[RecID]));"
        End Get
    End Property
    ''' <summary>
    ''' Stores the full result of a successful submission and fixes the flag at 4 in the SQL itself;
    ''' sixteen values must follow the placeholder order here, ending with the row ID.
    ''' </summary>
    Protected ReadOnly Property UpdateSubSucFieldQuery() As String
        Get
            Return "UPDATE VPConnector" &
                   " SET [Progress Flag] = 4, [Payment Due Date] = [@PaytDueDate], [VAT Declaration Reference] = [@DecRef], [Receipt Timestamp] = [@RecTimeStamp], [Payment Notification Narrative] = [@PaytNot], [Net VAT Due] = [@NetVAT], [Nil Payment Indicator] = [@NilInd], [Repayment Indicator] = [@RepayInd], [Direct Debit Collection Date] = [@DDColDate], " &
                   "[Direct Debit Instruction Status] = [@DDInsStat], [AAS Balancing Payment Due] = [@AASBalPayt], [Information Notification Narrative] = [@InfNot], [Submission Reference] = [@SubRef], [Receipt XML Filename] = [@RecFile], [Submission Complete] = [@Comp], [CorrelationID]=[@CorrID] " &
                   "WHERE (((ID)=[@RecID]));"
        End Get
    End Property
    ''' <summary>
    ''' Fixes the flag at 12 and records the correlation ID; GetDataQuery still selects flag 12
    ''' rows, and GetVATRetData carries this ID back into the loaded row.
    ''' </summary>
    Protected ReadOnly Property UpdateSubARFieldQuery() As String
        Get
            Return "UPDATE VPConnector" &
                   " SET [Progress Flag] = 12, [CorrelationID]=[@CorrID] " &
                   "WHERE (((ID)=[RecID]));"
        End Get
    End Property
    ''' <summary>
    ''' Fixes the flag at 11, which GetDataQuery still selects; only the row ID is bound.
    ''' </summary>
    Protected ReadOnly Property UpdateSubASFieldQuery() As String
        Get
            Return "UPDATE VPConnector" &
                   " SET [Progress Flag] = 11 " &
                   "WHERE (((ID)=[RecID]));"
        End Get
    End Property
    ''' <summary>
    ''' Flag 14 with correlation ID and narrative, bound in that order before the ID; GetDataQuery
    ''' does not select flag 14.
    ''' </summary>
    Protected ReadOnly Property UpdateSubErrFieldQuery() As String
        Get
            Return "UPDATE VPConnector" &
                   " SET [Progress Flag] = 14, [CorrelationID]=[@CorrID], [Information Notification Narrative] = [@InfNot] " &
                   "WHERE (((ID)=[RecID]));"
        End Get
    End Property
    ''' <summary>
    ''' Same as the error update but with flag 13, the value SetProgNoSender also writes.
    ''' </summary>
    Protected ReadOnly Property UpdateSubErrAuthFieldQuery() As String
        Get
            Return "UPDATE VPConnector" &
                   " SET [Progress Flag] = 13, [CorrelationID]=[@CorrID], [Information Notification Narrative] = [@InfNot] " &
                   "WHERE (((ID)=[RecID]));"
        End Get
    End Property
    ''' <summary>
    ''' Returns an open connection, or throws when it cannot be opened. The caller owns the connection and must close it.
    ''' </summary>
    Protected Function GetConnection() As OleDb.OleDbConnection
        Dim fConStr As String
        Dim Con As OleDb.OleDbConnection = Nothing

        ' ConnectionString is read outside the Try, so a missing database file raises its
        ' exception to the caller. A failure inside Open is raised to the caller as well.
        fConStr = ConnectionString

        Try
            Con = New OleDb.OleDbConnection(fConStr)
            Con.Open()
        Catch ex As Exception
            Con = Nothing
            Throw New Exception("Unable to open the database", ex)
        End Try
        Return Con
    End Function

    ''' <summary>
    ''' Runs the query on the caller's connection and leaves both the reader and the connection
    ''' open; each caller in this class closes the reader before closing the connection.
    ''' </summary>
    Protected Function GetRdr(ByVal Con As OleDb.OleDbConnection, ByVal SQL As String) As OleDb.OleDbDataReader
        Dim fComm As New OleDb.OleDbCommand(SQL, Con)
        Dim fRdr As OleDb.OleDbDataReader

        fRdr = fComm.ExecuteReader()
        Return fRdr
    End Function
    ''' <summary>
    ''' Runs a statement with no parameters and no transaction.
    ''' </summary>
    Protected Sub ExecuteCmd(ByVal Con As OleDb.OleDbConnection, ByVal SQL As String)
        Dim fComm As New OleDb.OleDbCommand(SQL, Con)
        fComm.ExecuteNonQuery()
    End Sub

    ''' <summary>
    ''' Same, but enlisted in the caller's transaction; OleDb requires a command on a connection
    ''' with a pending transaction to carry that transaction.
    ''' </summary>
    Protected Sub ExecuteCmd(ByVal Con As OleDb.OleDbConnection, ByVal Trans As OleDb.OleDbTransaction, ByVal SQL As String)
        Dim fComm As New OleDb.OleDbCommand(SQL, Con, Trans)

        fComm.ExecuteNonQuery()
    End Sub

    ''' <summary>
    ''' Builds one OleDbParameter per Param, in array order, and runs the statement inside the
    ''' caller's transaction. Because OleDb binds by position, P must list values in the order their
    ''' placeholders appear in SQL. Unlike the overload without a transaction, this one sets no
    ''' Size.
    ''' </summary>
    Protected Sub ExecuteCmd(ByVal Con As OleDb.OleDbConnection, ByVal Trans As OleDb.OleDbTransaction, ByVal SQL As String, ByVal P() As Param)
        Dim fComm As OleDb.OleDbCommand
        Dim fParam As OleDb.OleDbParameter
        Dim I As Integer
        Dim UB As Integer

        Try

            fComm = New OleDb.OleDbCommand(SQL, Con, Trans)
            ' A Nothing array sends the statement with no parameters.
            If Not P Is Nothing Then
                UB = UBound(P)
                For I = 0 To UB
                    fParam = fComm.CreateParameter()
                    fParam.ParameterName = P(I).Name
                    fParam.OleDbType = P(I).Type
                    ' Null is checked before boolean and date, so New Param("@Comp", True, True)
                    ' sends DBNull even though BooleanValue is True.
                    If P(I).IsNull Then
                        fParam.Value = System.DBNull.Value
                    ElseIf P(I).IsBool Then
                        fParam.Value = P(I).BooleanValue
                    Else
                        If P(I).Type = OleDb.OleDbType.Date Then
                            ' Date-typed text that IsDate cannot parse, such as "n/a", becomes
                            ' DBNull instead of raising; parsable text is converted with CDate
                            ' under the current culture.
                            If Not IsDate(P(I).Value) Then
                                fParam.Value = System.DBNull.Value
                            Else
                                fParam.Value = CDate(P(I).Value)
                            End If
                        Else
                            ' Other types go in as the raw string with the declared OleDbType.
                            fParam.Value = P(I).Value
                        End If
                    End If
                    fComm.Parameters.Add(fParam)
                Next
            End If
            ' Errors from building or running the command reach the caller as the same exception.
            fComm.ExecuteNonQuery()

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Same value conversion as the transaction overload and used by every public write method
    ''' here. With no transaction each statement commits on its own, so a failure partway through a
    ''' caller's loop leaves earlier rows already changed.
    ''' </summary>
    Protected Sub ExecuteCmd(ByVal Con As OleDb.OleDbConnection, ByVal SQL As String, ByVal P() As Param)
        Dim fComm As OleDb.OleDbCommand
        Dim fParam As OleDb.OleDbParameter
        Dim I As Integer
        Dim UB As Integer

        Try

            fComm = New OleDb.OleDbCommand(SQL, Con)
            If Not P Is Nothing Then
                UB = UBound(P)
                For I = 0 To UB

                    fParam = fComm.CreateParameter()

                    fParam.ParameterName = P(I).Name
                    fParam.OleDbType = P(I).Type
                    If P(I).IsNull Then
                        fParam.Value = System.DBNull.Value
                    ElseIf P(I).IsBool Then
                        fParam.Value = P(I).BooleanValue
                    Else
                        If P(I).Type = OleDb.OleDbType.Date Then
                            If Not IsDate(P(I).Value) Then
                                fParam.Value = System.DBNull.Value
                            Else
                                fParam.Value = CDate(P(I).Value)
                            End If
                        Else
                            fParam.Value = P(I).Value
                            ' Size is the text length, for example 2 for the row ID "57"; for
                            ' fixed-length types such as Integer the provider ignores Size, so it
                            ' only bounds text values.
                            fParam.Size = Len(P(I).Value)
                        End If
                    End If
                    fComm.Parameters.Add(fParam)

                Next
            End If
            fComm.ExecuteNonQuery()

        Catch ex As Exception
            Throw ex
        End Try
    End Sub
    Protected Function GetSValue(ByVal Rdr As OleDb.OleDbDataReader, ByVal Name As String) As String
        ' Concatenating with an empty string turns a DBNull column into "" and any other value
        ' into its string form, so the result is never Nothing.
        Return "" & Rdr(Name)
    End Function
    ''' <summary>
    ''' Null columns come back as ""; otherwise the value is read as a 64-bit integer, which needs
    ''' the column to hold that type since GetInt64 does no conversion, and written as plain digits.
    ''' </summary>
    Protected Function GetNValue(ByVal Rdr As OleDb.OleDbDataReader, ByVal Name As String) As String
        Dim Ix As Integer
        Dim fValue As String = ""

        Ix = Rdr.GetOrdinal(Name)
        If Not Rdr.IsDBNull(Ix) Then
            fValue = CStr(Rdr.GetInt64(Ix))
        End If
        Return fValue
    End Function
    Protected Function GetBValue(ByVal Rdr As OleDb.OleDbDataReader, ByVal Name As String) As String
        Dim Ix As Integer
        Dim fValue As String = ""

        Ix = Rdr.GetOrdinal(Name)
        If Not Rdr.IsDBNull(Ix) Then
            ' Returns "yes" or "no", or "" for a null column.
            fValue = CStr(IIf(Rdr.GetBoolean(Ix), "yes", "no"))
        End If
        Return fValue
    End Function
    Protected Function GetDValue(ByVal Rdr As OleDb.OleDbDataReader, ByVal Name As String) As String
        Dim Ix As Integer
        Dim fValue As String = ""

        Ix = Rdr.GetOrdinal(Name)
        If Not Rdr.IsDBNull(Ix) Then
            ' Keeps only the date part, year first with two-digit month and day; the time is
            ' dropped and null gives "".
            fValue = Format(Rdr.GetDateTime(Ix), "yyyy-MM-dd")
        End If
        Return fValue
    End Function
    Protected Function GetTValue(ByVal Rdr As OleDb.OleDbDataReader, ByVal Name As String) As String
        Dim Ix As Integer
        Dim fValue As String = ""

        Ix = Rdr.GetOrdinal(Name)
        If Not Rdr.IsDBNull(Ix) Then
            ' Keeps only the time on a 24-hour clock; the date is dropped and null gives "".
            fValue = Format(Rdr.GetDateTime(Ix), "HH:mm:ss")
        End If
        Return fValue
    End Function
    Protected Function GetTSValue(ByVal Rdr As OleDb.OleDbDataReader, ByVal Name As String) As String
        Dim Ix As Integer
        Dim fValue As String = ""

        Ix = Rdr.GetOrdinal(Name)
        If Not Rdr.IsDBNull(Ix) Then
            ' Date and time together, separated by one space, 19 characters long; null gives "".
            fValue = Format(Rdr.GetDateTime(Ix), "yyyy-MM-dd HH:mm:ss")
        End If
        Return fValue
    End Function
    Protected Function GetCValue(ByVal Rdr As OleDb.OleDbDataReader, ByVal Name As String) As String
        Dim Ix As Integer
        Dim fValue As String = ""

        Ix = Rdr.GetOrdinal(Name)
        If Not Rdr.IsDBNull(Ix) Then
            ' Two decimals after rounding, for example 12.5 gives "12.50" and 3.456 gives "3.46";
            ' no thousands separator is added, so 1234.5 gives "1234.50", and the decimal mark
            ' follows the current culture.
            fValue = Format(Rdr.GetDecimal(Ix), "0.00")
        End If
        Return fValue
    End Function
    ''' <summary>
    ''' Returns True when the structure query runs, and throws when it fails. If no connection can
    ''' be opened, GetConnection throws.
    ''' </summary>
    Public Function ValidTable() As Boolean
        Dim Con As OleDb.OleDbConnection
        Dim Rdr As OleDb.OleDbDataReader = Nothing
        Dim fOK As Boolean = True

        ' Every failure below throws, so any value this method returns is True.
        ValidTable = True
        Con = GetConnection()
        If Not Con Is Nothing Then
            Try
                ' The provider rejects the query at ExecuteReader when a listed column is missing,
                ' which lands in the Catch and becomes the structure error.
                Rdr = GetRdr(Con, ValidTableQuery)
                ' The row itself is not looked at, so an empty table with the right columns still
                ' passes.
                If Rdr.Read Then
                End If
                Rdr.Close()
                Rdr = Nothing
                Con.Close()
                Con = Nothing
            Catch ex As Exception
                ' The reader is Nothing when ExecuteReader itself failed, so it is closed only
                ' when set; the connection is open here because GetConnection either returned an
                ' open one or threw.
                If Not Rdr Is Nothing Then
                    Rdr.Close()
                    Rdr = Nothing
                End If
                Con.Close()
                Con = Nothing
                fOK = False
                Throw New Exception("Invalid database structure", ex)
            End Try
            Return fOK
        Else

        End If

    End Function
    ''' <summary>
    ''' Counts every row in VPConnector, not just the pending rows GetDataQuery returns. Throws
    ''' when no connection can be opened.
    ''' </summary>
    Public Function GetNoRecs() As Long
        Dim Con As OleDb.OleDbConnection
        Dim Rdr As OleDb.OleDbDataReader = Nothing
        Dim NoRecs As Long = 0

        Con = GetConnection()
        If Not Con Is Nothing Then
            Try
                ' Counts by stepping through every ID row, so a table holding IDs 1, 4 and 9 gives
                ' 3.
                Rdr = GetRdr(Con, GetNoRowsDataQuery)
                Do While Rdr.Read()
                    NoRecs += 1
                Loop

                Rdr.Close()
                Rdr = Nothing
                Con.Close()
                Con = Nothing
            Catch ex As Exception
                If Not Rdr Is Nothing Then
                    Rdr.Close()
                    Rdr = Nothing
                End If
                Con.Close()
                Con = Nothing
                NoRecs = 0
                Throw New Exception("An error occurred while trying to access data", ex)
            End Try

            Return NoRecs
        Else

        End If

    End Function
    ''' <summary>
    ''' Turns each pending row into a VATRow, deriving a return due date and formatting amounts and
    ''' dates as strings. Returns Nothing, not an empty array, when no row matches GetDataQuery, so
    ''' callers must test for Nothing before UBound.
    ''' </summary>
    Public Function GetVATRetData() As cVATImport.VATRow()
        Dim Con As OleDb.OleDbConnection
        Dim Rdr As OleDb.OleDbDataReader = Nothing

        ' Stays Nothing until the first row is read.
        Dim VATRow() As cVATImport.VATRow = Nothing
        Dim fCount As Integer
        Dim PeriodEndMonthStr As String, PeriodEndYearStr As String

        Con = GetConnection()
        If Not Con Is Nothing Then
            Try
                Rdr = GetRdr(Con, GetDataQuery)
                fCount = 0

                Do While Rdr.Read()
                    ' Grows the array by one per row and keeps earlier entries, so it holds
                    ' exactly the rows read.
                    ReDim Preserve VATRow(fCount)
                    VATRow(fCount).DatabaseID = GetSValue(Rdr, "ID")
                    ' Rows loaded here carry -1 in both of these IDs and start with no correlation
                    ' ID.
                    VATRow(fCount).SpreadSheetRowID = -1
                    VATRow(fCount).XMLFileID = -1
                    VATRow(fCount).CorrID = ""
                    ' The flag is kept as text, and a null column gives "".
                    VATRow(fCount).InitFlag = GetSValue(Rdr, "Progress Flag")
                    ' Only a row already at flag 12 keeps its stored correlation ID; Val of "" or
                    ' of any other flag leaves CorrID empty. ClearFields and SetProgValid skip
                    ' flag 12 rows, so this ID survives those calls.
                    If Val(VATRow(fCount).InitFlag) = 12 Then VATRow(fCount).CorrID = GetSValue(Rdr, "CorrelationID")

                    PeriodEndMonthStr = GetSValue(Rdr, "Return Month")
                    PeriodEndYearStr = GetSValue(Rdr, "Return Year")

                    VATRow(fCount).ReturnDueDate = ""
                    ' Both parts must be present, otherwise ReturnDueDate stays "".
                    If PeriodEndMonthStr <> "" AndAlso PeriodEndYearStr <> "" Then
                        ' Builds the first day of the return month; a month outside 1 to 12 makes
                        ' the Date constructor throw, which aborts the whole load through the
                        ' Catch.
                        Dim fDate As Date = New Date(CInt(cLongS(PeriodEndYearStr)), CInt(cLongS(PeriodEndMonthStr)), 1)
                        ' One month forward and one day back gives the month's last day: month 2
                        ' of a leap year gives the 29th, and month 12 rolls into January of the
                        ' next year and back to the 31st.
                        fDate = fDate.AddMonths(1).AddDays(-1)
                        VATRow(fCount).ReturnDueDate = Format(fDate, "yyyy-MM-dd")
                    End If
                    VATRow(fCount).PeriodStart = GetDValue(Rdr, "Period Start Date")
                    VATRow(fCount).PeriodEnd = GetDValue(Rdr, "Period End Date")
                    VATRow(fCount).VRN = GetSValue(Rdr, "Vat Reg No")
                    ' These names differ in letter case from the query's columns; GetOrdinal falls
                    ' back to a case-insensitive match, so they still resolve.
                    VATRow(fCount).VATDueOnOutputs = GetCValue(Rdr, "VAT Due On Sales")
                    VATRow(fCount).VATDueOnECAcquisitions = GetCValue(Rdr, "VAT Due On Acquisitions")
                    VATRow(fCount).TotalVAT = GetCValue(Rdr, "Total VAT")
                    VATRow(fCount).VATReclaimedOnInputs = GetCValue(Rdr, "VAT Reclaimed On Purchases")
                    VATRow(fCount).NetVAT = GetCValue(Rdr, "Net VAT")
                    VATRow(fCount).NetSalesAndOutputs = GetCValue(Rdr, "Total Value Of Sales")
                    VATRow(fCount).NetPurchasesAndInputs = GetCValue(Rdr, "Total Value Of Purchases")
                    VATRow(fCount).NetECSupplies = GetCValue(Rdr, "Total Value Of Supplies")
                    VATRow(fCount).NetECAcquisitions = GetCValue(Rdr, "Total Value Of Acquisitions")
                    VATRow(fCount).AASBalancingPayment = GetCValue(Rdr, "AAS Balancing Payment")
                    VATRow(fCount).finalReturn = GetBValue(Rdr, "Final Return")

                    ' Called after every field is set, so it sees the complete row; keep it after
                    ' the last assignment.
                    VATRow(fCount).ValidNet()

                    fCount = fCount + 1
                Loop
                Rdr.Close()
                Rdr = Nothing
                Con.Close()
                Con = Nothing
            Catch ex As Exception

                If Not Rdr Is Nothing Then
                    Rdr.Close()
                    Rdr = Nothing
                End If
                ' The connection is open on this path because GetConnection ran before the Try and
                ' either returned an open connection or threw.
                Con.Close()
                Con = Nothing
                Throw New Exception("An error occurred while trying to access data", ex)

            End Try

        End If

        Return VATRow
    End Function


    ''' <summary>
    ''' Resets result columns and moves each row to progress 1. R as Nothing leaves the table alone
    ''' and returns True. Throws when no connection can be opened.
    ''' </summary>
    Public Function ClearFields(ByVal R() As cVATImport.VATRow) As Boolean
        Dim Con As OleDb.OleDbConnection

        Dim fOK As Boolean = False
        Dim I As Integer

        Con = GetConnection()
        If Not Con Is Nothing Then
            Try
                ' Each row takes two separate statements on one connection with no transaction, so
                ' a failure between them can leave a row cleared with a Null flag instead of 1.
                If Not R Is Nothing Then
                    For I = 0 To UBound(R)
                        ' Rows loaded at flag 12 are skipped, so their correlation ID, which
                        ' ClearFieldsQuery would null, is kept.
                        If R(I).InitFlag <> "12" Then

                            Dim fParams(0) As Param
                            fParams(0) = New Param("@RecID", R(I).DatabaseID, OleDb.OleDbType.Integer)
                            ' Must run before the flag update because the clear sets Progress Flag
                            ' to Null; swapping the two would leave the row at Null instead of 1.
                            ExecuteCmd(Con, ClearFieldsQuery, fParams)


                            Dim fParamss(1) As Param
                            fParamss(0) = New Param("@Prog", "1", OleDb.OleDbType.Integer)
                            fParamss(1) = New Param("@RecID", R(I).DatabaseID, OleDb.OleDbType.Integer)
                            ' The flag comes first to match the placeholder order in
                            ' UpdateProgFieldsQuery.
                            ExecuteCmd(Con, UpdateProgFieldsQuery, fParamss)

                        End If
                    Next I
                End If

                fOK = True
                Con.Close()
                Con = Nothing
            Catch ex As Exception
                Con.Close()
                Con = Nothing
                Throw New Exception("An error occurred trying to collecting data", ex)
            End Try
        End If

        Return fOK
    End Function


    ''' <summary>
    ''' Moves each valid row to flag 3 and leaves invalid rows unchanged; unlike SetProgValid it
    ''' does not skip flag 12 rows. R as Nothing changes nothing and returns True.
    ''' </summary>
    Public Function SetProgIVO(ByVal R() As cVATImport.VATRow) As Boolean
        Dim Con As OleDb.OleDbConnection
        Dim fOK As Boolean = False
        Dim I As Integer

        Con = GetConnection()
        If Not Con Is Nothing Then
            Try
                If Not R Is Nothing Then
                    For I = 0 To UBound(R)
                        If R(I).IsValid Then
                            Dim fParams(1) As Param
                            fParams(0) = New Param("@Prog", "3", OleDb.OleDbType.Integer)
                            fParams(1) = New Param("@RecID", R(I).DatabaseID, OleDb.OleDbType.Integer)
                            ExecuteCmd(Con, UpdateProgFieldsQuery, fParams)
                        End If
                    Next I
                End If
                fOK = True
                Con.Close()
                Con = Nothing
            Catch ex As Exception
                Con.Close()
                Con = Nothing
                Throw New Exception("An error occurred trying to update data", ex)
            End Try

        End If

        Return fOK
    End Function

    ''' <summary>
    ''' Writes flag N to every row in R whatever its validity or current flag; for N = 5 each listed
    ''' ID gets Progress Flag 5.
    ''' </summary>
    Public Function SetProg(ByVal R() As cVATImport.VATRow, ByVal N As Integer) As Boolean
        Dim Con As OleDb.OleDbConnection
        Dim fOK As Boolean = False
        Dim I As Integer

        Con = GetConnection()
        If Not Con Is Nothing Then
            Try
                If Not R Is Nothing Then
                    For I = 0 To UBound(R)
                        Dim fParams(1) As Param
                        fParams(0) = New Param("@Prog", CStr(N), OleDb.OleDbType.Integer)
                        fParams(1) = New Param("@RecID", R(I).DatabaseID, OleDb.OleDbType.Integer)
                        ExecuteCmd(Con, UpdateProgFieldsQuery, fParams)
                    Next I
                End If
                fOK = True
                Con.Close()
                Con = Nothing
            Catch ex As Exception
                Con.Close()
                Con = Nothing
                ' Passes on the original exception instead of wrapping it as the other writers do,
                ' so callers see the provider's message directly.
                Throw (ex)
            End Try

        End If

        Return fOK
    End Function
    ''' <summary>
    ''' Valid rows go to flag 2 and invalid rows to flag 10 with their messages in the narrative
    ''' column; neither value is selected by GetDataQuery. R as Nothing changes nothing and returns
    ''' True.
    ''' </summary>
    Public Function SetProgValid(ByVal R() As cVATImport.VATRow) As Boolean
        Dim Con As OleDb.OleDbConnection
        Dim fOK As Boolean = False
        Dim I As Integer

        Con = GetConnection()
        If Not Con Is Nothing Then
            Try
                If Not R Is Nothing Then
                    For I = 0 To UBound(R)
                        ' Flag 12 rows are skipped entirely, so a row awaiting a response is
                        ' marked neither valid nor invalid here.
                        If R(I).InitFlag <> "12" Then
                            If R(I).IsValid Then
                                Dim fParams(1) As Param
                                fParams(0) = New Param("@Prog", "2", OleDb.OleDbType.Integer)
                                fParams(1) = New Param("@RecID", R(I).DatabaseID, OleDb.OleDbType.Integer)
                                ExecuteCmd(Con, UpdateProgFieldsQuery, fParams)
                            Else
                                ' Three values in placeholder order: flag, narrative, then ID,
                                ' with the messages sent as long text.
                                Dim fParams(2) As Param
                                fParams(0) = New Param("@Prog", "10", OleDb.OleDbType.Integer)
                                fParams(1) = New Param("@InfNot", R(I).Msgs, OleDb.OleDbType.LongVarWChar)
                                fParams(2) = New Param("@RecID", R(I).DatabaseID, OleDb.OleDbType.Integer)
                                ExecuteCmd(Con, UpdateInvalidFieldsQuery, fParams)
                            End If
                        End If
                    Next I
                End If
                fOK = True
                Con.Close()
                Con = Nothing
            Catch ex As Exception
                Con.Close()
                Con = Nothing
                Throw New Exception("An error occurred trying to update data", ex)
            End Try

        End If

        Return fOK
    End Function


    ''' <summary>
    ''' Marks every row in R with flag 13 and a fixed narrative, with no validity or flag check; 13
    ''' is also the value an ERROR_AUTH result writes.
    ''' </summary>
    Public Function SetProgNoSender(ByVal R() As cVATImport.VATRow) As Boolean
        Dim Con As OleDb.OleDbConnection
        Dim fOK As Boolean = False
        Dim I As Integer

        Con = GetConnection()
        If Not Con Is Nothing Then
            Try
                If Not R Is Nothing Then
                    For I = 0 To UBound(R)
                        Dim fParams(2) As Param
                        fParams(0) = New Param("@Prog", "13", OleDb.OleDbType.Integer)
                        fParams(1) = New Param("@InfNot", "Sender details need to be entered into software.", OleDb.OleDbType.LongVarWChar)
                        fParams(2) = New Param("@RecID", R(I).DatabaseID, OleDb.OleDbType.Integer)
                        ExecuteCmd(Con, UpdateInvalidFieldsQuery, fParams)
                    Next I
                End If
                fOK = True
                Con.Close()
                Con = Nothing
            Catch ex As Exception
                Con.Close()
                Con = Nothing
                Throw New Exception("An error occurred trying to update data", ex)
            End Try

        End If

        Return fOK
    End Function


    ''' <summary>
    ''' Writes one result per Res entry to the row whose ID it carries, choosing the statement by
    ''' submission status. Res must not be Nothing, since UBound would fail inside the Try and come
    ''' back as the wrapped update error. Entries are committed one at a time, so earlier ones stay
    ''' written if a later one fails.
    ''' </summary>
    Public Function SaveResData(ByVal Res() As LandaVio.ResData) As Boolean
        Dim Con As OleDb.OleDbConnection
        Dim fOK As Boolean = False
        Dim I As Integer

        Con = GetConnection()
        If Not Con Is Nothing Then
            Try
                For I = 0 To UBound(Res)
                    ' Compared in upper case, so "success" and "Success" both match; any other
                    ' status writes nothing for that entry.
                    Select Case UCase(Res(I).SubStat)
                        Case "AWAITING_SUBMISSION"
                            Dim Params(0) As Param
                            Params(0) = New Param("@RecID", Res(I).ID, OleDb.OleDbType.Integer)
                            ' Only the flag changes, to 11.
                            ExecuteCmd(Con, UpdateSubASFieldQuery, Params)
                        Case "AWAITING_RESPONSE"
                            Dim Params(1) As Param
                            Params(0) = New Param("@CorrID", Res(I).CorrID, OleDb.OleDbType.VarWChar)
                            Params(1) = New Param("@RecID", Res(I).ID, OleDb.OleDbType.Integer)
                            ' Correlation ID, then row ID, matching the placeholder order; the
                            ' flag becomes 12.
                            ExecuteCmd(Con, UpdateSubARFieldQuery, Params)
                        Case "ERROR"
                            Dim Params(2) As Param
                            Params(0) = New Param("@CorrID", Res(I).CorrID, OleDb.OleDbType.VarWChar)
                            Params(1) = New Param("@InfNot", Res(I).ErrMsg, OleDb.OleDbType.LongVarWChar)
                            Params(2) = New Param("@RecID", Res(I).ID, OleDb.OleDbType.Integer)
                            ' Flag 14 with the correlation ID and the error message as narrative.
                            ExecuteCmd(Con, UpdateSubErrFieldQuery, Params)
                        Case "ERROR_AUTH"
                            Dim Params(2) As Param
                            Params(0) = New Param("@CorrID", Res(I).CorrID, OleDb.OleDbType.VarWChar)
                            Params(1) = New Param("@InfNot", Res(I).ErrMsg, OleDb.OleDbType.LongVarWChar)
                            Params(2) = New Param("@RecID", Res(I).ID, OleDb.OleDbType.Integer)
                            ' Same values as the ERROR case, but the query writes flag 13.
                            ExecuteCmd(Con, UpdateSubErrAuthFieldQuery, Params)

                        Case "SUCCESS"
                            ' Sixteen values in exactly the order their placeholders appear in
                            ' UpdateSubSucFieldQuery; the flag is fixed at 4 in the SQL, so no
                            ' flag value is passed.
                            Dim Params(15) As Param
                            ' Empty or unparsable date strings here and in the other date values
                            ' become DBNull inside ExecuteCmd.
                            Params(0) = New Param("@PaytDueDate", Res(I).PaymentDueDate, OleDb.OleDbType.Date)
                            Params(1) = New Param("@DecRef", Res(I).VATDeclarationReference, OleDb.OleDbType.VarWChar)
                            Params(2) = New Param("@RecTimeStamp", Res(I).ReceiptTimestamp, OleDb.OleDbType.Date)
                            Params(3) = New Param("@PaytNot", Res(I).PaymentNotificationNarrative, OleDb.OleDbType.LongVarWChar)
                            Params(4) = New Param("@NetVAT", Res(I).NetVAT)
                            ' An empty indicator string marks the parameter null, so DBNull is
                            ' stored instead of whatever SToB returns for "".
                            Params(5) = New Param("@NilInd", SToB(Res(I).NilPaymentIndicator), (Res(I).NilPaymentIndicator = ""))
                            Params(6) = New Param("@RepayInd", SToB(Res(I).RepaymentIndicator), (Res(I).RepaymentIndicator = ""))
                            Params(7) = New Param("@DDColDate", Res(I).DirectDebitCollectionDate, OleDb.OleDbType.Date)
                            Params(8) = New Param("@DDInsStat", Res(I).PaymentRequestDirectDebitInstructionStatus, OleDb.OleDbType.VarWChar)
                            Params(9) = New Param("@AASBalPayt", Res(I).AASBalancingPayment)
                            Params(10) = New Param("@InfNot", Res(I).InformationNotificationNarrative, OleDb.OleDbType.LongVarWChar)
                            Params(11) = New Param("@SubRef", Res(I).SubRef, OleDb.OleDbType.VarWChar)
                            Params(12) = New Param("@RecFile", Res(I).RecFile, OleDb.OleDbType.VarWChar)
                            Params(13) = New Param("@Comp", Res(I).Submitted)
                            Params(14) = New Param("@CorrID", Res(I).CorrID, OleDb.OleDbType.VarWChar)
                            Params(15) = New Param("@RecID", Res(I).ID, OleDb.OleDbType.Integer)
                            ' Flag 4 is outside the set GetDataQuery selects, so a row saved here
                            ' is not loaded again.
                            ExecuteCmd(Con, UpdateSubSucFieldQuery, Params)

                    End Select
                Next
                ' Set only after every entry is written; since failures throw, a returned value is
                ' True.
                fOK = True
                Con.Close()
                Con = Nothing
            Catch ex As Exception
                Con.Close()
                Con = Nothing
                Throw New Exception("An error occurred trying to update data", ex)
            End Try

        End If

        Return fOK
    End Function

End Class
