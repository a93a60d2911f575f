' Reads and writes rows of the KNOCKINGBOX table in SQL Server through ADO.NET SqlClient commands,
' as shared members of one part of a partial class. The two Update overloads run on a connection
' and optional transaction supplied by the caller, so they can join the caller's unit of work;
' every read instead opens and closes its own connection from mdlStart.g_strConnectionString. The
' ParamArray overloads build their SET or WHERE clause from the parameter names, so each
' SqlParameter name must be a column name prefixed with '@'. Every method rethrows
' ThreadAbortException unchanged and wraps any other failure in an ApplicationException naming the
' method and table.
Option Strict On
Option Explicit On

Imports Microsoft.VisualBasic
Imports System.Data
Imports System.Data.SqlClient

Partial Friend NotInheritable Class clsDbKNOCKINGBOX

    '''-----------------------------------------------------------------
    ''' <summary>
    ''' Update a record in the KNOCKINGBOX table.
    ''' </summary>
    ''' <param name="scConnection">
    ''' The database connection object.
    ''' </param>
    ''' <param name="stTransaction">
    ''' The database transaction object, or null for no transaction.
    ''' </param>
    ''' <param name="lngfldKnockingBoxID">
    ''' KnockingBoxID field in the record to update
    ''' </param>
    ''' <param name="strfldKnockingBoxRFID">KnockingBoxRFID</param>
    ''' <param name="strfldKnockingBoxSex">KnockingBoxSex</param>
    ''' <param name="shtfldKnockingBoxDentition">KnockingBoxDentition</param>
    ''' <param name="strfldKnockingBoxEarTag">KnockingBoxEarTag</param>
    ''' <param name="strfldKnockingBoxNotes">KnockingBoxNotes</param>
    ''' <param name="blnfldKnockingBoxProcessed">KnockingBoxProcessed</param>
    ''' <param name="strfldNLISException">NLISException</param>
    ''' <param name="strfldNLISTestingAction">NLISTestingAction</param>
    ''' <param name="strfldNLISTestingInstructions">NLISTestingInstructions</param>
    ''' <param name="dtfldKnockingBoxDateTime">KnockingBoxDateTime</param>
    ''' <param name="decfldKnockingBoxLiveWgt">KnockingBoxLiveWgt</param>
    ''' <param name="strRFIDRightHook">RFIDRightHook</param>
    ''' <param name="strRFIDLeftHook">RFIDLeftHook</param>
    ''' <exception cref="Threading.ThreadAbortException">Ignore Exception</exception>
    ''' <exception cref="System.Exception">General Exception</exception>
    ''' -----------------------------------------------------------------
    Friend Shared Sub Update( _
            ByVal scConnection As SqlClient.SqlConnection, _
            ByVal stTransaction As SqlClient.SqlTransaction, _
            ByVal lngfldKnockingBoxID As Long, _
            ByVal strfldKnockingBoxRFID As String, _
            ByVal strfldKnockingBoxSex As String, _
            ByVal shtfldKnockingBoxDentition As Short?, _
            ByVal strfldKnockingBoxEarTag As String, _
            ByVal strfldKnockingBoxNotes As String, _
            ByVal blnfldKnockingBoxProcessed As Boolean, _
            ByVal strfldNLISException As String, _
            ByVal strfldNLISTestingAction As String, _
            ByVal strfldNLISTestingInstructions As String, _
            ByVal dtfldKnockingBoxDateTime As DateTime?, _
            ByVal decfldKnockingBoxLiveWgt As Decimal?, _
            ByVal strRFIDRightHook As String, _
            ByVal strRFIDLeftHook As String)

        ' Everything that can fail, from building parameters to executing, sits inside this Try so
        ' callers see a single ApplicationException type for database errors.
        Try

            ' Writes every updatable column at once, so the caller must pass the current value of
            ' each column it does not mean to change; only the row whose key matches
            ' @fldKnockingBoxID is touched.
            Const cSQL As String = _
                "UPDATE [KNOCKINGBOX]" & _
                " SET" & _
                " [fldKnockingBoxRFID] = @fldKnockingBoxRFID" & _
                ", [fldKnockingBoxSex] = @fldKnockingBoxSex" & _
                ", [fldKnockingBoxDentition] = @fldKnockingBoxDentition" & _
                ", [fldKnockingBoxEarTag] = @fldKnockingBoxEarTag" & _
                ", [fldKnockingBoxNotes] = @fldKnockingBoxNotes" & _
                ", [fldKnockingBoxProcessed] = @fldKnockingBoxProcessed" & _
                ", [fldNLISException] = @fldNLISException" & _
                ", [fldNLISTestingAction] = @fldNLISTestingAction" & _
                ", [fldNLISTestingInstructions] = @fldNLISTestingInstructions" & _
                ", [fldKnockingBoxDateTime] = @fldKnockingBoxDateTime" & _
                ", [fldKnockingBoxLiveWgt] = @fldKnockingBoxLiveWgt" & _
                ", [RFIDRightHook] = @RFIDRightHook" & _
                ", [RFIDLeftHook] = @RFIDLeftHook" & _
                " WHERE [fldKnockingBoxID] = @fldKnockingBoxID"

            ' The command runs on the caller's connection and transaction, so the connection must
            ' already be open, and this method neither opens, closes nor commits it; passing
            ' Nothing for the transaction runs the statement outside any transaction.
            Using cmdDb As New SqlClient.SqlCommand(cSQL, scConnection, stTransaction)

                ' The key parameter is typed BigInt to match the Long argument; if no row has this
                ' key the UPDATE affects zero rows and no error is raised.
                cmdDb.Parameters.Add("@fldKnockingBoxID", SqlDbType.BigInt).Value = lngfldKnockingBoxID
                ' The RFID value is assigned directly, without the DBNull substitution used for
                ' the other text columns, so callers must pass a non-Nothing string; an
                ' SqlParameter whose Value is Nothing counts as not supplied and execution fails.
                cmdDb.Parameters.Add("@fldKnockingBoxRFID", SqlDbType.VarChar).Value = strfldKnockingBoxRFID
                ' Each nullable argument is mapped to DBNull.Value when it is Nothing, because
                ' ADO.NET writes SQL NULL only for DBNull; the same pattern repeats for every
                ' optional column below.
                If strfldKnockingBoxSex Is Nothing Then
                    cmdDb.Parameters.Add("@fldKnockingBoxSex", SqlDbType.VarChar).Value = DBNull.Value
                Else
                    cmdDb.Parameters.Add("@fldKnockingBoxSex", SqlDbType.VarChar).Value = strfldKnockingBoxSex
                End If
                ' Short? is tested with Is Nothing, so a dentition of 0 is still written as 0 and
                ' only a missing value becomes NULL.
                If shtfldKnockingBoxDentition Is Nothing Then
                    cmdDb.Parameters.Add("@fldKnockingBoxDentition", SqlDbType.SmallInt).Value = DBNull.Value
                Else
                    cmdDb.Parameters.Add("@fldKnockingBoxDentition", SqlDbType.SmallInt).Value = shtfldKnockingBoxDentition
                End If
                If strfldKnockingBoxEarTag Is Nothing Then
                    cmdDb.Parameters.Add("@fldKnockingBoxEarTag", SqlDbType.VarChar).Value = DBNull.Value
                Else
                    cmdDb.Parameters.Add("@fldKnockingBoxEarTag", SqlDbType.VarChar).Value = strfldKnockingBoxEarTag
                End If
                If strfldKnockingBoxNotes Is Nothing Then
                    cmdDb.Parameters.Add("@fldKnockingBoxNotes", SqlDbType.VarChar).Value = DBNull.Value
                Else
                    cmdDb.Parameters.Add("@fldKnockingBoxNotes", SqlDbType.VarChar).Value = strfldKnockingBoxNotes
                End If
                ' Processed is a plain Boolean, so it is never NULL; True and False map to bit 1
                ' and 0.
                cmdDb.Parameters.Add("@fldKnockingBoxProcessed", SqlDbType.Bit).Value = blnfldKnockingBoxProcessed
                If strfldNLISException Is Nothing Then
                    cmdDb.Parameters.Add("@fldNLISException", SqlDbType.VarChar).Value = DBNull.Value
                Else
                    cmdDb.Parameters.Add("@fldNLISException", SqlDbType.VarChar).Value = strfldNLISException
                End If
                If strfldNLISTestingAction Is Nothing Then
                    cmdDb.Parameters.Add("@fldNLISTestingAction", SqlDbType.VarChar).Value = DBNull.Value
                Else
                    cmdDb.Parameters.Add("@fldNLISTestingAction", SqlDbType.VarChar).Value = strfldNLISTestingAction
                End If
                If strfldNLISTestingInstructions Is Nothing Then
                    cmdDb.Parameters.Add("@fldNLISTestingInstructions", SqlDbType.VarChar).Value = DBNull.Value
                Else
                    cmdDb.Parameters.Add("@fldNLISTestingInstructions", SqlDbType.VarChar).Value = strfldNLISTestingInstructions
                End If
                ' A DateTime? without a value becomes NULL; with a value it is sent as
                ' SqlDbType.DateTime, whose range is narrower than .NET DateTime, so a date
                ' outside that range fails on execution and is wrapped below.
                If dtfldKnockingBoxDateTime Is Nothing Then
                    cmdDb.Parameters.Add("@fldKnockingBoxDateTime", SqlDbType.DateTime).Value = DBNull.Value
                Else
                    cmdDb.Parameters.Add("@fldKnockingBoxDateTime", SqlDbType.DateTime).Value = dtfldKnockingBoxDateTime
                End If
                ' The weight parameter is declared Decimal without explicit precision or scale, so
                ' SqlClient takes them from the value supplied.
                If decfldKnockingBoxLiveWgt Is Nothing Then
                    cmdDb.Parameters.Add("@fldKnockingBoxLiveWgt", SqlDbType.Decimal).Value = DBNull.Value
                Else
                    cmdDb.Parameters.Add("@fldKnockingBoxLiveWgt", SqlDbType.Decimal).Value = decfldKnockingBoxLiveWgt
                End If
                ' The two hook RFID columns are sent as NVarChar, unlike the VarChar used for the
                ' other text columns.
                If strRFIDRightHook Is Nothing Then
                    cmdDb.Parameters.Add("@RFIDRightHook", SqlDbType.NVarChar).Value = DBNull.Value
                Else
                    cmdDb.Parameters.Add("@RFIDRightHook", SqlDbType.NVarChar).Value = strRFIDRightHook
                End If
                If strRFIDLeftHook Is Nothing Then
                    cmdDb.Parameters.Add("@RFIDLeftHook", SqlDbType.NVarChar).Value = DBNull.Value
                Else
                    cmdDb.Parameters.Add("@RFIDLeftHook", SqlDbType.NVarChar).Value = strRFIDLeftHook
                End If
                ' The number of affected rows returned by ExecuteNonQuery is discarded, so callers
                ' cannot tell from this method whether the key existed.
                cmdDb.ExecuteNonQuery()
            End Using
        Catch Ex As Threading.ThreadAbortException

            ' Rethrowing here keeps a thread abort from being wrapped by the general handler
            ' below, which would otherwise catch it first.
            Throw

        Catch Ex As Exception

            ' The original exception is kept as InnerException so the SqlException details survive
            ' the wrapping.
            Throw New ApplicationException( _
                "clsDbKNOCKINGBOX.Update: Error updating record in table ""KNOCKINGBOX"": " & _
                Ex.Message, Ex)

        End Try

    End Sub

    ''' <summary>
    ''' Partial update: only the columns named by the supplied parameters are set, for the row keyed
    ''' by lngfldKnockingBoxID, on the caller's connection and optional transaction.
    ''' </summary>
    Friend Shared Sub Update( _
            ByVal scConnection As SqlConnection, _
            ByVal stTransaction As SqlTransaction, _
            ByVal lngfldKnockingBoxID As Long, _
            ByVal ParamArray aspParams() As SqlParameter)

        Dim cSQL As String
        ' Collects one "[column] = @column" fragment per parameter, in the order the parameters
        ' were passed.
        Dim lstColumns As New List(Of String)

        Try

            ' Callers must pass at least one parameter; with none the SET list is empty, the
            ' server rejects the statement, and the error surfaces as the wrapped
            ' ApplicationException below.
            For Each pParameter As SqlParameter In aspParams
                ' The leading '@' is required because the same name serves both as the SQL
                ' placeholder and, once stripped, as the column name.
                If Not pParameter.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & pParameter.ParameterName)
                ' For a parameter named "@fldKnockingBoxNotes" this adds "[fldKnockingBoxNotes] =
                ' @fldKnockingBoxNotes"; a name that is not a real column only fails when the
                ' server compiles the statement.
                lstColumns.Add("[" & pParameter.ParameterName.TrimStart("@"c) & "] = " & pParameter.ParameterName)
            Next

            ' With @fldKnockingBoxNotes and @fldKnockingBoxProcessed passed, the text becomes
            ' "UPDATE [KNOCKINGBOX] SET [fldKnockingBoxNotes] = @fldKnockingBoxNotes,
            ' [fldKnockingBoxProcessed] = @fldKnockingBoxProcessed WHERE [fldKnockingBoxID] =
            ' @fldKnockingBoxID".
            cSQL =
                "UPDATE [KNOCKINGBOX]" & _
                " SET " & Join(lstColumns.ToArray(), ", ") & _
                " WHERE [fldKnockingBoxID] = @fldKnockingBoxID"

            Using cmdDb As New SqlClient.SqlCommand(cSQL, scConnection, stTransaction)

                ' The key is always added by this method, so callers pass only the columns to
                ' change.
                cmdDb.Parameters.Add("@fldKnockingBoxID", SqlDbType.BigInt).Value = lngfldKnockingBoxID
                ' AddRange attaches the caller's own SqlParameter objects to this command; an
                ' SqlParameter can belong to only one parameter collection at a time, and each
                ' must already carry its value, DBNull.Value for NULL.
                cmdDb.Parameters.AddRange(aspParams)

                cmdDb.ExecuteNonQuery()
            End Using
        Catch Ex As Threading.ThreadAbortException

            Throw

        Catch Ex As Exception

            ' Same wrapping as the full Update, so both overloads produce the same message prefix.
            Throw New ApplicationException( _
                "clsDbKNOCKINGBOX.Update: Error updating record in table ""KNOCKINGBOX"": " & _
                Ex.Message, Ex)

        End Try

    End Sub

    '''-----------------------------------------------------------------
    ''' <summary>
    ''' Retrieve a single row from the KNOCKINGBOX table.
    ''' </summary>
    ''' <returns>
    ''' A DataRow object, or nothing if the record could not be read.
    ''' </returns>
    ''' <exception cref="System.Threading.ThreadAbortException">Ignore Exception</exception>
    ''' <exception cref="Exception">General Exception</exception>
    ''' -----------------------------------------------------------------
    Friend Shared Function GetDataRow() As DataRow

        ' Starting with Nothing makes Nothing the result whenever the query returns no rows.
        GetDataRow = Nothing

        Try

            ' No WHERE or ORDER BY clause, so the whole table is read and which row comes first is
            ' left to the server.
            Const cSQL As String = _
                "SELECT [fldKnockingBoxID], [fldKnockingBoxRFID], [fldKnockingBoxSex], [fldKnockingBoxDentition], [fldKnockingBoxEarTag], [fldKnockingBoxNotes]," & _
                " [fldKnockingBoxProcessed], [fldNLISException], [fldNLISTestingAction], [fldNLISTestingInstructions], [fldKnockingBoxDateTime], [fldKnockingBoxLiveWgt], [RFIDRightHook], [RFIDLeftHook]" & _
                " FROM [KNOCKINGBOX]"

            ' Reads use a fresh connection built from the shared connection string rather than a
            ' caller's connection, so they are not part of any transaction the caller holds open.
            Using cnDb As New SqlClient.SqlConnection(mdlStart.g_strConnectionString)

                ' The adapter would open a closed connection on its own, but opening it here makes
                ' the explicit Close below match the explicit Open.
                cnDb.Open()

                Using cmdDb As New SqlClient.SqlCommand(cSQL, cnDb)

                    Using adpDb As New SqlClient.SqlDataAdapter(cmdDb)

                        Using dtDb As New DataTable("KNOCKINGBOX")
                            ' Fill loads every row of the result into memory before only the first
                            ' is used, so the cost grows with the table size.
                            adpDb.Fill(dtDb)
                            ' Returns Rows(0) when at least one row came back; an empty table
                            ' leaves the result as Nothing.
                            If dtDb.Rows.Count > 0 Then
                                GetDataRow = dtDb.Rows(0)
                            End If
                        End Using
                    End Using
                End Using
                ' Close runs only when no exception was thrown; on failure the Using block still
                ' disposes the connection.
                cnDb.Close()
            End Using
        Catch Ex As Threading.ThreadAbortException

            Throw

        Catch Ex As Exception

            Throw New ApplicationException( _
                "clsDbKNOCKINGBOX.GetDataRow: Error retrieving data from table ""KNOCKINGBOX"": " & _
                Ex.Message, Ex)

        End Try

    End Function

    ''' <summary>
    ''' Returns the first row matching every supplied parameter with equality, joined by AND; with
    ''' no parameters it reads the whole table just like the parameterless overload.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal ParamArray aspParams() As SqlParameter) As DataRow

        Dim cSQL As String
        Dim lstCriteria As New List(Of String)

        ' Nothing stays the result when no row matches.
        GetDataRow = Nothing

        Try

            cSQL =
                "SELECT [fldKnockingBoxID], [fldKnockingBoxRFID], [fldKnockingBoxSex], [fldKnockingBoxDentition], [fldKnockingBoxEarTag], [fldKnockingBoxNotes], [fldKnockingBoxProcessed], [fldNLISException], [fldNLISTestingAction], [fldNLISTestingInstructions], [fldKnockingBoxDateTime], [fldKnockingBoxLiveWgt], [RFIDRightHook], [RFIDLeftHook]" & _
                " FROM [KNOCKINGBOX]"

            ' Each parameter's name, minus its '@', is used as the column to compare, so names
            ' must match KNOCKINGBOX columns exactly.
            For Each pParameter As SqlParameter In aspParams
                If Not pParameter.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & pParameter.ParameterName)
                ' For "@fldKnockingBoxRFID" this adds "[fldKnockingBoxRFID] =
                ' @fldKnockingBoxRFID"; a parameter whose value is DBNull compares with = and so
                ' matches no rows under default SQL null handling.
                lstCriteria.Add("[" & pParameter.ParameterName.Trim("@"c) & "] = " & pParameter.ParameterName)
            Next

            ' The WHERE keyword is added only when there is at least one criterion, so an empty
            ' ParamArray gives a plain unfiltered SELECT.
            If lstCriteria.Count > 0 Then
                cSQL &=
                    " WHERE " & Join(lstCriteria.ToArray(), " AND ")
            End If

            ' With @fldKnockingBoxRFID and @fldKnockingBoxProcessed passed, the text ends "FROM
            ' [KNOCKINGBOX] WHERE [fldKnockingBoxRFID] = @fldKnockingBoxRFID AND
            ' [fldKnockingBoxProcessed] = @fldKnockingBoxProcessed".
            Using cnDb As New SqlClient.SqlConnection(mdlStart.g_strConnectionString)

                cnDb.Open()

                Using cmdDb As New SqlClient.SqlCommand(cSQL, cnDb)

                    ' The parameters must be added before Fill runs the command, since the SQL
                    ' text refers to each placeholder by name.
                    cmdDb.Parameters.AddRange(aspParams)

                    Using adpDb As New SqlClient.SqlDataAdapter(cmdDb)

                        Using dtDb As New DataTable("KNOCKINGBOX")
                            ' When several rows match, the first one returned is used and the rest
                            ' are dropped; no ORDER BY decides which it is.
                            adpDb.Fill(dtDb)
                            If dtDb.Rows.Count > 0 Then
                                GetDataRow = dtDb.Rows(0)
                            End If
                        End Using
                    End Using
                End Using
                cnDb.Close()
            End Using

        Catch Ex As Threading.ThreadAbortException

            Throw

        Catch Ex As Exception

            Throw New ApplicationException( _
                "clsDbKNOCKINGBOX.GetDataRow: Error retrieving data from table ""KNOCKINGBOX"": " & _
                Ex.Message, Ex)

        End Try

    End Function

    ''' <summary>
    ''' Like GetDataRow with parameters, except that string-valued parameters are matched with LIKE,
    ''' so the caller can place SQL wildcards such as % and _ in the value.
    ''' </summary>
    Friend Shared Function GetDataRowLike(ByVal ParamArray aspParams() As SqlParameter) As DataRow

        Dim cSQL As String
        Dim lstCriteria As New List(Of String)

        GetDataRowLike = Nothing

        Try

            cSQL =
                "SELECT [fldKnockingBoxID], [fldKnockingBoxRFID], [fldKnockingBoxSex], [fldKnockingBoxDentition], [fldKnockingBoxEarTag], [fldKnockingBoxNotes], [fldKnockingBoxProcessed], [fldNLISException], [fldNLISTestingAction], [fldNLISTestingInstructions], [fldKnockingBoxDateTime], [fldKnockingBoxLiveWgt], [RFIDRightHook], [RFIDLeftHook]" & _
                " FROM [KNOCKINGBOX]"

            For Each pParameter As SqlParameter In aspParams
                If Not pParameter.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & pParameter.ParameterName)
                ' The choice of LIKE or = depends on the runtime type of the parameter's Value,
                ' not on its SqlDbType; a DBNull or numeric value is compared with =.
                If TypeOf pParameter.Value Is String Then
                    ' For "@fldKnockingBoxEarTag" with value "AB%" this adds
                    ' "[fldKnockingBoxEarTag] LIKE @fldKnockingBoxEarTag", matching every ear tag
                    ' starting with AB; a value without wildcards acts as an exact match.
                    lstCriteria.Add("[" & pParameter.ParameterName.Trim("@"c) & "] LIKE " & pParameter.ParameterName)
                Else
                    ' For "@fldKnockingBoxProcessed" with value False this adds
                    ' "[fldKnockingBoxProcessed] = @fldKnockingBoxProcessed".
                    lstCriteria.Add("[" & pParameter.ParameterName.Trim("@"c) & "] = " & pParameter.ParameterName)
                End If
            Next

            ' Criteria are joined with AND, so a row must satisfy every LIKE and every equality to
            ' be returned.
            If lstCriteria.Count > 0 Then
                cSQL &=
                    " WHERE " & Join(lstCriteria.ToArray(), " AND ")
            End If

            Using cnDb As New SqlClient.SqlConnection(mdlStart.g_strConnectionString)

                cnDb.Open()

                Using cmdDb As New SqlClient.SqlCommand(cSQL, cnDb)

                    cmdDb.Parameters.AddRange(aspParams)

                    Using adpDb As New SqlClient.SqlDataAdapter(cmdDb)

                        Using dtDb As New DataTable("KNOCKINGBOX")
                            adpDb.Fill(dtDb)
                            If dtDb.Rows.Count > 0 Then
                                ' As with GetDataRow, only the first matching row is kept and
                                ' Nothing is returned when none match.
                                GetDataRowLike = dtDb.Rows(0)
                            End If
                        End Using
                    End Using
                End Using
                cnDb.Close()
            End Using

        Catch Ex As Threading.ThreadAbortException

            Throw

        Catch Ex As Exception

            Throw New ApplicationException( _
                "clsDbKNOCKINGBOX.GetDataRow: Error retrieving data from table ""KNOCKINGBOX"": " & _
                Ex.Message, Ex)

        End Try

    End Function

    ''' <summary>
    ''' Fetches the row with the given primary key value, or Nothing when no row has that key.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal lngfldKnockingBoxID As Long) As DataRow

        GetDataRow = Nothing

        Try

            ' The WHERE is fixed on the key column, so at most one row is expected if
            ' fldKnockingBoxID is unique.
            Const cSQL As String = _
                "SELECT [fldKnockingBoxID], [fldKnockingBoxRFID], [fldKnockingBoxSex], [fldKnockingBoxDentition], [fldKnockingBoxEarTag], [fldKnockingBoxNotes], [fldKnockingBoxProcessed], [fldNLISException], [fldNLISTestingAction], [fldNLISTestingInstructions], [fldKnockingBoxDateTime], [fldKnockingBoxLiveWgt], [RFIDRightHook], [RFIDLeftHook]" & _
                " FROM [KNOCKINGBOX]" & _
                " WHERE [fldKnockingBoxID] = @fldKnockingBoxID"

            Using cnDb As New SqlClient.SqlConnection(mdlStart.g_strConnectionString)

                cnDb.Open()

                Using cmdDb As New SqlClient.SqlCommand(cSQL, cnDb)

                    ' AddWithValue infers the parameter type from the Long argument, giving BigInt
                    ' like the explicit type used by Update.
                    cmdDb.Parameters.AddWithValue("@fldKnockingBoxID", lngfldKnockingBoxID)

                    Using adpDb As New SqlClient.SqlDataAdapter(cmdDb)

                        Using dtDb As New DataTable("KNOCKINGBOX")
                            adpDb.Fill(dtDb)
                            If dtDb.Rows.Count > 0 Then
                                GetDataRow = dtDb.Rows(0)
                            End If
                        End Using
                    End Using
                End Using
                cnDb.Close()
            End Using

        Catch Ex As Threading.ThreadAbortException

            Throw

        Catch Ex As Exception

            Throw New ApplicationException( _
                "clsDbKNOCKINGBOX.GetDataRow: Error retrieving data from table ""KNOCKINGBOX"": " & _
                Ex.Message, Ex)

        End Try

    End Function

    '''-----------------------------------------------------------------
    ''' <summary>
    ''' Retrieve rows from the KNOCKINGBOX table.
    ''' </summary>
    ''' <returns>
    ''' A DataTable object containing the resultset.
    ''' </returns>
    ''' <exception cref="System.Threading.ThreadAbortException">Ignore Exception</exception>
    ''' <exception cref="Exception">General Exception</exception>
    ''' -----------------------------------------------------------------
    Friend Shared Function GetDataTable() As DataTable

        ' Returns every row of the table; when the table is empty the result is an empty
        ' DataTable, not Nothing.
        Try

            Const cSQL As String = _
                "SELECT [fldKnockingBoxID], [fldKnockingBoxRFID], [fldKnockingBoxSex], [fldKnockingBoxDentition], [fldKnockingBoxEarTag], [fldKnockingBoxNotes]," & _
                " [fldKnockingBoxProcessed], [fldNLISException], [fldNLISTestingAction], [fldNLISTestingInstructions], [fldKnockingBoxDateTime], [fldKnockingBoxLiveWgt], [RFIDRightHook], [RFIDLeftHook]" & _
                " FROM [KNOCKINGBOX]"

            Using cnDb As New SqlClient.SqlConnection(mdlStart.g_strConnectionString)

                cnDb.Open()

                Using cmdDb As New SqlClient.SqlCommand(cSQL, cnDb)

                    Using adpDb As New SqlClient.SqlDataAdapter(cmdDb)
                        ' The function's own return variable is the table being filled, so it is
                        ' handed to the caller after the Using blocks release the adapter, command
                        ' and connection.
                        GetDataTable = New DataTable("KNOCKINGBOX")
                        ' Fill builds the columns from the result schema and adds one DataRow per
                        ' database row.
                        adpDb.Fill(GetDataTable)
                    End Using
                End Using
                cnDb.Close()
            End Using

        Catch Ex As Threading.ThreadAbortException

            Throw

        Catch Ex As Exception

            Throw New ApplicationException( _
                "clsDbKNOCKINGBOX.GetDataTable: Error retrieving data from table ""KNOCKINGBOX"": " & _
                Ex.Message, Ex)

        End Try

    End Function

    ''' <summary>
    ''' Returns every row ordered by strOrderBy, which is inserted into the SQL text as written
    ''' after CheckOrderByClause accepts it.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String) As DataTable

        Try
            ' The check runs before any SQL is built or a connection opened; any exception it
            ' raises is wrapped by the general handler below.
            CheckOrderByClause(strOrderBy)

            ' For strOrderBy "[fldKnockingBoxDateTime] DESC" the text ends "FROM [KNOCKINGBOX]
            ' ORDER BY [fldKnockingBoxDateTime] DESC"; an empty string would leave ORDER BY with
            ' nothing after it and the query would fail.
            Dim cSQL As String =
                "SELECT [fldKnockingBoxID], [fldKnockingBoxRFID], [fldKnockingBoxSex], [fldKnockingBoxDentition], [fldKnockingBoxEarTag], [fldKnockingBoxNotes]," & _
                " [fldKnockingBoxProcessed], [fldNLISException], [fldNLISTestingAction], [fldNLISTestingInstructions], [fldKnockingBoxDateTime], [fldKnockingBoxLiveWgt], [RFIDRightHook], [RFIDLeftHook]" & _
                " FROM [KNOCKINGBOX]" & _
                " ORDER BY " & strOrderBy

            Using cnDb As New SqlClient.SqlConnection(mdlStart.g_strConnectionString)

                cnDb.Open()

                Using cmdDb As New SqlClient.SqlCommand(cSQL, cnDb)

                    Using adpDb As New SqlClient.SqlDataAdapter(cmdDb)
                        GetDataTableSort = New DataTable("KNOCKINGBOX")
                        adpDb.Fill(GetDataTableSort)
                    End Using
                End Using
                cnDb.Close()
            End Using

        Catch Ex As Threading.ThreadAbortException

            Throw

        Catch Ex As Exception

            Throw New ApplicationException( _
                "clsDbKNOCKINGBOX.GetDataTable: Error retrieving data from table ""KNOCKINGBOX"": " & _
                Ex.Message, Ex)

        End Try

    End Function

    ''' <summary>
    ''' Returns all rows matching every supplied parameter by equality; with no parameters it
    ''' behaves like the parameterless GetDataTable, and no match yields an empty table.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal ParamArray aspParams() As SqlParameter) As DataTable

        Dim cSQL As String
        Dim lstCriteria As New List(Of String)

        Try

            cSQL =
                "SELECT [fldKnockingBoxID], [fldKnockingBoxRFID], [fldKnockingBoxSex], [fldKnockingBoxDentition], [fldKnockingBoxEarTag], [fldKnockingBoxNotes]," & _
                " [fldKnockingBoxProcessed], [fldNLISException], [fldNLISTestingAction], [fldNLISTestingInstructions], [fldKnockingBoxDateTime], [fldKnockingBoxLiveWgt], [RFIDRightHook], [RFIDLeftHook]" & _
                " FROM [KNOCKINGBOX]"

            For Each pParameter As SqlParameter In aspParams
                If Not pParameter.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & pParameter.ParameterName)
                ' Column names come from the parameter names minus the '@', exactly as in
                ' GetDataRow with parameters.
                lstCriteria.Add("[" & pParameter.ParameterName.Trim("@"c) & "] = " & pParameter.ParameterName)
            Next

            ' WHERE is appended only for a non-empty criteria list, so zero parameters read the
            ' whole table.
            If lstCriteria.Count > 0 Then
                cSQL &=
                    " WHERE " & Join(lstCriteria.ToArray(), " AND ")
            End If

            Using cnDb As New SqlClient.SqlConnection(mdlStart.g_strConnectionString)

                cnDb.Open()

                Using cmdDb As New SqlClient.SqlCommand(cSQL, cnDb)

                    ' Parameters are attached after the SQL text is final; the placeholders in the
                    ' WHERE clause are resolved by name when Fill executes the command.
                    cmdDb.Parameters.AddRange(aspParams)

                    Using adpDb As New SqlClient.SqlDataAdapter(cmdDb)
                        GetDataTable = New DataTable("KNOCKINGBOX")
                        adpDb.Fill(GetDataTable)
                    End Using
                End Using
                cnDb.Close()
            End Using

        Catch Ex As Threading.ThreadAbortException

            Throw

        Catch Ex As Exception

            Throw New ApplicationException( _
                "clsDbKNOCKINGBOX.GetDataTable: Error retrieving data from table ""KNOCKINGBOX"": " & _
                Ex.Message, Ex)

        End Try

    End Function

    ''' <summary>
    ''' Combines equality filtering by parameters with the ORDER BY text of GetDataTableSort; with
    ''' no parameters it reads and sorts the whole table.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter) As DataTable

        Dim cSQL As String
        Dim lstCriteria As New List(Of String)

        Try
            ' Validating the order text first means a rejected value fails before the criteria are
            ' built or a connection is opened.
            CheckOrderByClause(strOrderBy)

            ' The clauses are appended in SQL order, SELECT then optional WHERE then ORDER BY,
            ' because ORDER BY must follow WHERE.
            cSQL =
                "SELECT [fldKnockingBoxID], [fldKnockingBoxRFID], [fldKnockingBoxSex], [fldKnockingBoxDentition], [fldKnockingBoxEarTag], [fldKnockingBoxNotes]," & _
                " [fldKnockingBoxProcessed], [fldNLISException], [fldNLISTestingAction], [fldNLISTestingInstructions], [fldKnockingBoxDateTime], [fldKnockingBoxLiveWgt], [RFIDRightHook], [RFIDLeftHook]" & _
                " FROM [KNOCKINGBOX]"

            For Each pParameter As SqlParameter In aspParams
                If Not pParameter.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & pParameter.ParameterName)
                lstCriteria.Add("[" & pParameter.ParameterName.Trim("@"c) & "] = " & pParameter.ParameterName)
            Next

            If lstCriteria.Count > 0 Then
                cSQL &=
                    " WHERE " & Join(lstCriteria.ToArray(), " AND ")
            End If

            ' Added last and unconditionally, so for @fldKnockingBoxProcessed and
            ' "[fldKnockingBoxID]" the text ends "WHERE [fldKnockingBoxProcessed] =
            ' @fldKnockingBoxProcessed ORDER BY [fldKnockingBoxID]".
            cSQL &=
                " ORDER BY " & strOrderBy

            Using cnDb As New SqlClient.SqlConnection(mdlStart.g_strConnectionString)

                cnDb.Open()

                Using cmdDb As New SqlClient.SqlCommand(cSQL, cnDb)

                    cmdDb.Parameters.AddRange(aspParams)

                    Using adpDb As New SqlClient.SqlDataAdapter(cmdDb)
                        GetDataTableSort = New DataTable("KNOCKINGBOX")
                        adpDb.Fill(GetDataTableSort)
                    End Using
                End Using
                cnDb.Close()
            End Using

        Catch Ex As Threading.ThreadAbortException

            Throw

        Catch Ex As Exception

            Throw New ApplicationException( _
                "clsDbKNOCKINGBOX.GetDataTable: Error retrieving data from table ""KNOCKINGBOX"": " & _
                Ex.Message, Ex)

        End Try

    End Function

    ''' <summary>
    ''' Table-returning counterpart of GetDataRowLike: string-valued parameters are matched with
    ''' LIKE and all others with =, all joined by AND, and every matching row is returned.
    ''' </summary>
    Friend Shared Function GetDataTableLike(ByVal ParamArray aspParams() As SqlParameter) As DataTable

        Dim cSQL As String
        Dim lstCriteria As New List(Of String)

        Try

            cSQL =
                "SELECT [fldKnockingBoxID], [fldKnockingBoxRFID], [fldKnockingBoxSex], [fldKnockingBoxDentition], [fldKnockingBoxEarTag], [fldKnockingBoxNotes]," & _
                " [fldKnockingBoxProcessed], [fldNLISException], [fldNLISTestingAction], [fldNLISTestingInstructions], [fldKnockingBoxDateTime], [fldKnockingBoxLiveWgt], [RFIDRightHook], [RFIDLeftHook]" & _
                " FROM [KNOCKINGBOX]"

            For Each pParameter As SqlParameter In aspParams
                If Not pParameter.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & pParameter.ParameterName)
                ' The runtime type of Value decides the operator, so a string parameter with value
                ' "12%" matches by pattern, while an Integer parameter for the same column would
                ' be compared exactly.
                If TypeOf pParameter.Value Is String Then
                    lstCriteria.Add("[" & pParameter.ParameterName.Trim("@"c) & "] LIKE " & pParameter.ParameterName)
                Else
                    lstCriteria.Add("[" & pParameter.ParameterName.Trim("@"c) & "] = " & pParameter.ParameterName)
                End If
            Next

            ' With no parameters no WHERE is added and every row of the table is returned.
            If lstCriteria.Count > 0 Then
                cSQL &=
                    " WHERE " & Join(lstCriteria.ToArray(), " AND ")
            End If

            Using cnDb As New SqlClient.SqlConnection(mdlStart.g_strConnectionString)

                cnDb.Open()

                Using cmdDb As New SqlClient.SqlCommand(cSQL, cnDb)

                    cmdDb.Parameters.AddRange(aspParams)

                    Using adpDb As New SqlClient.SqlDataAdapter(cmdDb)
                        GetDataTableLike = New DataTable("KNOCKINGBOX")
                        ' An empty DataTable comes back when nothing matches, so callers check
                        ' Rows.Count rather than testing for Nothing.
                        adpDb.Fill(GetDataTableLike)
                    End Using
                End Using
                cnDb.Close()
            End Using
        Catch Ex As Threading.ThreadAbortException

            Throw

        Catch Ex As Exception

            Throw New ApplicationException( _
                "clsDbKNOCKINGBOX.GetDataTable: Error retrieving data from table ""KNOCKINGBOX"": " & _
                Ex.Message, Ex)

        End Try

    End Function

End Class
