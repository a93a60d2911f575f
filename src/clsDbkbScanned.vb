Imports Microsoft.VisualBasic
Imports System
Imports System.Collections.Generic
Imports System.Text.RegularExpressions
Imports System.Data
Imports System.Data.SqlClient
Imports System.Windows.Forms

''' <summary>
''' Shared, stateless helper for the kbScanned table. Each operation has three forms. The first
''' opens its own connection from g_strConnectionString and disposes it before returning. The second
''' uses a caller-owned connection. The third also takes a caller-owned transaction. Every failure
''' reaches the caller as ApplicationException, except ThreadAbortException.
''' </summary>
Friend NotInheritable Class clsDbkbScanned

    #Region "Tables.kbScanned.Insert - Add new record to table"

    #Region "Tables.kbScanned.Insert(Nullable Of Date, String, Nullable Of Boolean) As System.Guid - Add new record to table"
    ''' <summary>
    ''' Creates the row's key on the client, inserts one row on a connection of its own and returns
    ''' that key. Each Nullable argument left as Nothing becomes SQL NULL in its column. For
    ''' example, Insert(Nothing, "A12", False) stores NULL, "A12" and bit 0 and returns the new
    ''' ScannedID. GetDataRow(Guid), Update and Delete then take that ID to reach the same row. A
    ''' failure surfaces as ApplicationException, with the SqlClient exception kept inside it.
    ''' </summary>
    Friend Shared Function Insert(ByVal dtScannedDateTime As Nullable(Of DateTime), ByVal strScannedData As String, ByVal blnScannedIsRFiD As Nullable(Of Boolean)) As System.Guid
        ' One Try covers the query text, opening the connection and executing. A bad connection
        ' string, an unreachable server and a rejected statement therefore all leave through the
        ' same wrapping Catch, with the same message prefix.
        Try
            ' The four columns and the four placeholders are listed in the same order. Each
            ' placeholder must be matched below by a parameter with exactly that name, '@'
            ' included, or the statement cannot run.
            Dim strQuery As String = "INSERT INTO [kbScanned] ([ScannedID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD]) VALUES (@ScannedID, @ScannedDateTime, @ScannedData, @ScannedIsRFiD)"

            ' Declared outside the Using blocks so the value is still in scope at the Return,
            ' after both the command and the connection have been disposed.
            Dim guidScannedID As System.Guid
            ' The key is made on the client before the INSERT, so the caller gets it back without
            ' a second query. If the INSERT fails, the Guid is dropped and only the exception
            ' reaches the caller.
            guidScannedID = System.Guid.NewGuid()

            ' A connection of its own runs the INSERT as a separate autocommit statement, so it
            ' cannot take part in a caller's transaction; the SqlTransaction overloads are for
            ' that.
            Using scConnection As SqlConnection = New SqlConnection(g_strConnectionString)
                ' ExecuteNonQuery needs an open connection and does not open one itself. A failed
                ' Open, such as a wrong server or login in g_strConnectionString, throws here and
                ' is wrapped by the Catch below.
                scConnection.Open()

                ' The command is nested inside the connection's Using, so it is disposed first and
                ' the connection after it, on success and on exception alike.
                Using cmdCommand As SqlCommand = New SqlCommand(strQuery, scConnection)

                    ' Typed explicitly as UniqueIdentifier rather than inferred from the value, so
                    ' the key is sent as a Guid, the same form the read methods later compare
                    ' against.
                    cmdCommand.Parameters.Add("@ScannedID", SqlDbType.UniqueIdentifier).Value = guidScannedID

                    ' For a Nullable(Of DateTime), Is Nothing is True exactly when HasValue is
                    ' False, so this branch handles the case where no date was supplied.
                    If dtScannedDateTime Is Nothing Then
                        ' SqlClient treats a parameter whose Value is Nothing as not supplied, and
                        ' the statement then fails for a missing parameter. DBNull.Value is what
                        ' stores SQL NULL. The same rule applies to the data and RFID branches
                        ' below.
                        cmdCommand.Parameters.Add("@ScannedDateTime", SqlDbType.DateTime).Value = System.DBNull.Value
                    Else
                        ' SqlDbType.DateTime holds 1753-01-01 to 9999-12-31 in steps of about 3
                        ' ms. DateTime.MinValue or any earlier date fails when the command
                        ' executes, and 23:59:59.999 is stored as 00:00:00.000 of the next day.
                        cmdCommand.Parameters.Add("@ScannedDateTime", SqlDbType.DateTime).Value = dtScannedDateTime
                    End If

                    ' The test is on the reference itself. An empty or all-blank string counts as
                    ' a value here and takes the Else branch.
                    If strScannedData Is Nothing Then
                        cmdCommand.Parameters.Add("@ScannedData", SqlDbType.NVarChar).Value = System.DBNull.Value
                    Else
                        ' With no size given, NVarChar is sized from the string itself. An empty
                        ' string is stored as an empty string, not as NULL; only Nothing becomes
                        ' NULL.
                        cmdCommand.Parameters.Add("@ScannedData", SqlDbType.NVarChar).Value = strScannedData
                    End If

                    ' A Nullable(Of Boolean) without a value lands here. A stored NULL later reads
                    ' back through Fill as DBNull.Value, not as False.
                    If blnScannedIsRFiD Is Nothing Then
                        cmdCommand.Parameters.Add("@ScannedIsRFiD", SqlDbType.Bit).Value = System.DBNull.Value
                    Else
                        ' True is stored as bit 1 and False as bit 0; Nothing, handled above, is
                        ' the only way to get NULL.
                        cmdCommand.Parameters.Add("@ScannedIsRFiD", SqlDbType.Bit).Value = blnScannedIsRFiD
                    End If

                    ' The affected-row count that ExecuteNonQuery returns is not used. Success is
                    ' judged only by the absence of an exception, and a rejected INSERT arrives as
                    ' SqlException, which the Catch below wraps.
                    cmdCommand.ExecuteNonQuery()
                End Using

                ' Close returns the connection to the pool straight away. The End Using that
                ' follows would release it too, and that Dispose is what still runs when an
                ' exception skips this line.
                scConnection.Close()
            End Using

            ' Reached only after ExecuteNonQuery ended without an exception, so the returned ID
            ' refers to a stored row.
            Return guidScannedID

        Catch oEx As System.Threading.ThreadAbortException
            ' ThreadAbortException is rethrown as it is, not wrapped. The runtime raises it again
            ' at the end of any catch block anyway, and rethrowing keeps its type visible to
            ' callers.
            Throw
        Catch oEx As Exception
            ' Every other failure, SqlException included, is wrapped in ApplicationException. The
            ' message gains the method name and the original stays as InnerException, so a caller
            ' needing the SQL error number must read InnerException.
            Throw New System.ApplicationException("clsDbkbScanned.Insert: Error inserting record to table ""kbScanned"": " & oEx.Message, oEx)
        End Try

    End Function

    #End Region

    #Region "Tables.kbScanned.Insert(System.Guid, Nullable Of Date, String, Nullable Of Boolean) - Add new record to table"
    ''' <summary>
    ''' Same statement as the generating Insert, but the caller supplies ScannedID. Nothing is
    ''' returned; success is the absence of an exception.
    ''' </summary>
    Friend Shared Sub Insert(ByVal guidScannedID As System.Guid, ByVal dtScannedDateTime As Nullable(Of DateTime), ByVal strScannedData As String, ByVal blnScannedIsRFiD As Nullable(Of Boolean))
        ' The caller chooses the key, so no Guid is generated and none is returned. Whatever key
        ' value arrives is written as given. This form suits a caller that already knows the ID,
        ' for example from related data it has built.
        Try
            ' Same text as the generating overload. In every Insert overload the VALUES
            ' placeholders must stay aligned with the parameters added below, so a new column
            ' means changing each overload.
            Dim strQuery As String = "INSERT INTO [kbScanned] ([ScannedID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD]) VALUES (@ScannedID, @ScannedDateTime, @ScannedData, @ScannedIsRFiD)"

            ' A fresh connection for each call, opened and released here, so the INSERT commits on
            ' its own as soon as it succeeds.
            Using scConnection As SqlConnection = New SqlConnection(g_strConnectionString)
                ' Open runs before any parameter is built, so connection problems are reported
                ' before the argument values are looked at.
                scConnection.Open

                Using cmdCommand As SqlCommand = New SqlCommand(strQuery, scConnection)

                    ' The caller's Guid goes straight into the key column. This overload does no
                    ' check of its own on the value.
                    cmdCommand.Parameters.Add("@ScannedID", SqlDbType.UniqueIdentifier).Value = guidScannedID

                    ' Same Nothing-to-DBNull rule as the generating overload. An empty date
                    ' becomes NULL; any other date must fit the DateTime range when the command
                    ' executes.
                    If dtScannedDateTime Is Nothing Then
                        cmdCommand.Parameters.Add("@ScannedDateTime", SqlDbType.DateTime).Value = System.DBNull.Value
                    Else
                        cmdCommand.Parameters.Add("@ScannedDateTime", SqlDbType.DateTime).Value = dtScannedDateTime
                    End If

                    ' Nothing becomes NULL, while an empty string is still stored as an empty
                    ' string.
                    If strScannedData Is Nothing Then
                        cmdCommand.Parameters.Add("@ScannedData", SqlDbType.NVarChar).Value = System.DBNull.Value
                    Else
                        cmdCommand.Parameters.Add("@ScannedData", SqlDbType.NVarChar).Value = strScannedData
                    End If

                    ' An absent flag becomes NULL; True and False map to bit 1 and bit 0.
                    If blnScannedIsRFiD Is Nothing Then
                        cmdCommand.Parameters.Add("@ScannedIsRFiD", SqlDbType.Bit).Value = System.DBNull.Value
                    Else
                        cmdCommand.Parameters.Add("@ScannedIsRFiD", SqlDbType.Bit).Value = blnScannedIsRFiD
                    End If

                    ' The row count is ignored, so the call reports success whenever the server
                    ' accepted the statement.
                    cmdCommand.ExecuteNonQuery()
                End Using

                ' Releases the connection to the pool before End Using. On the exception path,
                ' Dispose does the same.
                scConnection.Close()
            End Using

        Catch oEx As System.Threading.ThreadAbortException
            ' The abort is passed on untouched, so the thread keeps unwinding as the runtime
            ' intends.
            Throw
        Catch oEx As Exception
            ' The message names the method and the table and appends the inner message. The
            ' SqlException itself stays reachable through InnerException.
            Throw New System.ApplicationException("clsDbkbScanned.Insert: Error inserting record to table ""kbScanned"": " & oEx.Message, oEx)
        End Try

    End Sub
    #End Region

    #Region "Tables.kbScanned.Insert(SqlConnection, Nullable Of Date, String, Nullable Of Boolean) As System.Guid - Add new record to table"
    ''' <summary>
    ''' Runs on the caller's connection, which must already be open because ExecuteNonQuery does not
    ''' open it. The connection is neither closed nor disposed here. It must have no pending local
    ''' transaction; in that case use the SqlTransaction overload.
    ''' </summary>
    Friend Shared Function Insert(ByVal scConnection As SqlConnection, ByVal dtScannedDateTime As Nullable(Of DateTime), ByVal strScannedData As String, ByVal blnScannedIsRFiD As Nullable(Of Boolean)) As System.Guid
        ' No connection is opened or closed here. The caller's scConnection is used as it stands
        ' and its lifetime stays with the caller, so several calls can share one open connection.
        Try
            ' Same statement as the own-connection overloads. Without a transaction it commits as
            ' soon as it runs.
            Dim strQuery As String = "INSERT INTO [kbScanned] ([ScannedID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD]) VALUES (@ScannedID, @ScannedDateTime, @ScannedData, @ScannedIsRFiD)"

            Dim guidScannedID As System.Guid
            ' The key is made before the command exists, so it is ready to be bound and, after a
            ' successful INSERT, returned.
            guidScannedID = System.Guid.NewGuid()

            ' Only the command is disposed; the connection stays with the caller.
            Using cmdCommand As SqlCommand = New SqlCommand(strQuery, scConnection)

                ' Bound explicitly as UniqueIdentifier, as in the other Insert overloads.
                cmdCommand.Parameters.Add("@ScannedID", SqlDbType.UniqueIdentifier).Value = guidScannedID

                ' Nullable dates follow the same NULL rule as in the other Insert forms.
                If dtScannedDateTime Is Nothing Then
                    cmdCommand.Parameters.Add("@ScannedDateTime", SqlDbType.DateTime).Value = System.DBNull.Value
                Else
                    cmdCommand.Parameters.Add("@ScannedDateTime", SqlDbType.DateTime).Value = dtScannedDateTime
                End If

                ' Nothing stores NULL; every other string, empty ones included, is stored as text.
                If strScannedData Is Nothing Then
                    cmdCommand.Parameters.Add("@ScannedData", SqlDbType.NVarChar).Value = System.DBNull.Value
                Else
                    cmdCommand.Parameters.Add("@ScannedData", SqlDbType.NVarChar).Value = strScannedData
                End If

                ' A missing flag is stored as NULL.
                If blnScannedIsRFiD Is Nothing Then
                    cmdCommand.Parameters.Add("@ScannedIsRFiD", SqlDbType.Bit).Value = System.DBNull.Value
                Else
                    cmdCommand.Parameters.Add("@ScannedIsRFiD", SqlDbType.Bit).Value = blnScannedIsRFiD
                End If

                ' A closed scConnection makes this call throw InvalidOperationException, and
                ' SqlClient refuses the command if a local transaction is pending on it. Both
                ' cases come back wrapped in ApplicationException.
                cmdCommand.ExecuteNonQuery()
            End Using

            ' The ID is returned only when the INSERT succeeded; on failure the wrapped exception
            ' is thrown instead.
            Return guidScannedID

        Catch oEx As System.Threading.ThreadAbortException
            ' The abort passes through unwrapped.
            Throw
        Catch oEx As Exception
            ' The wrapped message matches the own-connection form's, so the text alone does not
            ' show which overload failed; the stack trace does.
            Throw New System.ApplicationException("clsDbkbScanned.Insert: Error inserting record to table ""kbScanned"": " & oEx.Message, oEx)
        End Try

    End Function

    #End Region

    #Region "Tables.kbScanned.Insert(SqlConnection, System.Guid, Nullable Of Date, String, Nullable Of Boolean) - Add new record to table"
    ''' <summary>
    ''' Caller-keyed insert on the caller's open connection, with the same ownership rules as the
    ''' overload above it.
    ''' </summary>
    Friend Shared Sub Insert(ByVal scConnection As SqlConnection, ByVal guidScannedID As System.Guid, ByVal dtScannedDateTime As Nullable(Of DateTime), ByVal strScannedData As String, ByVal blnScannedIsRFiD As Nullable(Of Boolean))
        ' Caller-keyed insert that leaves scConnection open and owned by the caller. Nothing is
        ' returned, and a normal return means the server accepted the row.
        Try
            ' Identical statement text to the other Insert overloads.
            Dim strQuery As String = "INSERT INTO [kbScanned] ([ScannedID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD]) VALUES (@ScannedID, @ScannedDateTime, @ScannedData, @ScannedIsRFiD)"

            ' Only this command is created and disposed; scConnection is used but not otherwise
            ' touched.
            Using cmdCommand As SqlCommand = New SqlCommand(strQuery, scConnection)

                ' The caller's key is bound as UniqueIdentifier.
                cmdCommand.Parameters.Add("@ScannedID", SqlDbType.UniqueIdentifier).Value = guidScannedID

                If dtScannedDateTime Is Nothing Then
                    cmdCommand.Parameters.Add("@ScannedDateTime", SqlDbType.DateTime).Value = System.DBNull.Value
                Else
                    cmdCommand.Parameters.Add("@ScannedDateTime", SqlDbType.DateTime).Value = dtScannedDateTime
                End If

                If strScannedData Is Nothing Then
                    cmdCommand.Parameters.Add("@ScannedData", SqlDbType.NVarChar).Value = System.DBNull.Value
                Else
                    cmdCommand.Parameters.Add("@ScannedData", SqlDbType.NVarChar).Value = strScannedData
                End If

                If blnScannedIsRFiD Is Nothing Then
                    cmdCommand.Parameters.Add("@ScannedIsRFiD", SqlDbType.Bit).Value = System.DBNull.Value
                Else
                    cmdCommand.Parameters.Add("@ScannedIsRFiD", SqlDbType.Bit).Value = blnScannedIsRFiD
                End If

                ' Throws InvalidOperationException when scConnection is closed. The Catch wraps
                ' that exception just as it wraps a SQL error.
                cmdCommand.ExecuteNonQuery()
            End Using

        Catch oEx As System.Threading.ThreadAbortException
            Throw
        Catch oEx As Exception
            ' Same wrapped message as the other Insert overloads.
            Throw New System.ApplicationException("clsDbkbScanned.Insert: Error inserting record to table ""kbScanned"": " & oEx.Message, oEx)
        End Try

    End Sub
    #End Region

    #Region "Tables.kbScanned.Insert(SqlConnection, SqlTransaction, Nullable Of Date, String, Nullable Of Boolean) As System.Guid - Add new record to table"
    ''' <summary>
    ''' The insert joins stTransaction, which must belong to scConnection. This method neither
    ''' commits nor rolls back, so after a failure the caller decides what happens to the
    ''' transaction.
    ''' </summary>
    Friend Shared Function Insert(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal dtScannedDateTime As Nullable(Of DateTime), ByVal strScannedData As String, ByVal blnScannedIsRFiD As Nullable(Of Boolean)) As System.Guid
        ' The key is generated here, the row is written inside stTransaction and the key is
        ' returned. A caller can therefore insert several related rows and then commit or roll
        ' them back together.
        Try
            ' Same statement as the other forms; only the command's transaction differs.
            Dim strQuery As String = "INSERT INTO [kbScanned] ([ScannedID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD]) VALUES (@ScannedID, @ScannedDateTime, @ScannedData, @ScannedIsRFiD)"

            Dim guidScannedID As System.Guid
            ' Generated before the command so it can be bound now and returned later.
            guidScannedID = System.Guid.NewGuid()

            ' The transaction must be handed to the command. SqlClient refuses a command on a
            ' connection with a pending local transaction unless the command's Transaction is that
            ' transaction.
            Using cmdCommand As SqlCommand = New SqlCommand(strQuery, scConnection, stTransaction)

                ' The key column receives the generated value as UniqueIdentifier.
                cmdCommand.Parameters.Add("@ScannedID", SqlDbType.UniqueIdentifier).Value = guidScannedID

                If dtScannedDateTime Is Nothing Then
                    cmdCommand.Parameters.Add("@ScannedDateTime", SqlDbType.DateTime).Value = System.DBNull.Value
                Else
                    cmdCommand.Parameters.Add("@ScannedDateTime", SqlDbType.DateTime).Value = dtScannedDateTime
                End If

                If strScannedData Is Nothing Then
                    cmdCommand.Parameters.Add("@ScannedData", SqlDbType.NVarChar).Value = System.DBNull.Value
                Else
                    cmdCommand.Parameters.Add("@ScannedData", SqlDbType.NVarChar).Value = strScannedData
                End If

                If blnScannedIsRFiD Is Nothing Then
                    cmdCommand.Parameters.Add("@ScannedIsRFiD", SqlDbType.Bit).Value = System.DBNull.Value
                Else
                    cmdCommand.Parameters.Add("@ScannedIsRFiD", SqlDbType.Bit).Value = blnScannedIsRFiD
                End If

                ' Runs inside stTransaction. The new row is visible on this connection, including
                ' to the SqlTransaction read overloads, but other connections see it only after
                ' the commit.
                cmdCommand.ExecuteNonQuery()
            End Using

            ' The returned ID is not durable until the caller commits stTransaction; a rollback
            ' removes the row, while the caller may still hold the ID.
            Return guidScannedID

        Catch oEx As System.Threading.ThreadAbortException
            Throw
        Catch oEx As Exception
            ' The transaction is left exactly as it was. After this exception the caller still has
            ' to commit or roll it back.
            Throw New System.ApplicationException("clsDbkbScanned.Insert: Error inserting record to table ""kbScanned"": " & oEx.Message, oEx)
        End Try

    End Function

    #End Region

    #Region "Tables.kbScanned.Insert(SqlConnection, SqlTransaction, System.Guid, Nullable Of Date, String, Nullable Of Boolean) - Add new record to table"
    ''' <summary>
    ''' Caller-keyed insert inside the caller's transaction. The row exists for other connections
    ''' only after the caller commits.
    ''' </summary>
    Friend Shared Sub Insert(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal guidScannedID As System.Guid, ByVal dtScannedDateTime As Nullable(Of DateTime), ByVal strScannedData As String, ByVal blnScannedIsRFiD As Nullable(Of Boolean))
        ' Caller-keyed insert inside stTransaction, with no return value. A rollback by the caller
        ' removes the row again.
        Try
            Dim strQuery As String = "INSERT INTO [kbScanned] ([ScannedID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD]) VALUES (@ScannedID, @ScannedDateTime, @ScannedData, @ScannedIsRFiD)"

            ' Passing stTransaction makes the command part of it. SqlClient refuses the command if
            ' the transaction belongs to another connection or has already finished.
            Using cmdCommand As SqlCommand = New SqlCommand(strQuery, scConnection, stTransaction)

                ' The caller's key, bound as UniqueIdentifier.
                cmdCommand.Parameters.Add("@ScannedID", SqlDbType.UniqueIdentifier).Value = guidScannedID

                If dtScannedDateTime Is Nothing Then
                    cmdCommand.Parameters.Add("@ScannedDateTime", SqlDbType.DateTime).Value = System.DBNull.Value
                Else
                    cmdCommand.Parameters.Add("@ScannedDateTime", SqlDbType.DateTime).Value = dtScannedDateTime
                End If

                If strScannedData Is Nothing Then
                    cmdCommand.Parameters.Add("@ScannedData", SqlDbType.NVarChar).Value = System.DBNull.Value
                Else
                    cmdCommand.Parameters.Add("@ScannedData", SqlDbType.NVarChar).Value = strScannedData
                End If

                If blnScannedIsRFiD Is Nothing Then
                    cmdCommand.Parameters.Add("@ScannedIsRFiD", SqlDbType.Bit).Value = System.DBNull.Value
                Else
                    cmdCommand.Parameters.Add("@ScannedIsRFiD", SqlDbType.Bit).Value = blnScannedIsRFiD
                End If

                ' Nothing is committed here; the row becomes durable only when the caller commits.
                cmdCommand.ExecuteNonQuery()
            End Using

        Catch oEx As System.Threading.ThreadAbortException
            Throw
        Catch oEx As Exception
            ' Same wrapped message as the other Insert overloads; the transaction stays in the
            ' caller's hands.
            Throw New System.ApplicationException("clsDbkbScanned.Insert: Error inserting record to table ""kbScanned"": " & oEx.Message, oEx)
        End Try

    End Sub
    #End Region

    #End Region

    #Region "Tables.kbScanned.Update - Update existing record in table"

    #Region "Tables.kbScanned.Update(System.Guid, Nullable Of Date, String, Nullable Of Boolean) - Update existing record in table"
    ''' <summary>
    ''' Writes all three data columns on every call, so an argument of Nothing sets that column to
    ''' NULL rather than keeping it. Use the SqlParameter overload to change only some columns. The
    ''' affected-row count is not checked, so an ID that matches no row changes nothing and raises
    ''' no error.
    ''' </summary>
    Friend Shared Sub Update(ByVal guidScannedID As System.Guid, ByVal dtScannedDateTime As Nullable(Of DateTime), ByVal strScannedData As String, ByVal blnScannedIsRFiD As Nullable(Of Boolean))
        ' The query text is fixed, so no caller string reaches the SQL; only parameter values
        ' change from call to call.
        Try
            ' The row is picked by ScannedID alone; every row carrying that ID receives the new
            ' values.
            Dim strQuery As String = "UPDATE [kbScanned] SET [ScannedDateTime] = @ScannedDateTime, [ScannedData] = @ScannedData, [ScannedIsRFiD] = @ScannedIsRFiD WHERE [ScannedID] = @ScannedID"

            ' Own connection and its own autocommit statement, so the change is committed as soon
            ' as ExecuteNonQuery returns.
            Using scConnection As SqlConnection = New SqlConnection(g_strConnectionString)
                ' Opening first means a connection failure is reported before any parameter is
                ' built.
                scConnection.Open

                ' The command exists only inside this block and is disposed before the connection.
                Using cmdCommand As SqlCommand = New SqlCommand(strQuery, scConnection)

                    ' The ID goes in as UniqueIdentifier for the WHERE clause; the three SET
                    ' values follow with the same Nothing-to-DBNull rule as Insert.
                    cmdCommand.Parameters.Add("@ScannedID", SqlDbType.UniqueIdentifier).Value = guidScannedID

                    ' A date of Nothing clears the column to NULL; it does not keep the old value.
                    If dtScannedDateTime Is Nothing Then
                        cmdCommand.Parameters.Add("@ScannedDateTime", SqlDbType.DateTime).Value = System.DBNull.Value
                    Else
                        cmdCommand.Parameters.Add("@ScannedDateTime", SqlDbType.DateTime).Value = dtScannedDateTime
                    End If

                    ' Nothing clears ScannedData to NULL, while an empty string sets it to empty
                    ' text.
                    If strScannedData Is Nothing Then
                        cmdCommand.Parameters.Add("@ScannedData", SqlDbType.NVarChar).Value = System.DBNull.Value
                    Else
                        cmdCommand.Parameters.Add("@ScannedData", SqlDbType.NVarChar).Value = strScannedData
                    End If

                    ' Nothing clears the flag to NULL instead of keeping the stored True or False.
                    If blnScannedIsRFiD Is Nothing Then
                        cmdCommand.Parameters.Add("@ScannedIsRFiD", SqlDbType.Bit).Value = System.DBNull.Value
                    Else
                        cmdCommand.Parameters.Add("@ScannedIsRFiD", SqlDbType.Bit).Value = blnScannedIsRFiD
                    End If

                    ' ExecuteNonQuery returns how many rows the WHERE clause matched, but the
                    ' value is not read. Zero matches and one match therefore look the same to the
                    ' caller.
                    cmdCommand.ExecuteNonQuery()
                End Using

                ' Hands the connection back to the pool. The Dispose at End Using covers the
                ' exception path.
                scConnection.Close()
            End Using

        Catch oEx As System.Threading.ThreadAbortException
            ' The abort passes through unwrapped.
            Throw
        Catch oEx As Exception
            ' The wrapped message names Update; the original error stays in InnerException.
            Throw New System.ApplicationException("clsDbkbScanned.Update: Error updating record in table ""kbScanned"": " & oEx.Message, oEx)
        End Try

    End Sub
    #End Region

    #Region "Tables.kbScanned.Update(System.Guid, ParamArray SqlParameter()) - Update existing record in table"
    Friend Shared Sub Update(ByVal guidScannedID As System.Guid, ByVal ParamArray aspParams() As SqlParameter)
        ' Assigned only after every parameter name has passed the '@' check.
        Dim strQuery As String
        ' Collects one "[Column] = @Column" assignment per parameter, in the order the caller
        ' passed them.
        Dim listQuery As New List(Of String)

        ' The name check throws inside this Try, so its ApplicationException is wrapped again with
        ' the Update prefix and ends up as InnerException.
        Try
            ' The loop validates and builds in one pass; each caller parameter adds exactly one
            ' SET assignment.
            For Each spParameter As SqlParameter In aspParams
                ' Without the '@' the built text would read "[ScannedData] = ScannedData", which
                ' assigns the column to itself. The name is rejected before any SQL is built, and
                ' the ApplicationException is wrapped by the Catch below.
                If Not spParameter.ParameterName.StartsWith("@") Then
                    ' Thrown before any SQL is assembled or any connection opened.
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
                End If
                ' The column name comes from the parameter name, not its value, and is only put in
                ' brackets. Every parameter name, minus its leading '@', must therefore be an
                ' exact kbScanned column name.
                listQuery.Add("[" & spParameter.ParameterName.TrimStart("@") & "] = " & spParameter.ParameterName)
            Next

            ' String.Join puts ", " between the assignments: two parameters give "SET
            ' [ScannedData] = @ScannedData, [ScannedIsRFiD] = @ScannedIsRFiD".
            strQuery = "UPDATE [kbScanned] SET " & String.Join(", ", listQuery.ToArray()) & " WHERE [ScannedID] = @ScannedID"

            ' Own connection, so the partial update commits as soon as it runs.
            Using scConnection As SqlConnection = New SqlConnection(g_strConnectionString)
                scConnection.Open

                ' The command text now holds one placeholder per caller parameter, plus @ScannedID
                ' in the WHERE clause.
                Using cmdCommand As SqlCommand = New SqlCommand(strQuery, scConnection)
                    ' The key is added before the caller's parameters, and its name must not
                    ' appear among them.
                    cmdCommand.Parameters.Add("@ScannedID", SqlDbType.UniqueIdentifier).Value = guidScannedID

                    ' The caller's SqlParameter objects are attached as they are, with their own
                    ' SqlDbType, size and Value. A SqlParameter can belong to only one command's
                    ' collection, so callers pass new instances on each call. A Value of Nothing
                    ' counts as not supplied; use DBNull.Value to write NULL.
                    cmdCommand.Parameters.AddRange(aspParams)
                    ' The affected-row count is unused, as in the full-row Update, so an unmatched
                    ' ID passes silently.
                    cmdCommand.ExecuteNonQuery()
                End Using

                ' Returns the connection to the pool; Dispose handles the exception path.
                scConnection.Close()
            End Using

        Catch oEx As System.Threading.ThreadAbortException
            Throw
        Catch oEx As Exception
            ' Name-check failures and SQL failures both arrive here and carry the same Update
            ' prefix.
            Throw New System.ApplicationException("clsDbkbScanned.Update: Error updating record in table ""kbScanned"": " & oEx.Message, oEx)
        End Try

    End Sub
    #End Region

    #Region "Tables.kbScanned.Update(SqlConnection, System.Guid, Nullable Of Date, String, Nullable Of Boolean) - Update existing record in table"
    ''' <summary>
    ''' Full-row update on the caller's open connection. As in the own-connection form, all three
    ''' columns are written and Nothing becomes NULL.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal guidScannedID As System.Guid, ByVal dtScannedDateTime As Nullable(Of DateTime), ByVal strScannedData As String, ByVal blnScannedIsRFiD As Nullable(Of Boolean))
        ' Same fixed statement as the own-connection form, but run on scConnection as the caller
        ' left it. The connection must be open, and it is neither opened nor closed here.
        Try
            ' Fixed text; only the parameter values vary between calls.
            Dim strQuery As String = "UPDATE [kbScanned] SET [ScannedDateTime] = @ScannedDateTime, [ScannedData] = @ScannedData, [ScannedIsRFiD] = @ScannedIsRFiD WHERE [ScannedID] = @ScannedID"

            ' Only the command is disposed; the connection stays with the caller.
            Using cmdCommand As SqlCommand = New SqlCommand(strQuery, scConnection)

                ' The key for the WHERE clause, typed as UniqueIdentifier.
                cmdCommand.Parameters.Add("@ScannedID", SqlDbType.UniqueIdentifier).Value = guidScannedID

                If dtScannedDateTime Is Nothing Then
                    cmdCommand.Parameters.Add("@ScannedDateTime", SqlDbType.DateTime).Value = System.DBNull.Value
                Else
                    cmdCommand.Parameters.Add("@ScannedDateTime", SqlDbType.DateTime).Value = dtScannedDateTime
                End If

                If strScannedData Is Nothing Then
                    cmdCommand.Parameters.Add("@ScannedData", SqlDbType.NVarChar).Value = System.DBNull.Value
                Else
                    cmdCommand.Parameters.Add("@ScannedData", SqlDbType.NVarChar).Value = strScannedData
                End If

                If blnScannedIsRFiD Is Nothing Then
                    cmdCommand.Parameters.Add("@ScannedIsRFiD", SqlDbType.Bit).Value = System.DBNull.Value
                Else
                    cmdCommand.Parameters.Add("@ScannedIsRFiD", SqlDbType.Bit).Value = blnScannedIsRFiD
                End If

                ' Throws if scConnection is closed or has a pending local transaction; the error
                ' is wrapped below.
                cmdCommand.ExecuteNonQuery()
            End Using

        Catch oEx As System.Threading.ThreadAbortException
            Throw
        Catch oEx As Exception
            ' Same Update prefix as the other overloads.
            Throw New System.ApplicationException("clsDbkbScanned.Update: Error updating record in table ""kbScanned"": " & oEx.Message, oEx)
        End Try

    End Sub
    #End Region

    #Region "Tables.kbScanned.Update(SqlConnection, System.Guid, ParamArray SqlParameter()) - Update existing record in table"
    ''' <summary>
    ''' Partial-column update on the caller's open connection, with the same naming rules as
    ''' Update(Guid, ParamArray).
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal guidScannedID As System.Guid, ByVal ParamArray aspParams() As SqlParameter)
        ' Built only after every name has passed.
        Dim strQuery As String
        ' Holds one "[Column] = @Column" entry per caller parameter.
        Dim listQuery As New List(Of String)

        ' The name check throws inside this Try and is wrapped with the Update prefix.
        Try
            ' Builds the SET list in the caller's order.
            For Each spParameter As SqlParameter In aspParams
                ' A name without '@' stops the method before the connection is used.
                If Not spParameter.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
                End If
                ' Same name-to-column step as in Update(Guid, ParamArray): "@ScannedIsRFiD"
                ' becomes "[ScannedIsRFiD] = @ScannedIsRFiD".
                listQuery.Add("[" & spParameter.ParameterName.TrimStart("@") & "] = " & spParameter.ParameterName)
            Next

            ' With only "@ScannedDateTime" passed, the text is "UPDATE [kbScanned] SET
            ' [ScannedDateTime] = @ScannedDateTime WHERE [ScannedID] = @ScannedID".
            strQuery = "UPDATE [kbScanned] SET " & String.Join(", ", listQuery.ToArray()) & " WHERE [ScannedID] = @ScannedID"

            ' Created on the caller's connection, which must already be open.
            Using cmdCommand As SqlCommand = New SqlCommand(strQuery, scConnection)
                ' The method binds the key itself; callers leave it out of aspParams.
                cmdCommand.Parameters.Add("@ScannedID", SqlDbType.UniqueIdentifier).Value = guidScannedID

                ' The caller's parameter objects join this command with their own types and
                ' values. A Value of Nothing counts as not supplied.
                cmdCommand.Parameters.AddRange(aspParams)
                ' The affected-row count is unused; an unknown key changes nothing and raises no
                ' error.
                cmdCommand.ExecuteNonQuery()
            End Using

        Catch oEx As System.Threading.ThreadAbortException
            Throw
        Catch oEx As Exception
            ' Name and SQL failures share this prefix.
            Throw New System.ApplicationException("clsDbkbScanned.Update: Error updating record in table ""kbScanned"": " & oEx.Message, oEx)
        End Try

    End Sub
    #End Region

    #Region "Tables.kbScanned.Update(SqlConnection, SqlTransaction, System.Guid, Nullable Of Date, String, Nullable Of Boolean) - Update existing record in table"
    ''' <summary>
    ''' Full-row update inside stTransaction. Other connections see the change only after the caller
    ''' commits.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal guidScannedID As System.Guid, ByVal dtScannedDateTime As Nullable(Of DateTime), ByVal strScannedData As String, ByVal blnScannedIsRFiD As Nullable(Of Boolean))
        ' Full-row update inside the caller's transaction. All three columns are written, and
        ' Nothing gives NULL.
        Try
            ' Fixed statement text, identical to the other full-row forms.
            Dim strQuery As String = "UPDATE [kbScanned] SET [ScannedDateTime] = @ScannedDateTime, [ScannedData] = @ScannedData, [ScannedIsRFiD] = @ScannedIsRFiD WHERE [ScannedID] = @ScannedID"

            ' The command joins stTransaction, which must belong to scConnection and still be
            ' active.
            Using cmdCommand As SqlCommand = New SqlCommand(strQuery, scConnection, stTransaction)

                ' The key, bound as UniqueIdentifier.
                cmdCommand.Parameters.Add("@ScannedID", SqlDbType.UniqueIdentifier).Value = guidScannedID

                If dtScannedDateTime Is Nothing Then
                    cmdCommand.Parameters.Add("@ScannedDateTime", SqlDbType.DateTime).Value = System.DBNull.Value
                Else
                    cmdCommand.Parameters.Add("@ScannedDateTime", SqlDbType.DateTime).Value = dtScannedDateTime
                End If

                If strScannedData Is Nothing Then
                    cmdCommand.Parameters.Add("@ScannedData", SqlDbType.NVarChar).Value = System.DBNull.Value
                Else
                    cmdCommand.Parameters.Add("@ScannedData", SqlDbType.NVarChar).Value = strScannedData
                End If

                If blnScannedIsRFiD Is Nothing Then
                    cmdCommand.Parameters.Add("@ScannedIsRFiD", SqlDbType.Bit).Value = System.DBNull.Value
                Else
                    cmdCommand.Parameters.Add("@ScannedIsRFiD", SqlDbType.Bit).Value = blnScannedIsRFiD
                End If

                ' Nothing is committed here; the caller decides the outcome.
                cmdCommand.ExecuteNonQuery()
            End Using

        Catch oEx As System.Threading.ThreadAbortException
            Throw
        Catch oEx As Exception
            ' After a failure the transaction's state is left for the caller to handle.
            Throw New System.ApplicationException("clsDbkbScanned.Update: Error updating record in table ""kbScanned"": " & oEx.Message, oEx)
        End Try

    End Sub
    #End Region

    #Region "Tables.kbScanned.Update(SqlConnection, SqlTransaction, System.Guid, ParamArray SqlParameter()) - Update existing record in table"
    ''' <summary>
    ''' Partial-column update inside stTransaction; only the named columns change, and only for this
    ''' transaction until it is committed.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal guidScannedID As System.Guid, ByVal ParamArray aspParams() As SqlParameter)
        ' Set after the loop has accepted every name.
        Dim strQuery As String
        ' The SET assignments, in the caller's order.
        Dim listQuery As New List(Of String)

        ' Name failures and SQL failures are both wrapped with the Update prefix.
        Try
            ' Validates and builds in one pass over the parameters.
            For Each spParameter As SqlParameter In aspParams
                If Not spParameter.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
                End If
                ' "@ScannedData" becomes "[ScannedData] = @ScannedData": the column comes from the
                ' name and the value from the parameter.
                listQuery.Add("[" & spParameter.ParameterName.TrimStart("@") & "] = " & spParameter.ParameterName)
            Next

            ' Same text shape as the other partial updates.
            strQuery = "UPDATE [kbScanned] SET " & String.Join(", ", listQuery.ToArray()) & " WHERE [ScannedID] = @ScannedID"

            ' The command is bound to stTransaction so it runs inside it.
            Using cmdCommand As SqlCommand = New SqlCommand(strQuery, scConnection, stTransaction)
                ' The method adds the key itself.
                cmdCommand.Parameters.Add("@ScannedID", SqlDbType.UniqueIdentifier).Value = guidScannedID

                ' The caller's objects are attached as they are, with their own SqlDbType and
                ' Value.
                cmdCommand.Parameters.AddRange(aspParams)
                ' The row count is unused. Other connections see the change only after the commit.
                cmdCommand.ExecuteNonQuery()
            End Using

        Catch oEx As System.Threading.ThreadAbortException
            Throw
        Catch oEx As Exception
            ' Same Update prefix as the other overloads.
            Throw New System.ApplicationException("clsDbkbScanned.Update: Error updating record in table ""kbScanned"": " & oEx.Message, oEx)
        End Try

    End Sub
    #End Region

    #End Region

    #Region "Tables.kbScanned.GetDataRow - Get single data row from table"

    #Region "Tables.kbScanned.GetDataRow() As DataRow - Get single data row from table"
    ''' <summary>
    ''' Returns the first row of an unfiltered SELECT without ORDER BY. SQL Server promises no row
    ''' order without ORDER BY, so which row comes back can change between calls. Returns Nothing
    ''' for an empty table.
    ''' </summary>
    Friend Shared Function GetDataRow() As DataRow
        ' Starts as Nothing and is set only when at least one row comes back, so an empty table
        ' returns Nothing.
        Dim drDataRow As DataRow = Nothing

        ' Failures in opening, querying and filling are all wrapped by the Catch below.
        Try
            ' No WHERE and no ORDER BY, so every row is fetched even though only the first is
            ' kept.
            Dim strQuery As String = "SELECT [ScannedID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD] FROM [kbScanned]"

            ' Own connection, opened here and released at End Using.
            Using scConnection As SqlConnection = New SqlConnection(g_strConnectionString)
                scConnection.Open

                ' This command has no parameters.
                Using cmdCommand As SqlCommand = New SqlCommand(strQuery, scConnection)

                    ' The adapter runs the command. Because the connection is already open, Fill
                    ' leaves it open for the Close below.
                    Using sdaSQLAdapter As SqlDataAdapter = New SqlDataAdapter(cmdCommand)

                        Using dtDatatable = New DataTable("kbScanned")
                            ' NULL columns come back as DBNull.Value, so readers test IsNull
                            ' before casting ScannedDateTime or ScannedIsRFiD.
                            sdaSQLAdapter.Fill(dtDatatable)
                            ' No matching row yields Nothing, not an exception; callers must test
                            ' for it.
                            If dtDatatable.Rows.Count > 0 Then
                                ' Rows(0) is whichever row the server sent first.
                                drDataRow = dtDatatable.Rows(0)
                            End If
                        End Using
                    End Using
                End Using

                ' Returns the connection to the pool; Dispose covers exceptions.
                scConnection.Close()
            End Using

        Catch oEx As System.Threading.ThreadAbortException
            ' The abort passes through unwrapped.
            Throw
        Catch oEx As Exception
            ' Wrapped with the GetDataRow prefix and the original as InnerException.
            Throw New System.ApplicationException("clsDbkbScanned.GetDataRow: Error retrieving data from table ""kbScanned"": " & oEx.Message, oEx)
        End Try

        ' Returned outside the Try, so the Nothing default applies when no row was found.
        Return drDataRow
    End Function
    #End Region

    #Region "Tables.kbScanned.GetDataRow(ParamArray SqlParameter()) As DataRow - Get single data row from table"
    Friend Shared Function GetDataRow(ByVal ParamArray aspParams() As SqlParameter) As DataRow
        ' Stays Nothing unless a row is found.
        Dim drDataRow As DataRow = Nothing

        ' Name-check and SQL failures both reach the Catch below.
        Try
            Dim strQuery As String
            Dim listQuery As New List(Of String)

            ' The base text; a WHERE clause is appended only when parameters are given.
            strQuery = "SELECT [ScannedID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD] FROM [kbScanned]"

            ' One condition per parameter, in the caller's order.
            For Each spParameter As SqlParameter In aspParams
                ' A name without '@' stops the method before any connection is opened.
                If Not spParameter.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
                End If
                ' A Value of DBNull.Value builds "= NULL", which is never true under SQL Server's
                ' default ANSI_NULLS setting, so NULL columns cannot be selected this way.
                listQuery.Add("[" & spParameter.ParameterName.Trim("@") & "] = " & spParameter.ParameterName)
            Next

            ' Conditions are joined with AND, so a row must match every parameter. Two parameters
            ' give "WHERE [ScannedData] = @ScannedData AND [ScannedIsRFiD] = @ScannedIsRFiD".
            If listQuery.Count > 0 Then
                ' VB's Join takes the array first and the separator second, the reverse of
                ' String.Join in the Update overloads.
                strQuery += " WHERE " & Join(listQuery.ToArray, " AND ")
            End If

            ' Own connection for this single query.
            Using scConnection As SqlConnection = New SqlConnection(g_strConnectionString)
                scConnection.Open

                ' The text now holds one placeholder per caller parameter.
                Using cmdCommand As SqlCommand = New SqlCommand(strQuery, scConnection)
                    ' The SqlParameter instances join this command's collection. Build new ones
                    ' for each call, as one instance cannot belong to two commands.
                    cmdCommand.Parameters.AddRange(aspParams)

                    ' The adapter runs the parameterised command.
                    Using sdaSQLAdapter As SqlDataAdapter = New SqlDataAdapter(cmdCommand)

                        Using dtDatatable = New DataTable("kbScanned")
                            ' Fill brings back every matching row; only the first is kept.
                            sdaSQLAdapter.Fill(dtDatatable)
                            ' Zero matches leave drDataRow as Nothing.
                            If dtDatatable.Rows.Count > 0 Then
                                ' With several matches, which row comes first is up to the server,
                                ' because there is no ORDER BY.
                                drDataRow = dtDatatable.Rows(0)
                            End If
                        End Using
                    End Using
                End Using

                ' Returns the connection to the pool; Dispose covers exceptions.
                scConnection.Close()
            End Using

        Catch oEx As System.Threading.ThreadAbortException
            Throw
        Catch oEx As Exception
            ' Wrapped with the GetDataRow prefix.
            Throw New System.ApplicationException("clsDbkbScanned.GetDataRow: Error retrieving data from table ""kbScanned"": " & oEx.Message, oEx)
        End Try

        ' Nothing when no row matched.
        Return drDataRow
    End Function
    #End Region

    #Region "Tables.kbScanned.GetDataRowLike(ParamArray SqlParameter()) As DataRow - Get single data row from table"
    ''' <summary>
    ''' Pattern variant of GetDataRow(ParamArray). The caller writes the wildcards into the String
    ''' value: "A12%" finds data starting with "A12", "%A12%" finds it anywhere, and "A12" alone
    ''' behaves as an exact match. '_' matches any one character and '[' opens a character class, so
    ''' the caller must escape literal ones.
    ''' </summary>
    Friend Shared Function GetDataRowLike(ByVal ParamArray aspParams() As SqlParameter) As DataRow
        ' Stays Nothing unless a row matches.
        Dim drDataRow As DataRow = Nothing

        ' Name and SQL failures are wrapped below.
        Try
            Dim strQuery As String
            Dim listQuery As New List(Of String)

            ' The base query; conditions are appended only when parameters exist.
            strQuery = "SELECT [ScannedID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD] FROM [kbScanned]"

            ' Each parameter yields one condition, LIKE or "=", chosen by the type of its Value.
            For Each spParameter As SqlParameter In aspParams
                ' A rejected name stops the method before the connection opens.
                If Not spParameter.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
                End If
                ' Only values whose runtime type is String get LIKE. Guid, Date, Boolean and
                ' DBNull values use "=". The choice follows Value, not SqlDbType, so an NVarChar
                ' parameter holding a non-String value is compared with "=".
                If TypeOf spParameter.Value Is String Then
                    ' The Value is the pattern. For example, "%12" matches text ending in "12",
                    ' and "_12" matches any three-character text ending in "12".
                    listQuery.Add("[" & spParameter.ParameterName.Trim("@") & "] LIKE " & spParameter.ParameterName)
                Else
                    ' Values that are not strings, DBNull.Value included, are compared with "=".
                    listQuery.Add("[" & spParameter.ParameterName.Trim("@") & "] = " & spParameter.ParameterName)
                End If
            Next

            ' With no parameters there is no WHERE clause, and the first row of the whole table is
            ' returned.
            If listQuery.Count > 0 Then
                ' With mixed types the clauses are still joined by AND. For example,
                ' "@ScannedData" = "A%" and "@ScannedIsRFiD" = True give "WHERE [ScannedData] LIKE
                ' @ScannedData AND [ScannedIsRFiD] = @ScannedIsRFiD".
                strQuery += " WHERE " & Join(listQuery.ToArray, " AND ")
            End If

            ' Own connection for this query.
            Using scConnection As SqlConnection = New SqlConnection(g_strConnectionString)
                scConnection.Open

                Using cmdCommand As SqlCommand = New SqlCommand(strQuery, scConnection)
                    ' The caller's parameters are bound; their names must match the placeholders
                    ' just built.
                    cmdCommand.Parameters.AddRange(aspParams)

                    Using sdaSQLAdapter As SqlDataAdapter = New SqlDataAdapter(cmdCommand)

                        Using dtDatatable = New DataTable("kbScanned")
                            ' All matching rows are fetched.
                            sdaSQLAdapter.Fill(dtDatatable)
                            If dtDatatable.Rows.Count > 0 Then
                                ' The first matching row in server order, since there is no ORDER
                                ' BY.
                                drDataRow = dtDatatable.Rows(0)
                            End If
                        End Using
                    End Using
                End Using

                scConnection.Close()
            End Using

        Catch oEx As System.Threading.ThreadAbortException
            Throw
        Catch oEx As Exception
            ' The prefix reads GetDataRow, not GetDataRowLike; the stack trace tells the two
            ' apart.
            Throw New System.ApplicationException("clsDbkbScanned.GetDataRow: Error retrieving data from table ""kbScanned"": " & oEx.Message, oEx)
        End Try

        ' Nothing when no row matched.
        Return drDataRow
    End Function
    #End Region

    #Region "Tables.kbScanned.GetDataRow(Guid) As DataRow - Get single data row from table"
    ''' <summary>
    ''' Lookup by key; AddWithValue infers UniqueIdentifier from the Guid. Returns Nothing when no
    ''' row has this ID.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal guidScannedID As Guid) As DataRow
        ' Stays Nothing when the key matches no row.
        Dim drDataRow As DataRow = Nothing

        Try
            ' Fixed text with one placeholder, so no caller string reaches the SQL.
            Dim strQuery As String = "SELECT [ScannedID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD] FROM [kbScanned] WHERE [ScannedID] = @ScannedID"

            Using scConnection As SqlConnection = New SqlConnection(g_strConnectionString)
                scConnection.Open

                Using cmdCommand As SqlCommand = New SqlCommand(strQuery, scConnection)
                    ' Bound with AddWithValue; the Guid's type sets the parameter type.
                    cmdCommand.Parameters.AddWithValue("@ScannedID", guidScannedID)
                    Using sdaSQLAdapter As SqlDataAdapter = New SqlDataAdapter(cmdCommand)

                        Using dtDatatable = New DataTable("kbScanned")
                            ' Fills every row that carries the key.
                            sdaSQLAdapter.Fill(dtDatatable)
                            ' Zero rows leave the result as Nothing.
                            If dtDatatable.Rows.Count > 0 Then
                                drDataRow = dtDatatable.Rows(0)
                            End If
                        End Using
                    End Using
                End Using

                scConnection.Close()
            End Using

        Catch oEx As System.Threading.ThreadAbortException
            Throw
        Catch oEx As Exception
            ' Same prefix as the other GetDataRow overloads.
            Throw New System.ApplicationException("clsDbkbScanned.GetDataRow: Error retrieving data from table ""kbScanned"": " & oEx.Message, oEx)
        End Try

        ' Nothing for an unknown key.
        Return drDataRow
    End Function
    #End Region

    #End Region

    #Region "Tables.kbScanned.GetDataTable - Get data table from table"

    #Region "Tables.kbScanned.GetDataTable() As DataTable - Get datatable from table"
    ''' <summary>
    ''' Reads the whole table into a new DataTable named "kbScanned". No rows gives an empty table,
    ''' and since every failure throws, the return value is never Nothing. The table is
    ''' disconnected, so editing it does not change the database.
    ''' </summary>
    Friend Shared Function GetDataTable() As DataTable
        ' Assigned inside the Try. A failure throws before the Return, so the Return only ever
        ' sees a filled table.
        Dim dtDatatable As DataTable

        ' Open, query and fill failures are all wrapped below.
        Try
            ' Every row, unfiltered and unsorted; the row order is whatever the server chooses.
            Dim strQuery As String = "SELECT [ScannedID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD] FROM [kbScanned]"

            Using scConnection As SqlConnection = New SqlConnection(g_strConnectionString)
                scConnection.Open

                Using cmdCommand As SqlCommand = New SqlCommand(strQuery, scConnection)

                    Using sdaSQLAdapter As SqlDataAdapter = New SqlDataAdapter(cmdCommand)

                        ' The table's name, "kbScanned", matches the name the DataSet methods give
                        ' their table.
                        dtDatatable = New DataTable("kbScanned")
                        ' Fill maps bit to Boolean and datetime to DateTime; NULL cells hold
                        ' DBNull.Value.
                        sdaSQLAdapter.Fill(dtDatatable)
                    End Using
                End Using

                ' Returns the connection to the pool; the table stays filled after the connection
                ' closes.
                scConnection.Close()
            End Using

        Catch oEx As System.Threading.ThreadAbortException
            Throw
        Catch oEx As Exception
            ' Wrapped with the GetDataTable prefix.
            Throw New System.ApplicationException("clsDbkbScanned.GetDataTable: Error retrieving data from table ""kbScanned"": " & oEx.Message, oEx)
        End Try

        ' Returns the filled, disconnected table.
        Return dtDatatable
    End Function
    #End Region

    #Region "Tables.kbScanned.GetDataTable(String) As DataTable - Get datatable from table"
    ''' <summary>
    ''' Returns every row, ordered by strOrderBy once CheckOrderBy accepts it; for example
    ''' "ScannedDateTime DESC" puts the newest scans first.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String) As DataTable
        ' Assigned after a successful Fill.
        Dim dtDatatable As DataTable

        Try
            ' The sort text is checked while the query string is built, before the connection
            ' opens, so a rejected expression costs no database round trip.
            Dim strQuery As String = "SELECT [ScannedID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD] FROM [kbScanned] ORDER BY " & CheckOrderBy(strOrderBy)

            ' Opened only after CheckOrderBy has accepted the sort text.
            Using scConnection As SqlConnection = New SqlConnection(g_strConnectionString)
                scConnection.Open

                Using cmdCommand As SqlCommand = New SqlCommand(strQuery, scConnection)

                    Using sdaSQLAdapter As SqlDataAdapter = New SqlDataAdapter(cmdCommand)

                        dtDatatable = New DataTable("kbScanned")
                        ' The rows arrive in the order the ORDER BY sets, and the DataTable keeps
                        ' that order.
                        sdaSQLAdapter.Fill(dtDatatable)
                    End Using
                End Using

                scConnection.Close()
            End Using

        Catch oEx As System.Threading.ThreadAbortException
            Throw
        Catch oEx As Exception
            ' Rejected sort text and SQL errors both carry this prefix, with the cause as
            ' InnerException.
            Throw New System.ApplicationException("clsDbkbScanned.GetDataTable: Error retrieving data from table ""kbScanned"": " & oEx.Message, oEx)
        End Try

        ' A sorted, disconnected table.
        Return dtDatatable
    End Function
    #End Region

    #Region "Tables.kbScanned.GetDataTable(ParamArray SqlParameter()) As DataTable - Get datatable from table"
    ''' <summary>
    ''' Exact-match filter returned as a table, with the same rules as GetDataRow(ParamArray). With
    ''' no parameters, every row is returned.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal ParamArray aspParams() As SqlParameter) As DataTable
        ' Assigned after Fill.
        Dim dtDatatable As DataTable

        Try
            ' Built from the base text plus an optional WHERE clause.
            Dim strQuery As String
            Dim listQuery As New List(Of String)

            strQuery = "SELECT [ScannedID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD] FROM [kbScanned]"

            ' One exact-match condition per parameter, in the caller's order.
            For Each spParameter As SqlParameter In aspParams
                If Not spParameter.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
                End If
                ' For example, "@ScannedIsRFiD" with Value True becomes "[ScannedIsRFiD] =
                ' @ScannedIsRFiD" and matches rows holding bit 1.
                listQuery.Add("[" & spParameter.ParameterName.Trim("@") & "] = " & spParameter.ParameterName)
            Next

            ' Without parameters the WHERE clause is left out and the whole table is returned.
            If listQuery.Count > 0 Then
                ' The conditions are combined with AND, so each extra parameter narrows the
                ' result.
                strQuery += " WHERE " & Join(listQuery.ToArray, " AND ")
            End If

            Using scConnection As SqlConnection = New SqlConnection(g_strConnectionString)
                scConnection.Open

                Using cmdCommand As SqlCommand = New SqlCommand(strQuery, scConnection)
                    ' The parameters are bound after the WHERE text is built, and the names in
                    ' both must match exactly.
                    cmdCommand.Parameters.AddRange(aspParams)
                    Using sdaSQLAdapter As SqlDataAdapter = New SqlDataAdapter(cmdCommand)

                        dtDatatable = New DataTable("kbScanned")
                        ' All matching rows are kept. An empty result gives an empty table, not
                        ' Nothing.
                        sdaSQLAdapter.Fill(dtDatatable)
                    End Using
                End Using

                scConnection.Close()
            End Using

        Catch oEx As System.Threading.ThreadAbortException
            Throw
        Catch oEx As Exception
            ' Name and SQL failures share this prefix.
            Throw New System.ApplicationException("clsDbkbScanned.GetDataTable: Error retrieving data from table ""kbScanned"": " & oEx.Message, oEx)
        End Try

        ' The filtered table, which may be empty.
        Return dtDatatable
    End Function
    #End Region

    #Region "Tables.kbScanned.GetDataTable(String, ParamArray SqlParameter()) As DataTable - Get datatable from table"
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter) As DataTable
        ' Assigned after Fill.
        Dim dtDatatable As DataTable

        Try
            Dim strQuery As String
            Dim listQuery As New List(Of String)

            strQuery = "SELECT [ScannedID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD] FROM [kbScanned]"

            ' The filter names are validated one by one before the sort text is looked at.
            For Each spParameter As SqlParameter In aspParams
                If Not spParameter.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
                End If
                ' One exact-match condition for each parameter.
                listQuery.Add("[" & spParameter.ParameterName.Trim("@") & "] = " & spParameter.ParameterName)
            Next

            ' WHERE appears only when parameters exist; ORDER BY is added either way.
            If listQuery.Count > 0 Then
                strQuery += " WHERE " & Join(listQuery.ToArray, " AND ")
            End If

            ' The sort check runs after the filter loop, so a bad parameter name is reported
            ' before a bad sort expression.
            strQuery += " ORDER BY " + CheckOrderBy(strOrderBy)

            Using scConnection As SqlConnection = New SqlConnection(g_strConnectionString)
                scConnection.Open

                ' The command is built on the full text, filter and sort included.
                Using cmdCommand As SqlCommand = New SqlCommand(strQuery, scConnection)
                    ' The caller's parameters are bound to the placeholders built above.
                    cmdCommand.Parameters.AddRange(aspParams)
                    Using sdaSQLAdapter As SqlDataAdapter = New SqlDataAdapter(cmdCommand)

                        dtDatatable = New DataTable("kbScanned")
                        ' The rows arrive in the requested order.
                        sdaSQLAdapter.Fill(dtDatatable)
                    End Using
                End Using

                scConnection.Close()
            End Using

        Catch oEx As System.Threading.ThreadAbortException
            Throw
        Catch oEx As Exception
            ' Covers name, sort-text and SQL failures alike.
            Throw New System.ApplicationException("clsDbkbScanned.GetDataTable: Error retrieving data from table ""kbScanned"": " & oEx.Message, oEx)
        End Try

        ' The sorted, filtered table.
        Return dtDatatable
    End Function
    #End Region

    #Region "Tables.kbScanned.GetDataTableLike(ParamArray SqlParameter()) As DataTable - Get datatable from table"
    ''' <summary>
    ''' Pattern filter as a table: String values use LIKE with caller-supplied wildcards, and all
    ''' other values use "=".
    ''' </summary>
    Friend Shared Function GetDataTableLike(ByVal ParamArray aspParams() As SqlParameter) As DataTable
        ' Assigned after Fill.
        Dim dtDatatable As DataTable

        Try
            Dim strQuery As String
            Dim listQuery As New List(Of String)

            strQuery = "SELECT [ScannedID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD] FROM [kbScanned]"

            ' One condition per parameter.
            For Each spParameter As SqlParameter In aspParams
                If Not spParameter.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
                End If
                ' The choice is made per parameter, so one call can mix LIKE and "=" conditions.
                If TypeOf spParameter.Value Is String Then
                    ' For example, "%A12%" finds "A12" anywhere in the column.
                    listQuery.Add("[" & spParameter.ParameterName.Trim("@") & "] LIKE " & spParameter.ParameterName)
                Else
                    ' Values that are not strings are compared exactly.
                    listQuery.Add("[" & spParameter.ParameterName.Trim("@") & "] = " & spParameter.ParameterName)
                End If
            Next

            ' No parameters means every row is returned.
            If listQuery.Count > 0 Then
                strQuery += " WHERE " & Join(listQuery.ToArray, " AND ")
            End If

            Using scConnection As SqlConnection = New SqlConnection(g_strConnectionString)
                scConnection.Open

                Using cmdCommand As SqlCommand = New SqlCommand(strQuery, scConnection)
                    ' The parameters are bound after the text is built.
                    cmdCommand.Parameters.AddRange(aspParams)
                    Using sdaSQLAdapter As SqlDataAdapter = New SqlDataAdapter(cmdCommand)

                        dtDatatable = New DataTable("kbScanned")
                        ' Every matching row is kept; no match gives an empty table.
                        sdaSQLAdapter.Fill(dtDatatable)
                    End Using
                End Using

                scConnection.Close()
            End Using

        Catch oEx As System.Threading.ThreadAbortException
            Throw
        Catch oEx As Exception
            ' The GetDataTable prefix is shared with the exact-match forms.
            Throw New System.ApplicationException("clsDbkbScanned.GetDataTable: Error retrieving data from table ""kbScanned"": " & oEx.Message, oEx)
        End Try

        ' The filtered table.
        Return dtDatatable
    End Function
    #End Region

    #Region "Tables.kbScanned.GetDataTableLike(String, ParamArray SqlParameter()) As DataTable - Get datatable from table"
    ''' <summary>
    ''' Pattern filter plus sort; the sort text passes CheckOrderBy after all filter names have been
    ''' accepted.
    ''' </summary>
    Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter) As DataTable
        ' Assigned after Fill.
        Dim dtDatatable As DataTable

        Try
            Dim strQuery As String
            Dim listQuery As New List(Of String)

            strQuery = "SELECT [ScannedID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD] FROM [kbScanned]"

            ' The names are checked before the sort text.
            For Each spParameter As SqlParameter In aspParams
                If Not spParameter.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
                End If
                ' LIKE for String values, "=" for all others.
                If TypeOf spParameter.Value Is String Then
                    listQuery.Add("[" & spParameter.ParameterName.Trim("@") & "] LIKE " & spParameter.ParameterName)
                Else
                    listQuery.Add("[" & spParameter.ParameterName.Trim("@") & "] = " & spParameter.ParameterName)
                End If
            Next

            If listQuery.Count > 0 Then
                strQuery += " WHERE " & Join(listQuery.ToArray, " AND ")
            End If

            ' Appended after the WHERE clause, as SQL requires, and checked only once every filter
            ' name has passed.
            strQuery += " ORDER BY " + CheckOrderBy(strOrderBy)

            Using scConnection As SqlConnection = New SqlConnection(g_strConnectionString)
                scConnection.Open

                Using cmdCommand As SqlCommand = New SqlCommand(strQuery, scConnection)
                    ' The caller's parameters are bound.
                    cmdCommand.Parameters.AddRange(aspParams)
                    Using sdaSQLAdapter As SqlDataAdapter = New SqlDataAdapter(cmdCommand)

                        dtDatatable = New DataTable("kbScanned")
                        ' The rows arrive in the requested order.
                        sdaSQLAdapter.Fill(dtDatatable)
                    End Using
                End Using

                scConnection.Close()
            End Using

        Catch oEx As System.Threading.ThreadAbortException
            Throw
        Catch oEx As Exception
            ' Name, sort and SQL failures share this prefix.
            Throw New System.ApplicationException("clsDbkbScanned.GetDataTable: Error retrieving data from table ""kbScanned"": " & oEx.Message, oEx)
        End Try

        Return dtDatatable
    End Function
    #End Region

    #Region "Tables.kbScanned.GetDataTable(Guid) As DataTable - Get datatable from table"
    ''' <summary>
    ''' The rows whose ScannedID equals the key, as a table; empty when the key is absent.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal guidScannedID As Guid) As DataTable
        ' Assigned after Fill.
        Dim dtDatatable As DataTable

        Try
            ' Fixed text with a single placeholder.
            Dim strQuery As String = "SELECT [ScannedID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD] FROM [kbScanned] WHERE [ScannedID] = @ScannedID"

            Using scConnection As SqlConnection = New SqlConnection(g_strConnectionString)
                scConnection.Open

                Using cmdCommand As SqlCommand = New SqlCommand(strQuery, scConnection)
                    ' AddWithValue sends the Guid as UniqueIdentifier.
                    cmdCommand.Parameters.AddWithValue("@ScannedID", guidScannedID)
                    Using sdaSQLAdapter As SqlDataAdapter = New SqlDataAdapter(cmdCommand)

                        dtDatatable = New DataTable("kbScanned")
                        ' Zero matches give an empty table.
                        sdaSQLAdapter.Fill(dtDatatable)
                    End Using
                End Using

                scConnection.Close()
            End Using

        Catch oEx As System.Threading.ThreadAbortException
            Throw
        Catch oEx As Exception
            Throw New System.ApplicationException("clsDbkbScanned.GetDataTable: Error retrieving data from table ""kbScanned"": " & oEx.Message, oEx)
        End Try

        ' The result is never Nothing on return.
        Return dtDatatable
    End Function
    #End Region

    #Region "Tables.kbScanned.GetDataTable(String, Guid) As DataTable - Get datatable from table"
    ''' <summary>
    ''' Key lookup with sort. The ORDER BY only changes the result when several rows share the ID.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal guidScannedID As Guid) As DataTable
        ' Assigned after Fill.
        Dim dtDatatable As DataTable

        Try
            ' The sort text is checked while this string is assembled, before any connection is
            ' made.
            Dim strQuery As String = "SELECT [ScannedID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD] FROM [kbScanned] WHERE [ScannedID] = @ScannedID ORDER BY " & CheckOrderBy(strOrderBy)

            Using scConnection As SqlConnection = New SqlConnection(g_strConnectionString)
                scConnection.Open

                Using cmdCommand As SqlCommand = New SqlCommand(strQuery, scConnection)
                    ' The key is bound after the text, including the checked sort, is fixed.
                    cmdCommand.Parameters.AddWithValue("@ScannedID", guidScannedID)
                    Using sdaSQLAdapter As SqlDataAdapter = New SqlDataAdapter(cmdCommand)

                        dtDatatable = New DataTable("kbScanned")
                        ' The rows arrive sorted.
                        sdaSQLAdapter.Fill(dtDatatable)
                    End Using
                End Using

                scConnection.Close()
            End Using

        Catch oEx As System.Threading.ThreadAbortException
            Throw
        Catch oEx As Exception
            ' Rejected sort text is wrapped here as well.
            Throw New System.ApplicationException("clsDbkbScanned.GetDataTable: Error retrieving data from table ""kbScanned"": " & oEx.Message, oEx)
        End Try

        Return dtDatatable
    End Function
    #End Region

    #End Region

    #Region "Tables.kbScanned.GetDataSet - Get DataSet from table"

    #Region "Tables.kbScanned.GetDataSet() As DataSet - Get DataSet from table"
    ''' <summary>
    ''' Whole table as a DataSet holding one DataTable named "kbScanned"; read it through
    ''' Tables("kbScanned") or Tables(0).
    ''' </summary>
    Friend Shared Function GetDataSet() As DataSet
        ' Assigned after Fill.
        Dim dsDataset As DataSet

        Try
            ' Every row, with no filter and no order.
            Dim strQuery As String = "SELECT [ScannedID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD] FROM [kbScanned]"

            Using scConnection As SqlConnection = New SqlConnection(g_strConnectionString)
                scConnection.Open

                Using cmdCommand As SqlCommand = New SqlCommand(strQuery, scConnection)

                    Using sdaSQLAdapter As SqlDataAdapter = New SqlDataAdapter(cmdCommand)

                        ' A new, empty DataSet on each call, owned by the caller afterwards.
                        dsDataset = New DataSet()
                        ' The name given to Fill becomes the table's name inside the DataSet, and
                        ' that table is present even when no rows came back.
                        sdaSQLAdapter.Fill(dsDataset, "kbScanned")

                    End Using
                End Using

                ' Returns the connection to the pool; the DataSet stays filled.
                scConnection.Close()
            End Using

        Catch oEx As System.Threading.ThreadAbortException
            Throw
        Catch oEx As Exception
            ' Wrapped with the GetDataSet prefix.
            Throw New System.ApplicationException("clsDbkbScanned.GetDataSet: Error retrieving data from table ""kbScanned"": " & oEx.Message, oEx)
        End Try

        ' A DataSet holding one table.
        Return dsDataset
    End Function
    #End Region

    #Region "Tables.kbScanned.GetDataSet(String) As DataSet - Get DataSet from table"
    ''' <summary>
    ''' DataSet form of GetDataTableSort(String); the sort text is checked before the connection
    ''' opens.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String) As DataSet
        ' Assigned after Fill.
        Dim dsDataset As DataSet

        Try
            ' CheckOrderBy runs while this string is built.
            Dim strQuery As String = "SELECT [ScannedID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD] FROM [kbScanned] ORDER BY " & CheckOrderBy(strOrderBy)

            Using scConnection As SqlConnection = New SqlConnection(g_strConnectionString)
                scConnection.Open

                Using cmdCommand As SqlCommand = New SqlCommand(strQuery, scConnection)

                    Using sdaSQLAdapter As SqlDataAdapter = New SqlDataAdapter(cmdCommand)

                        ' A new DataSet on each call.
                        dsDataset = New DataSet()
                        ' The "kbScanned" table holds the rows in the requested order.
                        sdaSQLAdapter.Fill(dsDataset, "kbScanned")

                    End Using
                End Using

                scConnection.Close()
            End Using

        Catch oEx As System.Threading.ThreadAbortException
            Throw
        Catch oEx As Exception
            ' Sort and SQL failures share this prefix.
            Throw New System.ApplicationException("clsDbkbScanned.GetDataSet: Error retrieving data from table ""kbScanned"": " & oEx.Message, oEx)
        End Try

        Return dsDataset
    End Function
    #End Region

    #Region "Tables.kbScanned.GetDataSet(ParamArray SqlParameter()) As DataSet - Get DataSet from table"
    ''' <summary>
    ''' DataSet form of GetDataTable(ParamArray), with AND-joined exact matches and no WHERE clause
    ''' when no parameters are given.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal ParamArray aspParams() As SqlParameter) As DataSet
        ' Assigned after Fill.
        Dim dsDataset As DataSet

        Try
            Dim strQuery As String
            Dim listQuery As New List(Of String)

            strQuery = "SELECT [ScannedID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD] FROM [kbScanned]"

            ' One exact condition per parameter.
            For Each spParameter As SqlParameter In aspParams
                If Not spParameter.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
                End If
                ' The column comes from the name, the value from the parameter.
                listQuery.Add("[" & spParameter.ParameterName.Trim("@") & "] = " & spParameter.ParameterName)
            Next

            ' Without parameters, there is no WHERE clause.
            If listQuery.Count > 0 Then
                strQuery += " WHERE " & Join(listQuery.ToArray, " AND ")
            End If

            Using scConnection As SqlConnection = New SqlConnection(g_strConnectionString)
                scConnection.Open

                Using cmdCommand As SqlCommand = New SqlCommand(strQuery, scConnection)
                    ' Bound after the text is fixed.
                    cmdCommand.Parameters.AddRange(aspParams)

                    Using sdaSQLAdapter As SqlDataAdapter = New SqlDataAdapter(cmdCommand)

                        dsDataset = New DataSet()
                        ' The table is created even when nothing matches.
                        sdaSQLAdapter.Fill(dsDataset, "kbScanned")

                    End Using
                End Using

                scConnection.Close()
            End Using

        Catch oEx As System.Threading.ThreadAbortException
            Throw
        Catch oEx As Exception
            ' Name and SQL failures share this prefix.
            Throw New System.ApplicationException("clsDbkbScanned.GetDataSet: Error retrieving data from table ""kbScanned"": " & oEx.Message, oEx)
        End Try

        ' A DataSet with one table, which may be empty.
        Return dsDataset
    End Function
    #End Region

    #Region "Tables.kbScanned.GetDataSet(String, ParamArray SqlParameter()) As DataSet - Get DataSet from table"
    ''' <summary>
    ''' DataSet with exact filter and sort; filter names are checked first, then the sort text.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter) As DataSet
        ' Assigned after Fill.
        Dim dsDataset As DataSet

        Try
            Dim strQuery As String
            Dim listQuery As New List(Of String)

            strQuery = "SELECT [ScannedID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD] FROM [kbScanned]"

            ' The names are checked first.
            For Each spParameter As SqlParameter In aspParams
                If Not spParameter.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
                End If
                listQuery.Add("[" & spParameter.ParameterName.Trim("@") & "] = " & spParameter.ParameterName)
            Next

            If listQuery.Count > 0 Then
                strQuery += " WHERE " & Join(listQuery.ToArray, " AND ")
            End If

            ' ORDER BY follows WHERE and is checked last.
            strQuery += " ORDER BY " + CheckOrderBy(strOrderBy)

            Using scConnection As SqlConnection = New SqlConnection(g_strConnectionString)
                scConnection.Open

                Using cmdCommand As SqlCommand = New SqlCommand(strQuery, scConnection)
                    ' The parameters are bound.
                    cmdCommand.Parameters.AddRange(aspParams)

                    Using sdaSQLAdapter As SqlDataAdapter = New SqlDataAdapter(cmdCommand)

                        dsDataset = New DataSet()
                        ' The table holds the rows in the requested order.
                        sdaSQLAdapter.Fill(dsDataset, "kbScanned")

                    End Using
                End Using

                scConnection.Close()
            End Using

        Catch oEx As System.Threading.ThreadAbortException
            Throw
        Catch oEx As Exception
            Throw New System.ApplicationException("clsDbkbScanned.GetDataSet: Error retrieving data from table ""kbScanned"": " & oEx.Message, oEx)
        End Try

        Return dsDataset
    End Function
    #End Region

    #Region "Tables.kbScanned.GetDataSetLike(ParamArray SqlParameter()) As DataSet - Get DataSet from table"
    ''' <summary>
    ''' DataSet with LIKE for String values and "=" for all other values.
    ''' </summary>
    Friend Shared Function GetDataSetLike(ByVal ParamArray aspParams() As SqlParameter) As DataSet
        ' Assigned after Fill.
        Dim dsDataset As DataSet

        Try
            Dim strQuery As String
            Dim listQuery As New List(Of String)

            strQuery = "SELECT [ScannedID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD] FROM [kbScanned]"

            For Each spParameter As SqlParameter In aspParams
                If Not spParameter.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
                End If
                ' The type of Value decides between LIKE and "=".
                If TypeOf spParameter.Value Is String Then
                    ' The caller supplies the wildcards inside the value.
                    listQuery.Add("[" & spParameter.ParameterName.Trim("@") & "] LIKE " & spParameter.ParameterName)
                Else
                    ' Exact comparison for values that are not strings.
                    listQuery.Add("[" & spParameter.ParameterName.Trim("@") & "] = " & spParameter.ParameterName)
                End If
            Next

            If listQuery.Count > 0 Then
                strQuery += " WHERE " & Join(listQuery.ToArray, " AND ")
            End If

            Using scConnection As SqlConnection = New SqlConnection(g_strConnectionString)
                scConnection.Open

                Using cmdCommand As SqlCommand = New SqlCommand(strQuery, scConnection)
                    ' The parameters are bound.
                    cmdCommand.Parameters.AddRange(aspParams)

                    Using sdaSQLAdapter As SqlDataAdapter = New SqlDataAdapter(cmdCommand)

                        dsDataset = New DataSet()
                        ' The table is present even when no row matched.
                        sdaSQLAdapter.Fill(dsDataset, "kbScanned")

                    End Using
                End Using

                scConnection.Close()
            End Using

        Catch oEx As System.Threading.ThreadAbortException
            Throw
        Catch oEx As Exception
            Throw New System.ApplicationException("clsDbkbScanned.GetDataSet: Error retrieving data from table ""kbScanned"": " & oEx.Message, oEx)
        End Try

        Return dsDataset
    End Function
    #End Region

    #Region "Tables.kbScanned.GetDataSetLike(String, ParamArray SqlParameter()) As DataSet - Get DataSet from table"
    ''' <summary>
    ''' DataSet with pattern filter and sort.
    ''' </summary>
    Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter) As DataSet
        ' Assigned after Fill.
        Dim dsDataset As DataSet

        Try
            Dim strQuery As String
            Dim listQuery As New List(Of String)

            strQuery = "SELECT [ScannedID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD] FROM [kbScanned]"

            For Each spParameter As SqlParameter In aspParams
                If Not spParameter.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
                End If
                ' LIKE for strings, "=" otherwise.
                If TypeOf spParameter.Value Is String Then
                    listQuery.Add("[" & spParameter.ParameterName.Trim("@") & "] LIKE " & spParameter.ParameterName)
                Else
                    listQuery.Add("[" & spParameter.ParameterName.Trim("@") & "] = " & spParameter.ParameterName)
                End If
            Next

            If listQuery.Count > 0 Then
                strQuery += " WHERE " & Join(listQuery.ToArray, " AND ")
            End If

            ' The sort text is checked after the filter names.
            strQuery += " ORDER BY " + CheckOrderBy(strOrderBy)

            Using scConnection As SqlConnection = New SqlConnection(g_strConnectionString)
                scConnection.Open

                Using cmdCommand As SqlCommand = New SqlCommand(strQuery, scConnection)
                    ' The parameters are bound.
                    cmdCommand.Parameters.AddRange(aspParams)

                    Using sdaSQLAdapter As SqlDataAdapter = New SqlDataAdapter(cmdCommand)

                        dsDataset = New DataSet()
                        ' The table holds the rows in the requested order.
                        sdaSQLAdapter.Fill(dsDataset, "kbScanned")

                    End Using
                End Using

                scConnection.Close()
            End Using

        Catch oEx As System.Threading.ThreadAbortException
            Throw
        Catch oEx As Exception
            Throw New System.ApplicationException("clsDbkbScanned.GetDataSet: Error retrieving data from table ""kbScanned"": " & oEx.Message, oEx)
        End Try

        Return dsDataset
    End Function
    #End Region

    #Region "Tables.kbScanned.GetDataSet(Guid) As DataSet - Get DataSet from table"
    ''' <summary>
    ''' DataSet holding the rows for one key; its "kbScanned" table is empty when the key is absent.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal guidScannedID As Guid) As DataSet
        ' Assigned after Fill.
        Dim dsDataset As DataSet

        Try
            ' Fixed text, so only the key varies.
            Dim strQuery As String = "SELECT [ScannedID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD] FROM [kbScanned] WHERE [ScannedID] = @ScannedID"

            Using scConnection As SqlConnection = New SqlConnection(g_strConnectionString)
                scConnection.Open

                Using cmdCommand As SqlCommand = New SqlCommand(strQuery, scConnection)
                    ' The Guid is bound as UniqueIdentifier through AddWithValue.
                    cmdCommand.Parameters.AddWithValue("@ScannedID", guidScannedID)
                    Using sdaSQLAdapter As SqlDataAdapter = New SqlDataAdapter(cmdCommand)

                        dsDataset = New DataSet()
                        ' An unknown key still yields the named table, empty.
                        sdaSQLAdapter.Fill(dsDataset, "kbScanned")

                    End Using
                End Using

                scConnection.Close()
            End Using

        Catch oEx As System.Threading.ThreadAbortException
            Throw
        Catch oEx As Exception
            Throw New System.ApplicationException("clsDbkbScanned.GetDataSet: Error retrieving data from table ""kbScanned"": " & oEx.Message, oEx)
        End Try

        ' A DataSet for the key.
        Return dsDataset
    End Function
    #End Region

    #Region "Tables.kbScanned.GetDataSet(String, Guid) As DataSet - Get DataSet from table"
    ''' <summary>
    ''' DataSet by key, sorted by a checked sort text.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal guidScannedID As Guid) As DataSet
        ' Assigned after Fill.
        Dim dsDataset As DataSet

        Try
            ' The sort is checked before connecting.
            Dim strQuery As String = "SELECT [ScannedID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD] FROM [kbScanned] WHERE [ScannedID] = @ScannedID ORDER BY " & CheckOrderBy(strOrderBy)

            Using scConnection As SqlConnection = New SqlConnection(g_strConnectionString)
                scConnection.Open

                Using cmdCommand As SqlCommand = New SqlCommand(strQuery, scConnection)
                    ' The key is bound after the text is fixed.
                    cmdCommand.Parameters.AddWithValue("@ScannedID", guidScannedID)
                    Using sdaSQLAdapter As SqlDataAdapter = New SqlDataAdapter(cmdCommand)

                        dsDataset = New DataSet()
                        ' The rows are sorted inside the table.
                        sdaSQLAdapter.Fill(dsDataset, "kbScanned")

                    End Using
                End Using

                scConnection.Close()
            End Using

        Catch oEx As System.Threading.ThreadAbortException
            Throw
        Catch oEx As Exception
            Throw New System.ApplicationException("clsDbkbScanned.GetDataSet: Error retrieving data from table ""kbScanned"": " & oEx.Message, oEx)
        End Try

        Return dsDataset
    End Function
    #End Region

    #Region "Tables.kbScanned.GetRecord(Guid) As DataSet - Get DataSet from table"
    ''' <summary>
    ''' Same query and result shape as GetDataSet(Guid); only the method name in the error message
    ''' differs.
    ''' </summary>
    Friend Shared Function GetRecord(ByVal guidScannedID As Guid) As DataSet
        ' Assigned after Fill.
        Dim dsDataset As DataSet

        Try
            Dim strQuery As String = "SELECT [ScannedID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD] FROM [kbScanned] WHERE [ScannedID] = @ScannedID"

            Using scConnection As SqlConnection = New SqlConnection(g_strConnectionString)
                scConnection.Open

                Using cmdCommand As SqlCommand = New SqlCommand(strQuery, scConnection)
                    ' The Guid is bound as UniqueIdentifier.
                    cmdCommand.Parameters.AddWithValue("@ScannedID", guidScannedID)
                    Using sdaSQLAdapter As SqlDataAdapter = New SqlDataAdapter(cmdCommand)

                        dsDataset = New DataSet()
                        ' The table is named "kbScanned", as in GetDataSet(Guid).
                        sdaSQLAdapter.Fill(dsDataset, "kbScanned")

                    End Using
                End Using

                scConnection.Close()
            End Using

        Catch oEx As System.Threading.ThreadAbortException
            Throw
        Catch oEx As Exception
            ' Only this prefix differs from GetDataSet(Guid).
            Throw New System.ApplicationException("clsDbkbScanned.GetRecord: Error retrieving data from table ""kbScanned"": " & oEx.Message, oEx)
        End Try

        Return dsDataset
    End Function
    #End Region

    #Region "Tables.kbScanned.GetRecord(ParamArray SqlParameter()) As DataSet - Get DataSet from table"
    ''' <summary>
    ''' Same result as GetDataSet(ParamArray) under the GetRecord name.
    ''' </summary>
    Friend Shared Function GetRecord(ByVal ParamArray aspParams() As SqlParameter) As DataSet
        ' Assigned after Fill.
        Dim dsDataset As DataSet

        Try
            Dim strQuery As String
            Dim listQuery As New List(Of String)

            strQuery = "SELECT [ScannedID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD] FROM [kbScanned]"

            For Each spParameter As SqlParameter In aspParams
                If Not spParameter.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
                End If
                ' Exact-match condition built from the parameter name.
                listQuery.Add("[" & spParameter.ParameterName.Trim("@") & "] = " & spParameter.ParameterName)
            Next

            If listQuery.Count > 0 Then
                strQuery += " WHERE " & Join(listQuery.ToArray, " AND ")
            End If

            Using scConnection As SqlConnection = New SqlConnection(g_strConnectionString)
                scConnection.Open

                Using cmdCommand As SqlCommand = New SqlCommand(strQuery, scConnection)
                    ' The parameters are bound.
                    cmdCommand.Parameters.AddRange(aspParams)

                    Using sdaSQLAdapter As SqlDataAdapter = New SqlDataAdapter(cmdCommand)

                        dsDataset = New DataSet()
                        ' The table is present even for zero matches.
                        sdaSQLAdapter.Fill(dsDataset, "kbScanned")

                    End Using
                End Using

                scConnection.Close()
            End Using

        Catch oEx As System.Threading.ThreadAbortException
            Throw
        Catch oEx As Exception
            ' Wrapped with the GetRecord prefix.
            Throw New System.ApplicationException("clsDbkbScanned.GetRecord: Error retrieving data from table ""kbScanned"": " & oEx.Message, oEx)
        End Try

        Return dsDataset
    End Function
    #End Region

    #Region "Tables.kbScanned.GetRecordLike(ParamArray SqlParameter) As DataSet - Get DataSet from table"
    ''' <summary>
    ''' Same result as GetDataSetLike(ParamArray) under the GetRecord name.
    ''' </summary>
    Friend Shared Function GetRecordLike(ByVal ParamArray aspParams() As SqlParameter) As DataSet
        ' Assigned after Fill.
        Dim dsDataset As DataSet

        Try
            Dim strQuery As String
            Dim listQuery As New List(Of String)

            strQuery = "SELECT [ScannedID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD] FROM [kbScanned]"

            For Each spParameter As SqlParameter In aspParams
                If Not spParameter.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
                End If
                ' LIKE for strings, "=" otherwise.
                If TypeOf spParameter.Value Is String Then
                    listQuery.Add("[" & spParameter.ParameterName.Trim("@") & "] LIKE " & spParameter.ParameterName)
                Else
                    listQuery.Add("[" & spParameter.ParameterName.Trim("@") & "] = " & spParameter.ParameterName)
                End If
            Next

            If listQuery.Count > 0 Then
                strQuery += " WHERE " & Join(listQuery.ToArray, " AND ")
            End If

            Using scConnection As SqlConnection = New SqlConnection(g_strConnectionString)
                scConnection.Open

                Using cmdCommand As SqlCommand = New SqlCommand(strQuery, scConnection)
                    ' The parameters are bound.
                    cmdCommand.Parameters.AddRange(aspParams)

                    Using sdaSQLAdapter As SqlDataAdapter = New SqlDataAdapter(cmdCommand)

                        dsDataset = New DataSet()
                        ' The table is present even for zero matches.
                        sdaSQLAdapter.Fill(dsDataset, "kbScanned")

                    End Using
                End Using

                scConnection.Close()
            End Using

        Catch oEx As System.Threading.ThreadAbortException
            Throw
        Catch oEx As Exception
            ' Wrapped with the GetRecord prefix.
            Throw New System.ApplicationException("clsDbkbScanned.GetRecord: Error retrieving data from table ""kbScanned"": " & oEx.Message, oEx)
        End Try

        Return dsDataset
    End Function
    #End Region

    #Region "Tables.kbScanned.GetDataRow(SqlConnection) As DataRow - Get single data row from table"
    ''' <summary>
    ''' From here on the reads use the caller's connection. SqlDataAdapter.Fill opens a closed
    ''' connection and closes it again afterwards, while an open one is left open, so scConnection
    ''' may be in either state. No local transaction may be pending on it; use the SqlTransaction
    ''' overloads then.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection) As DataRow
        ' Stays Nothing unless a row comes back.
        Dim drDataRow As DataRow = Nothing

        Try
            ' Every row, no order; only the first is kept.
            Dim strQuery As String = "SELECT [ScannedID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD] FROM [kbScanned]"

            ' Only the command, adapter and table are disposed here; scConnection stays with the
            ' caller.
            Using cmdCommand As SqlCommand = New SqlCommand(strQuery, scConnection)

                ' Fill restores the connection to the state it found it in.
                Using sdaSQLAdapter As SqlDataAdapter = New SqlDataAdapter(cmdCommand)

                    Using dtDatatable = New DataTable("kbScanned")
                        ' Fills every row, then the first is taken.
                        sdaSQLAdapter.Fill(dtDatatable)
                        If dtDatatable.Rows.Count > 0 Then
                            ' The first row in server order.
                            drDataRow = dtDatatable.Rows(0)
                        End If
                    End Using
                End Using
            End Using

        Catch oEx As System.Threading.ThreadAbortException
            Throw
        Catch oEx As Exception
            ' Errors from a closed or busy connection are wrapped the same way.
            Throw New System.ApplicationException("clsDbkbScanned.GetDataRow: Error retrieving data from table ""kbScanned"": " & oEx.Message, oEx)
        End Try

        ' Nothing for an empty table.
        Return drDataRow
    End Function
    #End Region

    #Region "Tables.kbScanned.GetDataRow(SqlConnection, ParamArray SqlParameter()) As DataRow - Get single data row from table"
    ''' <summary>
    ''' First row matching every parameter exactly, read on the caller's connection; Nothing when
    ''' none match.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As DataRow
        ' Stays Nothing unless a row matches.
        Dim drDataRow As DataRow = Nothing

        Try
            Dim strQuery As String
            Dim listQuery As New List(Of String)

            strQuery = "SELECT [ScannedID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD] FROM [kbScanned]"

            ' The names are checked before the caller's connection is used.
            For Each spParameter As SqlParameter In aspParams
                If Not spParameter.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
                End If
                ' One exact condition per parameter.
                listQuery.Add("[" & spParameter.ParameterName.Trim("@") & "] = " & spParameter.ParameterName)
            Next

            If listQuery.Count > 0 Then
                strQuery += " WHERE " & Join(listQuery.ToArray, " AND ")
            End If

            ' The command is built on the caller's connection.
            Using cmdCommand As SqlCommand = New SqlCommand(strQuery, scConnection)
                ' The parameters are bound to the built placeholders.
                cmdCommand.Parameters.AddRange(aspParams)

                Using sdaSQLAdapter As SqlDataAdapter = New SqlDataAdapter(cmdCommand)

                    Using dtDatatable = New DataTable("kbScanned")
                        ' Fill opens the connection if it is closed, and closes it again
                        ' afterwards.
                        sdaSQLAdapter.Fill(dtDatatable)
                        If dtDatatable.Rows.Count > 0 Then
                            drDataRow = dtDatatable.Rows(0)
                        End If
                    End Using
                End Using
            End Using

        Catch oEx As System.Threading.ThreadAbortException
            Throw
        Catch oEx As Exception
            Throw New System.ApplicationException("clsDbkbScanned.GetDataRow: Error retrieving data from table ""kbScanned"": " & oEx.Message, oEx)
        End Try

        ' Nothing when no row matched.
        Return drDataRow
    End Function
    #End Region

    #Region "Tables.kbScanned.GetDataRowLike(SqlConnection, ParamArray SqlParameter()) As DataRow - Get single data row from table"
    ''' <summary>
    ''' First row of a pattern filter on the caller's connection; String values need their own
    ''' wildcards.
    ''' </summary>
    Friend Shared Function GetDataRowLike(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As DataRow
        ' Stays Nothing unless a row matches.
        Dim drDataRow As DataRow = Nothing

        Try
            Dim strQuery As String
            Dim listQuery As New List(Of String)

            strQuery = "SELECT [ScannedID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD] FROM [kbScanned]"

            For Each spParameter As SqlParameter In aspParams
                If Not spParameter.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
                End If
                ' LIKE for strings, "=" otherwise.
                If TypeOf spParameter.Value Is String Then
                    listQuery.Add("[" & spParameter.ParameterName.Trim("@") & "] LIKE " & spParameter.ParameterName)
                Else
                    listQuery.Add("[" & spParameter.ParameterName.Trim("@") & "] = " & spParameter.ParameterName)
                End If
            Next

            If listQuery.Count > 0 Then
                strQuery += " WHERE " & Join(listQuery.ToArray, " AND ")
            End If

            ' The command is built on the caller's connection.
            Using cmdCommand As SqlCommand = New SqlCommand(strQuery, scConnection)
                cmdCommand.Parameters.AddRange(aspParams)

                Using sdaSQLAdapter As SqlDataAdapter = New SqlDataAdapter(cmdCommand)

                    Using dtDatatable = New DataTable("kbScanned")
                        ' All matches are fetched, and the first is kept.
                        sdaSQLAdapter.Fill(dtDatatable)
                        If dtDatatable.Rows.Count > 0 Then
                            drDataRow = dtDatatable.Rows(0)
                        End If
                    End Using
                End Using
            End Using

        Catch oEx As System.Threading.ThreadAbortException
            Throw
        Catch oEx As Exception
            Throw New System.ApplicationException("clsDbkbScanned.GetDataRow: Error retrieving data from table ""kbScanned"": " & oEx.Message, oEx)
        End Try

        ' Nothing when no row matched.
        Return drDataRow
    End Function
    #End Region

    #Region "Tables.kbScanned.GetDataRow(SqlConnection, Guid) As DataRow - Get single data row from table"
    ''' <summary>
    ''' Key lookup on the caller's connection; Nothing when the ID is absent.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal guidScannedID As Guid) As DataRow
        ' Stays Nothing for an unknown key.
        Dim drDataRow As DataRow = Nothing

        Try
            Dim strQuery As String = "SELECT [ScannedID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD] FROM [kbScanned] WHERE [ScannedID] = @ScannedID"

            Using cmdCommand As SqlCommand = New SqlCommand(strQuery, scConnection)
                ' The Guid is bound as UniqueIdentifier.
                cmdCommand.Parameters.AddWithValue("@ScannedID", guidScannedID)
                Using sdaSQLAdapter As SqlDataAdapter = New SqlDataAdapter(cmdCommand)

                    Using dtDatatable = New DataTable("kbScanned")
                        ' The connection's state is restored after Fill.
                        sdaSQLAdapter.Fill(dtDatatable)
                        If dtDatatable.Rows.Count > 0 Then
                            drDataRow = dtDatatable.Rows(0)
                        End If
                    End Using
                End Using
            End Using

        Catch oEx As System.Threading.ThreadAbortException
            Throw
        Catch oEx As Exception
            Throw New System.ApplicationException("clsDbkbScanned.GetDataRow: Error retrieving data from table ""kbScanned"": " & oEx.Message, oEx)
        End Try

        ' The row, or Nothing.
        Return drDataRow
    End Function
    #End Region

    #Region "Tables.kbScanned.GetDataTable(SqlConnection) As DataTable - Get datatable from table"
    ''' <summary>
    ''' Whole table on the caller's connection; the table is empty, not Nothing, when there are no
    ''' rows.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection) As DataTable
        ' Assigned after Fill.
        Dim dtDatatable As DataTable

        Try
            Dim strQuery As String = "SELECT [ScannedID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD] FROM [kbScanned]"

            Using cmdCommand As SqlCommand = New SqlCommand(strQuery, scConnection)

                Using sdaSQLAdapter As SqlDataAdapter = New SqlDataAdapter(cmdCommand)

                    dtDatatable = New DataTable("kbScanned")
                    ' Fill handles an open or a closed connection.
                    sdaSQLAdapter.Fill(dtDatatable)
                End Using
            End Using

        Catch oEx As System.Threading.ThreadAbortException
            Throw
        Catch oEx As Exception
            Throw New System.ApplicationException("clsDbkbScanned.GetDataTable: Error retrieving data from table ""kbScanned"": " & oEx.Message, oEx)
        End Try

        ' The filled table.
        Return dtDatatable
    End Function
    #End Region

    #Region "Tables.kbScanned.GetDataTable(String, SqlConnection) As DataTable - Get datatable from table"
    ''' <summary>
    ''' Whole table sorted, on the caller's connection; the sort text is checked before any call to
    ''' the server.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection) As DataTable
        ' Assigned after Fill.
        Dim dtDatatable As DataTable

        Try
            ' The sort is checked before the caller's connection is used.
            Dim strQuery As String = "SELECT [ScannedID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD] FROM [kbScanned] ORDER BY " & CheckOrderBy(strOrderBy)

            Using cmdCommand As SqlCommand = New SqlCommand(strQuery, scConnection)

                Using sdaSQLAdapter As SqlDataAdapter = New SqlDataAdapter(cmdCommand)

                    dtDatatable = New DataTable("kbScanned")
                    ' The rows arrive sorted.
                    sdaSQLAdapter.Fill(dtDatatable)
                End Using
            End Using

        Catch oEx As System.Threading.ThreadAbortException
            Throw
        Catch oEx As Exception
            Throw New System.ApplicationException("clsDbkbScanned.GetDataTable: Error retrieving data from table ""kbScanned"": " & oEx.Message, oEx)
        End Try

        Return dtDatatable
    End Function
    #End Region

    #Region "Tables.kbScanned.GetDataTable(SqlConnection, ParamArray SqlParameter()) As DataTable - Get datatable from table"
    ''' <summary>
    ''' Exact filter on the caller's connection; with no parameters, every row is returned.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As DataTable
        ' Assigned after Fill.
        Dim dtDatatable As DataTable

        Try
            Dim strQuery As String
            Dim listQuery As New List(Of String)

            strQuery = "SELECT [ScannedID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD] FROM [kbScanned]"

            For Each spParameter As SqlParameter In aspParams
                If Not spParameter.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
                End If
                ' One exact condition per parameter.
                listQuery.Add("[" & spParameter.ParameterName.Trim("@") & "] = " & spParameter.ParameterName)
            Next

            If listQuery.Count > 0 Then
                strQuery += " WHERE " & Join(listQuery.ToArray, " AND ")
            End If

            Using cmdCommand As SqlCommand = New SqlCommand(strQuery, scConnection)
                ' The parameters are bound.
                cmdCommand.Parameters.AddRange(aspParams)

                Using sdaSQLAdapter As SqlDataAdapter = New SqlDataAdapter(cmdCommand)

                    dtDatatable = New DataTable("kbScanned")
                    ' No match gives an empty table.
                    sdaSQLAdapter.Fill(dtDatatable)
                End Using
            End Using

        Catch oEx As System.Threading.ThreadAbortException
            Throw
        Catch oEx As Exception
            Throw New System.ApplicationException("clsDbkbScanned.GetDataTable: Error retrieving data from table ""kbScanned"": " & oEx.Message, oEx)
        End Try

        Return dtDatatable
    End Function
    #End Region

    #Region "Tables.kbScanned.GetDataTable(String, SqlConnection, ParamArray SqlParameter()) As DataTable - Get datatable from table"
    ''' <summary>
    ''' Exact filter and sort on the caller's connection.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As DataTable
        ' Assigned after Fill.
        Dim dtDatatable As DataTable

        Try
            Dim strQuery As String
            Dim listQuery As New List(Of String)

            strQuery = "SELECT [ScannedID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD] FROM [kbScanned]"

            For Each spParameter As SqlParameter In aspParams
                If Not spParameter.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
                End If
                listQuery.Add("[" & spParameter.ParameterName.Trim("@") & "] = " & spParameter.ParameterName)
            Next

            If listQuery.Count > 0 Then
                strQuery += " WHERE " & Join(listQuery.ToArray, " AND ")
            End If

            ' The sort is checked after the names.
            strQuery += " ORDER BY " + CheckOrderBy(strOrderBy)

            Using cmdCommand As SqlCommand = New SqlCommand(strQuery, scConnection)
                ' The parameters are bound.
                cmdCommand.Parameters.AddRange(aspParams)

                Using sdaSQLAdapter As SqlDataAdapter = New SqlDataAdapter(cmdCommand)

                    dtDatatable = New DataTable("kbScanned")
                    ' The rows arrive sorted.
                    sdaSQLAdapter.Fill(dtDatatable)
                End Using
            End Using

        Catch oEx As System.Threading.ThreadAbortException
            Throw
        Catch oEx As Exception
            Throw New System.ApplicationException("clsDbkbScanned.GetDataTable: Error retrieving data from table ""kbScanned"": " & oEx.Message, oEx)
        End Try

        Return dtDatatable
    End Function
    #End Region

    #Region "Tables.kbScanned.GetDataTableLike(SqlConnection, ParamArray SqlParameter()) As DataTable - Get datatable from table"
    ''' <summary>
    ''' Pattern filter on the caller's connection, with LIKE for String values only.
    ''' </summary>
    Friend Shared Function GetDataTableLike(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As DataTable
        ' Assigned after Fill.
        Dim dtDatatable As DataTable

        Try
            Dim strQuery As String
            Dim listQuery As New List(Of String)

            strQuery = "SELECT [ScannedID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD] FROM [kbScanned]"

            For Each spParameter As SqlParameter In aspParams
                If Not spParameter.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
                End If
                ' LIKE for strings, "=" otherwise.
                If TypeOf spParameter.Value Is String Then
                    listQuery.Add("[" & spParameter.ParameterName.Trim("@") & "] LIKE " & spParameter.ParameterName)
                Else
                    listQuery.Add("[" & spParameter.ParameterName.Trim("@") & "] = " & spParameter.ParameterName)
                End If
            Next

            If listQuery.Count > 0 Then
                strQuery += " WHERE " & Join(listQuery.ToArray, " AND ")
            End If

            Using cmdCommand As SqlCommand = New SqlCommand(strQuery, scConnection)
                ' The parameters are bound.
                cmdCommand.Parameters.AddRange(aspParams)

                Using sdaSQLAdapter As SqlDataAdapter = New SqlDataAdapter(cmdCommand)

                    dtDatatable = New DataTable("kbScanned")
                    ' No match gives an empty table.
                    sdaSQLAdapter.Fill(dtDatatable)
                End Using
            End Using

        Catch oEx As System.Threading.ThreadAbortException
            Throw
        Catch oEx As Exception
            Throw New System.ApplicationException("clsDbkbScanned.GetDataTable: Error retrieving data from table ""kbScanned"": " & oEx.Message, oEx)
        End Try

        Return dtDatatable
    End Function
    #End Region

    #Region "Tables.kbScanned.GetDataTableLike(String, SqlConnection, ParamArray SqlParameter()) As DataTable - Get datatable from table"
    ''' <summary>
    ''' Pattern filter and sort on the caller's connection.
    ''' </summary>
    Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As DataTable
        ' Assigned after Fill.
        Dim dtDatatable As DataTable

        Try
            Dim strQuery As String
            Dim listQuery As New List(Of String)

            strQuery = "SELECT [ScannedID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD] FROM [kbScanned]"

            For Each spParameter As SqlParameter In aspParams
                If Not spParameter.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
                End If
                If TypeOf spParameter.Value Is String Then
                    listQuery.Add("[" & spParameter.ParameterName.Trim("@") & "] LIKE " & spParameter.ParameterName)
                Else
                    listQuery.Add("[" & spParameter.ParameterName.Trim("@") & "] = " & spParameter.ParameterName)
                End If
            Next

            If listQuery.Count > 0 Then
                strQuery += " WHERE " & Join(listQuery.ToArray, " AND ")
            End If

            ' The sort is checked after the names.
            strQuery += " ORDER BY " + CheckOrderBy(strOrderBy)

            Using cmdCommand As SqlCommand = New SqlCommand(strQuery, scConnection)
                ' The parameters are bound.
                cmdCommand.Parameters.AddRange(aspParams)

                Using sdaSQLAdapter As SqlDataAdapter = New SqlDataAdapter(cmdCommand)

                    dtDatatable = New DataTable("kbScanned")
                    sdaSQLAdapter.Fill(dtDatatable)
                End Using
            End Using

        Catch oEx As System.Threading.ThreadAbortException
            Throw
        Catch oEx As Exception
            Throw New System.ApplicationException("clsDbkbScanned.GetDataTable: Error retrieving data from table ""kbScanned"": " & oEx.Message, oEx)
        End Try

        Return dtDatatable
    End Function
    #End Region

    #Region "Tables.kbScanned.GetDataTable(SqlConnection, Guid) As DataTable - Get datatable from table"
    ''' <summary>
    ''' Rows for one key on the caller's connection, as a table.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal guidScannedID As Guid) As DataTable
        ' Assigned after Fill.
        Dim dtDatatable As DataTable

        Try
            Dim strQuery As String = "SELECT [ScannedID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD] FROM [kbScanned] WHERE [ScannedID] = @ScannedID"

            Using cmdCommand As SqlCommand = New SqlCommand(strQuery, scConnection)
                ' The Guid is bound as UniqueIdentifier.
                cmdCommand.Parameters.AddWithValue("@ScannedID", guidScannedID)
                Using sdaSQLAdapter As SqlDataAdapter = New SqlDataAdapter(cmdCommand)

                    dtDatatable = New DataTable("kbScanned")
                    ' An unknown key gives an empty table.
                    sdaSQLAdapter.Fill(dtDatatable)
                End Using
            End Using

        Catch oEx As System.Threading.ThreadAbortException
            Throw
        Catch oEx As Exception
            Throw New System.ApplicationException("clsDbkbScanned.GetDataTable: Error retrieving data from table ""kbScanned"": " & oEx.Message, oEx)
        End Try

        Return dtDatatable
    End Function
    #End Region

    #Region "Tables.kbScanned.GetDataTable(String, SqlConnection, Guid) As DataTable - Get datatable from table"
    ''' <summary>
    ''' Rows for one key, sorted, on the caller's connection.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal guidScannedID As Guid) As DataTable
        ' Assigned after Fill.
        Dim dtDatatable As DataTable

        Try
            ' The sort is checked before the command is built.
            Dim strQuery As String = "SELECT [ScannedID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD] FROM [kbScanned] WHERE [ScannedID] = @ScannedID ORDER BY " & CheckOrderBy(strOrderBy)

            Using cmdCommand As SqlCommand = New SqlCommand(strQuery, scConnection)
                ' The key is bound.
                cmdCommand.Parameters.AddWithValue("@ScannedID", guidScannedID)
                Using sdaSQLAdapter As SqlDataAdapter = New SqlDataAdapter(cmdCommand)

                    dtDatatable = New DataTable("kbScanned")
                    sdaSQLAdapter.Fill(dtDatatable)
                End Using
            End Using

        Catch oEx As System.Threading.ThreadAbortException
            Throw
        Catch oEx As Exception
            Throw New System.ApplicationException("clsDbkbScanned.GetDataTable: Error retrieving data from table ""kbScanned"": " & oEx.Message, oEx)
        End Try

        Return dtDatatable
    End Function
    #End Region

    #Region "Tables.kbScanned.GetDataSet(SqlConnection) As DataSet - Get DataSet from table"
    ''' <summary>
    ''' Whole table as a DataSet on the caller's connection; the table inside is named "kbScanned".
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection) As DataSet
        ' Assigned after Fill.
        Dim dsDataset As DataSet

        Try
            Dim strQuery As String = "SELECT [ScannedID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD] FROM [kbScanned]"

            Using cmdCommand As SqlCommand = New SqlCommand(strQuery, scConnection)

                Using sdaSQLAdapter As SqlDataAdapter = New SqlDataAdapter(cmdCommand)

                    dsDataset = New DataSet()
                    ' The table is named "kbScanned".
                    sdaSQLAdapter.Fill(dsDataset, "kbScanned")

                End Using
            End Using

        Catch oEx As System.Threading.ThreadAbortException
            Throw
        Catch oEx As Exception
            Throw New System.ApplicationException("clsDbkbScanned.GetDataSet: Error retrieving data from table ""kbScanned"": " & oEx.Message, oEx)
        End Try

        Return dsDataset
    End Function
    #End Region

    #Region "Tables.kbScanned.GetDataSet(String, SqlConnection) As DataSet - Get DataSet from table"
    ''' <summary>
    ''' Whole table as a sorted DataSet on the caller's connection.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection) As DataSet
        ' Assigned after Fill.
        Dim dsDataset As DataSet

        Try
            ' The sort is checked before the connection is used.
            Dim strQuery As String = "SELECT [ScannedID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD] FROM [kbScanned] ORDER BY " & CheckOrderBy(strOrderBy)

            Using cmdCommand As SqlCommand = New SqlCommand(strQuery, scConnection)

                Using sdaSQLAdapter As SqlDataAdapter = New SqlDataAdapter(cmdCommand)

                    dsDataset = New DataSet()
                    ' The sorted rows go into the "kbScanned" table.
                    sdaSQLAdapter.Fill(dsDataset, "kbScanned")

                End Using
            End Using

        Catch oEx As System.Threading.ThreadAbortException
            Throw
        Catch oEx As Exception
            Throw New System.ApplicationException("clsDbkbScanned.GetDataSet: Error retrieving data from table ""kbScanned"": " & oEx.Message, oEx)
        End Try

        Return dsDataset
    End Function
    #End Region

    #Region "Tables.kbScanned.GetDataSet(SqlConnection, ParamArray SqlParameter()) As DataSet - Get DataSet from table"
    ''' <summary>
    ''' Exact filter as a DataSet on the caller's connection.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As DataSet
        ' Assigned after Fill.
        Dim dsDataset As DataSet

        Try
            Dim strQuery As String
            Dim listQuery As New List(Of String)

            strQuery = "SELECT [ScannedID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD] FROM [kbScanned]"

            For Each spParameter As SqlParameter In aspParams
                If Not spParameter.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
                End If
                ' One exact condition per parameter.
                listQuery.Add("[" & spParameter.ParameterName.Trim("@") & "] = " & spParameter.ParameterName)
            Next

            If listQuery.Count > 0 Then
                strQuery += " WHERE " & Join(listQuery.ToArray, " AND ")
            End If

            Using cmdCommand As SqlCommand = New SqlCommand(strQuery, scConnection)
                ' The parameters are bound.
                cmdCommand.Parameters.AddRange(aspParams)

                Using sdaSQLAdapter As SqlDataAdapter = New SqlDataAdapter(cmdCommand)

                    dsDataset = New DataSet()
                    ' The table is present even for zero matches.
                    sdaSQLAdapter.Fill(dsDataset, "kbScanned")

                End Using
            End Using

        Catch oEx As System.Threading.ThreadAbortException
            Throw
        Catch oEx As Exception
            Throw New System.ApplicationException("clsDbkbScanned.GetDataSet: Error retrieving data from table ""kbScanned"": " & oEx.Message, oEx)
        End Try

        Return dsDataset
    End Function
    #End Region

    #Region "Tables.kbScanned.GetDataSet(String, SqlConnection, ParamArray SqlParameter()) As DataSet - Get DataSet from table"
    ''' <summary>
    ''' Exact filter and sort as a DataSet on the caller's connection.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As DataSet
        ' Assigned after Fill.
        Dim dsDataset As DataSet

        Try
            Dim strQuery As String
            Dim listQuery As New List(Of String)

            strQuery = "SELECT [ScannedID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD] FROM [kbScanned]"

            For Each spParameter As SqlParameter In aspParams
                If Not spParameter.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
                End If
                listQuery.Add("[" & spParameter.ParameterName.Trim("@") & "] = " & spParameter.ParameterName)
            Next

            If listQuery.Count > 0 Then
                strQuery += " WHERE " & Join(listQuery.ToArray, " AND ")
            End If

            ' The sort is checked after the names.
            strQuery += " ORDER BY " + CheckOrderBy(strOrderBy)

            Using cmdCommand As SqlCommand = New SqlCommand(strQuery, scConnection)
                ' The parameters are bound.
                cmdCommand.Parameters.AddRange(aspParams)

                Using sdaSQLAdapter As SqlDataAdapter = New SqlDataAdapter(cmdCommand)

                    dsDataset = New DataSet()
                    sdaSQLAdapter.Fill(dsDataset, "kbScanned")

                End Using
            End Using

        Catch oEx As System.Threading.ThreadAbortException
            Throw
        Catch oEx As Exception
            Throw New System.ApplicationException("clsDbkbScanned.GetDataSet: Error retrieving data from table ""kbScanned"": " & oEx.Message, oEx)
        End Try

        Return dsDataset
    End Function
    #End Region

    #Region "Tables.kbScanned.GetDataSetLike(SqlConnection, ParamArray SqlParameter()) As DataSet - Get DataSet from table"
    ''' <summary>
    ''' Pattern filter as a DataSet on the caller's connection.
    ''' </summary>
    Friend Shared Function GetDataSetLike(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As DataSet
        ' Assigned after Fill.
        Dim dsDataset As DataSet

        Try
            Dim strQuery As String
            Dim listQuery As New List(Of String)

            strQuery = "SELECT [ScannedID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD] FROM [kbScanned]"

            For Each spParameter As SqlParameter In aspParams
                If Not spParameter.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
                End If
                ' LIKE for strings, "=" otherwise.
                If TypeOf spParameter.Value Is String Then
                    listQuery.Add("[" & spParameter.ParameterName.Trim("@") & "] LIKE " & spParameter.ParameterName)
                Else
                    listQuery.Add("[" & spParameter.ParameterName.Trim("@") & "] = " & spParameter.ParameterName)
                End If
            Next

            If listQuery.Count > 0 Then
                strQuery += " WHERE " & Join(listQuery.ToArray, " AND ")
            End If

            Using cmdCommand As SqlCommand = New SqlCommand(strQuery, scConnection)
                ' The parameters are bound.
                cmdCommand.Parameters.AddRange(aspParams)

                Using sdaSQLAdapter As SqlDataAdapter = New SqlDataAdapter(cmdCommand)

                    dsDataset = New DataSet()
                    ' The table is present even for zero matches.
                    sdaSQLAdapter.Fill(dsDataset, "kbScanned")

                End Using
            End Using

        Catch oEx As System.Threading.ThreadAbortException
            Throw
        Catch oEx As Exception
            Throw New System.ApplicationException("clsDbkbScanned.GetDataSet: Error retrieving data from table ""kbScanned"": " & oEx.Message, oEx)
        End Try

        Return dsDataset
    End Function
    #End Region

    #Region "Tables.kbScanned.GetDataSetLike(String, SqlConnection, ParamArray SqlParameter()) As DataSet - Get DataSet from table"
    ''' <summary>
    ''' Pattern filter and sort as a DataSet on the caller's connection.
    ''' </summary>
    Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As DataSet
        ' Assigned after Fill.
        Dim dsDataset As DataSet

        Try
            Dim strQuery As String
            Dim listQuery As New List(Of String)

            strQuery = "SELECT [ScannedID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD] FROM [kbScanned]"

            For Each spParameter As SqlParameter In aspParams
                If Not spParameter.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
                End If
                If TypeOf spParameter.Value Is String Then
                    listQuery.Add("[" & spParameter.ParameterName.Trim("@") & "] LIKE " & spParameter.ParameterName)
                Else
                    listQuery.Add("[" & spParameter.ParameterName.Trim("@") & "] = " & spParameter.ParameterName)
                End If
            Next

            If listQuery.Count > 0 Then
                strQuery += " WHERE " & Join(listQuery.ToArray, " AND ")
            End If

            ' The sort is checked after the names.
            strQuery += " ORDER BY " + CheckOrderBy(strOrderBy)

            Using cmdCommand As SqlCommand = New SqlCommand(strQuery, scConnection)
                ' The parameters are bound.
                cmdCommand.Parameters.AddRange(aspParams)

                Using sdaSQLAdapter As SqlDataAdapter = New SqlDataAdapter(cmdCommand)

                    dsDataset = New DataSet()
                    sdaSQLAdapter.Fill(dsDataset, "kbScanned")

                End Using
            End Using

        Catch oEx As System.Threading.ThreadAbortException
            Throw
        Catch oEx As Exception
            Throw New System.ApplicationException("clsDbkbScanned.GetDataSet: Error retrieving data from table ""kbScanned"": " & oEx.Message, oEx)
        End Try

        Return dsDataset
    End Function
    #End Region

    #Region "Tables.kbScanned.GetDataSet(SqlConnection, Guid) As DataSet - Get DataSet from table"
    ''' <summary>
    ''' Rows for one key as a DataSet on the caller's connection.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal guidScannedID As Guid) As DataSet
        ' Assigned after Fill.
        Dim dsDataset As DataSet

        Try
            Dim strQuery As String = "SELECT [ScannedID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD] FROM [kbScanned] WHERE [ScannedID] = @ScannedID"

            Using cmdCommand As SqlCommand = New SqlCommand(strQuery, scConnection)
                ' The Guid is bound as UniqueIdentifier.
                cmdCommand.Parameters.AddWithValue("@ScannedID", guidScannedID)
                Using sdaSQLAdapter As SqlDataAdapter = New SqlDataAdapter(cmdCommand)

                    dsDataset = New DataSet()
                    ' An unknown key gives an empty table.
                    sdaSQLAdapter.Fill(dsDataset, "kbScanned")

                End Using
            End Using

        Catch oEx As System.Threading.ThreadAbortException
            Throw
        Catch oEx As Exception
            Throw New System.ApplicationException("clsDbkbScanned.GetDataSet: Error retrieving data from table ""kbScanned"": " & oEx.Message, oEx)
        End Try

        Return dsDataset
    End Function
    #End Region

    #Region "Tables.kbScanned.GetDataSet(String, SqlConnection, Guid) As DataSet - Get DataSet from table"
    ''' <summary>
    ''' Rows for one key, sorted, as a DataSet on the caller's connection.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal guidScannedID As Guid) As DataSet
        ' Assigned after Fill.
        Dim dsDataset As DataSet

        Try
            ' The sort is checked before the command is built.
            Dim strQuery As String = "SELECT [ScannedID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD] FROM [kbScanned] WHERE [ScannedID] = @ScannedID ORDER BY " & CheckOrderBy(strOrderBy)

            Using cmdCommand As SqlCommand = New SqlCommand(strQuery, scConnection)
                cmdCommand.Parameters.AddWithValue("@ScannedID", guidScannedID)
                Using sdaSQLAdapter As SqlDataAdapter = New SqlDataAdapter(cmdCommand)

                    dsDataset = New DataSet()
                    ' The rows go into the table sorted.
                    sdaSQLAdapter.Fill(dsDataset, "kbScanned")

                End Using
            End Using

        Catch oEx As System.Threading.ThreadAbortException
            Throw
        Catch oEx As Exception
            Throw New System.ApplicationException("clsDbkbScanned.GetDataSet: Error retrieving data from table ""kbScanned"": " & oEx.Message, oEx)
        End Try

        Return dsDataset
    End Function
    #End Region

    #Region "Tables.kbScanned.GetRecord(SqlConnection, Guid) As DataSet - Get DataSet from table"
    ''' <summary>
    ''' Same as GetDataSet(SqlConnection, Guid) under the GetRecord name.
    ''' </summary>
    Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal guidScannedID As Guid) As DataSet
        ' Assigned after Fill.
        Dim dsDataset As DataSet

        Try
            Dim strQuery As String = "SELECT [ScannedID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD] FROM [kbScanned] WHERE [ScannedID] = @ScannedID"

            Using cmdCommand As SqlCommand = New SqlCommand(strQuery, scConnection)
                ' The Guid is bound as UniqueIdentifier.
                cmdCommand.Parameters.AddWithValue("@ScannedID", guidScannedID)
                Using sdaSQLAdapter As SqlDataAdapter = New SqlDataAdapter(cmdCommand)

                    dsDataset = New DataSet()
                    sdaSQLAdapter.Fill(dsDataset, "kbScanned")

                End Using
            End Using

        Catch oEx As System.Threading.ThreadAbortException
            Throw
        Catch oEx As Exception
            ' Wrapped with the GetRecord prefix.
            Throw New System.ApplicationException("clsDbkbScanned.GetRecord: Error retrieving data from table ""kbScanned"": " & oEx.Message, oEx)
        End Try

        Return dsDataset
    End Function
    #End Region

    #Region "Tables.kbScanned.GetRecord(SqlConnection, ParamArray SqlParameter()) As DataSet - Get DataSet from table"
    ''' <summary>
    ''' Same as GetDataSet(SqlConnection, ParamArray) under the GetRecord name.
    ''' </summary>
    Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As DataSet
        ' Assigned after Fill.
        Dim dsDataset As DataSet

        Try
            Dim strQuery As String
            Dim listQuery As New List(Of String)

            strQuery = "SELECT [ScannedID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD] FROM [kbScanned]"

            For Each spParameter As SqlParameter In aspParams
                If Not spParameter.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
                End If
                listQuery.Add("[" & spParameter.ParameterName.Trim("@") & "] = " & spParameter.ParameterName)
            Next

            If listQuery.Count > 0 Then
                strQuery += " WHERE " & Join(listQuery.ToArray, " AND ")
            End If

            Using cmdCommand As SqlCommand = New SqlCommand(strQuery, scConnection)
                ' The parameters are bound.
                cmdCommand.Parameters.AddRange(aspParams)

                Using sdaSQLAdapter As SqlDataAdapter = New SqlDataAdapter(cmdCommand)

                    dsDataset = New DataSet()
                    sdaSQLAdapter.Fill(dsDataset, "kbScanned")

                End Using
            End Using

        Catch oEx As System.Threading.ThreadAbortException
            Throw
        Catch oEx As Exception
            ' Wrapped with the GetRecord prefix.
            Throw New System.ApplicationException("clsDbkbScanned.GetRecord: Error retrieving data from table ""kbScanned"": " & oEx.Message, oEx)
        End Try

        Return dsDataset
    End Function
    #End Region

    #Region "Tables.kbScanned.GetRecordLike(SqlConnection, ParamArray SqlParameter()) As DataSet - Get DataSet from table"
    ''' <summary>
    ''' Same as GetDataSetLike(SqlConnection, ParamArray) under the GetRecord name.
    ''' </summary>
    Friend Shared Function GetRecordLike(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As DataSet
        ' Assigned after Fill.
        Dim dsDataset As DataSet

        Try
            Dim strQuery As String
            Dim listQuery As New List(Of String)

            strQuery = "SELECT [ScannedID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD] FROM [kbScanned]"

            For Each spParameter As SqlParameter In aspParams
                If Not spParameter.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
                End If
                ' LIKE for strings, "=" otherwise.
                If TypeOf spParameter.Value Is String Then
                    listQuery.Add("[" & spParameter.ParameterName.Trim("@") & "] LIKE " & spParameter.ParameterName)
                Else
                    listQuery.Add("[" & spParameter.ParameterName.Trim("@") & "] = " & spParameter.ParameterName)
                End If
            Next

            If listQuery.Count > 0 Then
                strQuery += " WHERE " & Join(listQuery.ToArray, " AND ")
            End If

            Using cmdCommand As SqlCommand = New SqlCommand(strQuery, scConnection)
                ' The parameters are bound.
                cmdCommand.Parameters.AddRange(aspParams)

                Using sdaSQLAdapter As SqlDataAdapter = New SqlDataAdapter(cmdCommand)

                    dsDataset = New DataSet()
                    sdaSQLAdapter.Fill(dsDataset, "kbScanned")

                End Using
            End Using

        Catch oEx As System.Threading.ThreadAbortException
            Throw
        Catch oEx As Exception
            ' Wrapped with the GetRecord prefix.
            Throw New System.ApplicationException("clsDbkbScanned.GetRecord: Error retrieving data from table ""kbScanned"": " & oEx.Message, oEx)
        End Try

        Return dsDataset
    End Function
    #End Region

    #Region "Tables.kbScanned.GetDataRow(SqlConnection, SqlTransaction) As DataRow - Get single data row from table"
    ''' <summary>
    ''' Reads inside stTransaction, so rows that transaction has inserted or changed but not
    ''' committed are visible. scConnection must be the connection the transaction was started on,
    ''' and it stays open and owned by the caller.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As DataRow
        ' Stays Nothing unless a row comes back.
        Dim drDataRow As DataRow = Nothing

        Try
            ' Every row, no order; only the first is kept.
            Dim strQuery As String = "SELECT [ScannedID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD] FROM [kbScanned]"

            ' The command must carry the transaction, because SqlClient rejects a command without
            ' it on a connection that has a pending local transaction.
            Using cmdCommand As SqlCommand = New SqlCommand(strQuery, scConnection, stTransaction)

                ' The adapter runs the transaction-bound command.
                Using sdaSQLAdapter As SqlDataAdapter = New SqlDataAdapter(cmdCommand)

                    Using dtDatatable = New DataTable("kbScanned")
                        ' Sees this transaction's own uncommitted rows.
                        sdaSQLAdapter.Fill(dtDatatable)
                        If dtDatatable.Rows.Count > 0 Then
                            ' The first row in server order.
                            drDataRow = dtDatatable.Rows(0)
                        End If
                    End Using
                End Using
            End Using

        Catch oEx As System.Threading.ThreadAbortException
            Throw
        Catch oEx As Exception
            ' The transaction is left for the caller.
            Throw New System.ApplicationException("clsDbkbScanned.GetDataRow: Error retrieving data from table ""kbScanned"": " & oEx.Message, oEx)
        End Try

        ' Nothing for an empty result.
        Return drDataRow
    End Function
    #End Region

    #Region "Tables.kbScanned.GetDataRow(SqlConnection, SqlTransaction, ParamArray SqlParameter()) As DataRow - Get single data row from table"
    ''' <summary>
    ''' First row matching every parameter exactly, read inside stTransaction; rows that transaction
    ''' has not yet committed are included.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As DataRow
        ' Stays Nothing unless a row matches.
        Dim drDataRow As DataRow = Nothing

        Try
            Dim strQuery As String
            Dim listQuery As New List(Of String)

            strQuery = "SELECT [ScannedID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD] FROM [kbScanned]"

            ' The names are checked before the command exists.
            For Each spParameter As SqlParameter In aspParams
                If Not spParameter.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
                End If
                ' One exact condition per parameter.
                listQuery.Add("[" & spParameter.ParameterName.Trim("@") & "] = " & spParameter.ParameterName)
            Next

            If listQuery.Count > 0 Then
                strQuery += " WHERE " & Join(listQuery.ToArray, " AND ")
            End If

            ' The command joins stTransaction.
            Using cmdCommand As SqlCommand = New SqlCommand(strQuery, scConnection, stTransaction)
                ' The parameters are bound.
                cmdCommand.Parameters.AddRange(aspParams)

                Using sdaSQLAdapter As SqlDataAdapter = New SqlDataAdapter(cmdCommand)

                    Using dtDatatable = New DataTable("kbScanned")
                        ' Sees this transaction's own uncommitted changes.
                        sdaSQLAdapter.Fill(dtDatatable)
                        If dtDatatable.Rows.Count > 0 Then
                            drDataRow = dtDatatable.Rows(0)
                        End If
                    End Using
                End Using
            End Using

        Catch oEx As System.Threading.ThreadAbortException
            Throw
        Catch oEx As Exception
            Throw New System.ApplicationException("clsDbkbScanned.GetDataRow: Error retrieving data from table ""kbScanned"": " & oEx.Message, oEx)
        End Try

        Return drDataRow
    End Function
    #End Region

    #Region "Tables.kbScanned.GetDataRowLike(SqlConnection, SqlTransaction, ParamArray SqlParameter()) As DataRow - Get single data row from table"
    ''' <summary>
    ''' First row of a pattern filter inside stTransaction; Nothing when no row matches.
    ''' </summary>
    Friend Shared Function GetDataRowLike(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As DataRow
        ' Stays Nothing unless a row matches.
        Dim drDataRow As DataRow = Nothing

        Try
            Dim strQuery As String
            Dim listQuery As New List(Of String)

            strQuery = "SELECT [ScannedID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD] FROM [kbScanned]"

            For Each spParameter As SqlParameter In aspParams
                If Not spParameter.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
                End If
                ' LIKE for strings, "=" otherwise.
                If TypeOf spParameter.Value Is String Then
                    listQuery.Add("[" & spParameter.ParameterName.Trim("@") & "] LIKE " & spParameter.ParameterName)
                Else
                    listQuery.Add("[" & spParameter.ParameterName.Trim("@") & "] = " & spParameter.ParameterName)
                End If
            Next

            If listQuery.Count > 0 Then
                strQuery += " WHERE " & Join(listQuery.ToArray, " AND ")
            End If

            ' The command joins stTransaction.
            Using cmdCommand As SqlCommand = New SqlCommand(strQuery, scConnection, stTransaction)
                cmdCommand.Parameters.AddRange(aspParams)

                Using sdaSQLAdapter As SqlDataAdapter = New SqlDataAdapter(cmdCommand)

                    Using dtDatatable = New DataTable("kbScanned")
                        ' All matches are fetched, and the first is kept.
                        sdaSQLAdapter.Fill(dtDatatable)
                        If dtDatatable.Rows.Count > 0 Then
                            drDataRow = dtDatatable.Rows(0)
                        End If
                    End Using
                End Using
            End Using

        Catch oEx As System.Threading.ThreadAbortException
            Throw
        Catch oEx As Exception
            Throw New System.ApplicationException("clsDbkbScanned.GetDataRow: Error retrieving data from table ""kbScanned"": " & oEx.Message, oEx)
        End Try

        Return drDataRow
    End Function
    #End Region

    #Region "Tables.kbScanned.GetDataRow(SqlConnection, SqlTransaction, Guid) As DataRow - Get single data row from table"
    ''' <summary>
    ''' Key lookup inside stTransaction. A row inserted earlier in the same transaction is found
    ''' before it is committed.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal guidScannedID As Guid) As DataRow
        ' Stays Nothing for an unknown key.
        Dim drDataRow As DataRow = Nothing

        Try
            Dim strQuery As String = "SELECT [ScannedID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD] FROM [kbScanned] WHERE [ScannedID] = @ScannedID"

            ' The command joins stTransaction.
            Using cmdCommand As SqlCommand = New SqlCommand(strQuery, scConnection, stTransaction)
                ' The Guid is bound as UniqueIdentifier.
                cmdCommand.Parameters.AddWithValue("@ScannedID", guidScannedID)
                Using sdaSQLAdapter As SqlDataAdapter = New SqlDataAdapter(cmdCommand)

                    Using dtDatatable = New DataTable("kbScanned")
                        ' Finds rows inserted earlier in this transaction.
                        sdaSQLAdapter.Fill(dtDatatable)
                        If dtDatatable.Rows.Count > 0 Then
                            drDataRow = dtDatatable.Rows(0)
                        End If
                    End Using
                End Using
            End Using

        Catch oEx As System.Threading.ThreadAbortException
            Throw
        Catch oEx As Exception
            Throw New System.ApplicationException("clsDbkbScanned.GetDataRow: Error retrieving data from table ""kbScanned"": " & oEx.Message, oEx)
        End Try

        Return drDataRow
    End Function
    #End Region

    #Region "Tables.kbScanned.GetDataTable(SqlConnection, SqlTransaction) As DataTable - Get datatable from table"
    ''' <summary>
    ''' Whole table inside stTransaction, including that transaction's own uncommitted changes.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As DataTable
        ' Assigned after Fill.
        Dim dtDatatable As DataTable

        Try
            Dim strQuery As String = "SELECT [ScannedID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD] FROM [kbScanned]"

            ' The command joins stTransaction.
            Using cmdCommand As SqlCommand = New SqlCommand(strQuery, scConnection, stTransaction)

                Using sdaSQLAdapter As SqlDataAdapter = New SqlDataAdapter(cmdCommand)

                    dtDatatable = New DataTable("kbScanned")
                    ' Includes this transaction's own uncommitted rows.
                    sdaSQLAdapter.Fill(dtDatatable)
                End Using
            End Using

        Catch oEx As System.Threading.ThreadAbortException
            Throw
        Catch oEx As Exception
            Throw New System.ApplicationException("clsDbkbScanned.GetDataTable: Error retrieving data from table ""kbScanned"": " & oEx.Message, oEx)
        End Try

        Return dtDatatable
    End Function
    #End Region

    #Region "Tables.kbScanned.GetDataTable(String, SqlConnection, SqlTransaction) As DataTable - Get datatable from table"
    ''' <summary>
    ''' Whole table sorted, inside stTransaction; the sort text is checked before the command runs.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As DataTable
        ' Assigned after Fill.
        Dim dtDatatable As DataTable

        Try
            ' The sort is checked before the command is built.
            Dim strQuery As String = "SELECT [ScannedID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD] FROM [kbScanned] ORDER BY " & CheckOrderBy(strOrderBy)

            ' The command joins stTransaction.
            Using cmdCommand As SqlCommand = New SqlCommand(strQuery, scConnection, stTransaction)

                Using sdaSQLAdapter As SqlDataAdapter = New SqlDataAdapter(cmdCommand)

                    dtDatatable = New DataTable("kbScanned")
                    sdaSQLAdapter.Fill(dtDatatable)
                End Using
            End Using

        Catch oEx As System.Threading.ThreadAbortException
            Throw
        Catch oEx As Exception
            Throw New System.ApplicationException("clsDbkbScanned.GetDataTable: Error retrieving data from table ""kbScanned"": " & oEx.Message, oEx)
        End Try

        Return dtDatatable
    End Function
    #End Region

    #Region "Tables.kbScanned.GetDataTable(SqlConnection, SqlTransaction, ParamArray SqlParameter()) As DataTable - Get datatable from table"
    ''' <summary>
    ''' Exact filter inside stTransaction; with no parameters, every row is returned.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As DataTable
        ' Assigned after Fill.
        Dim dtDatatable As DataTable

        Try
            Dim strQuery As String
            Dim listQuery As New List(Of String)

            strQuery = "SELECT [ScannedID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD] FROM [kbScanned]"

            For Each spParameter As SqlParameter In aspParams
                If Not spParameter.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
                End If
                ' One exact condition per parameter.
                listQuery.Add("[" & spParameter.ParameterName.Trim("@") & "] = " & spParameter.ParameterName)
            Next

            If listQuery.Count > 0 Then
                strQuery += " WHERE " & Join(listQuery.ToArray, " AND ")
            End If

            ' The command joins stTransaction.
            Using cmdCommand As SqlCommand = New SqlCommand(strQuery, scConnection, stTransaction)
                ' The parameters are bound.
                cmdCommand.Parameters.AddRange(aspParams)

                Using sdaSQLAdapter As SqlDataAdapter = New SqlDataAdapter(cmdCommand)

                    dtDatatable = New DataTable("kbScanned")
                    sdaSQLAdapter.Fill(dtDatatable)
                End Using
            End Using

        Catch oEx As System.Threading.ThreadAbortException
            Throw
        Catch oEx As Exception
            Throw New System.ApplicationException("clsDbkbScanned.GetDataTable: Error retrieving data from table ""kbScanned"": " & oEx.Message, oEx)
        End Try

        Return dtDatatable
    End Function
    #End Region

    #Region "Tables.kbScanned.GetDataTable(String, SqlConnection, SqlTransaction, ParamArray SqlParameter()) As DataTable - Get datatable from table"
    ''' <summary>
    ''' Exact filter and sort inside stTransaction.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As DataTable
        ' Assigned after Fill.
        Dim dtDatatable As DataTable

        Try
            Dim strQuery As String
            Dim listQuery As New List(Of String)

            strQuery = "SELECT [ScannedID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD] FROM [kbScanned]"

            For Each spParameter As SqlParameter In aspParams
                If Not spParameter.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
                End If
                listQuery.Add("[" & spParameter.ParameterName.Trim("@") & "] = " & spParameter.ParameterName)
            Next

            If listQuery.Count > 0 Then
                strQuery += " WHERE " & Join(listQuery.ToArray, " AND ")
            End If

            ' The sort is checked after the names.
            strQuery += " ORDER BY " + CheckOrderBy(strOrderBy)

            ' The command joins stTransaction.
            Using cmdCommand As SqlCommand = New SqlCommand(strQuery, scConnection, stTransaction)
                cmdCommand.Parameters.AddRange(aspParams)

                Using sdaSQLAdapter As SqlDataAdapter = New SqlDataAdapter(cmdCommand)

                    dtDatatable = New DataTable("kbScanned")
                    sdaSQLAdapter.Fill(dtDatatable)
                End Using
            End Using

        Catch oEx As System.Threading.ThreadAbortException
            Throw
        Catch oEx As Exception
            Throw New System.ApplicationException("clsDbkbScanned.GetDataTable: Error retrieving data from table ""kbScanned"": " & oEx.Message, oEx)
        End Try

        Return dtDatatable
    End Function
    #End Region

    #Region "Tables.kbScanned.GetDataTableLike(SqlConnection, SqlTransaction, ParamArray SqlParameter()) As DataTable - Get datatable from table"
    ''' <summary>
    ''' Pattern filter inside stTransaction; String values use LIKE with caller-supplied wildcards.
    ''' </summary>
    Friend Shared Function GetDataTableLike(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As DataTable
        ' Assigned after Fill.
        Dim dtDatatable As DataTable

        Try
            Dim strQuery As String
            Dim listQuery As New List(Of String)

            strQuery = "SELECT [ScannedID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD] FROM [kbScanned]"

            For Each spParameter As SqlParameter In aspParams
                If Not spParameter.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
                End If
                ' LIKE for strings, "=" otherwise.
                If TypeOf spParameter.Value Is String Then
                    listQuery.Add("[" & spParameter.ParameterName.Trim("@") & "] LIKE " & spParameter.ParameterName)
                Else
                    listQuery.Add("[" & spParameter.ParameterName.Trim("@") & "] = " & spParameter.ParameterName)
                End If
            Next

            If listQuery.Count > 0 Then
                strQuery += " WHERE " & Join(listQuery.ToArray, " AND ")
            End If

            ' The command joins stTransaction.
            Using cmdCommand As SqlCommand = New SqlCommand(strQuery, scConnection, stTransaction)
                cmdCommand.Parameters.AddRange(aspParams)

                Using sdaSQLAdapter As SqlDataAdapter = New SqlDataAdapter(cmdCommand)

                    dtDatatable = New DataTable("kbScanned")
                    sdaSQLAdapter.Fill(dtDatatable)
                End Using
            End Using

        Catch oEx As System.Threading.ThreadAbortException
            Throw
        Catch oEx As Exception
            Throw New System.ApplicationException("clsDbkbScanned.GetDataTable: Error retrieving data from table ""kbScanned"": " & oEx.Message, oEx)
        End Try

        Return dtDatatable
    End Function
    #End Region

    #Region "Tables.kbScanned.GetDataTableLike(String, SqlConnection, SqlTransaction, ParamArray SqlParameter()) As DataTable - Get datatable from table"
    ''' <summary>
    ''' Pattern filter and sort inside stTransaction.
    ''' </summary>
    Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As DataTable
        ' Assigned after Fill.
        Dim dtDatatable As DataTable

        Try
            Dim strQuery As String
            Dim listQuery As New List(Of String)

            strQuery = "SELECT [ScannedID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD] FROM [kbScanned]"

            For Each spParameter As SqlParameter In aspParams
                If Not spParameter.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
                End If
                If TypeOf spParameter.Value Is String Then
                    listQuery.Add("[" & spParameter.ParameterName.Trim("@") & "] LIKE " & spParameter.ParameterName)
                Else
                    listQuery.Add("[" & spParameter.ParameterName.Trim("@") & "] = " & spParameter.ParameterName)
                End If
            Next

            If listQuery.Count > 0 Then
                strQuery += " WHERE " & Join(listQuery.ToArray, " AND ")
            End If

            ' The sort is checked after the names.
            strQuery += " ORDER BY " + CheckOrderBy(strOrderBy)

            ' The command joins stTransaction.
            Using cmdCommand As SqlCommand = New SqlCommand(strQuery, scConnection, stTransaction)
                cmdCommand.Parameters.AddRange(aspParams)

                Using sdaSQLAdapter As SqlDataAdapter = New SqlDataAdapter(cmdCommand)

                    dtDatatable = New DataTable("kbScanned")
                    sdaSQLAdapter.Fill(dtDatatable)
                End Using
            End Using

        Catch oEx As System.Threading.ThreadAbortException
            Throw
        Catch oEx As Exception
            Throw New System.ApplicationException("clsDbkbScanned.GetDataTable: Error retrieving data from table ""kbScanned"": " & oEx.Message, oEx)
        End Try

        Return dtDatatable
    End Function
    #End Region

    #Region "Tables.kbScanned.GetDataTable(SqlConnection, SqlTransaction, Guid) As DataTable - Get datatable from table"
    ''' <summary>
    ''' Rows for one key inside stTransaction, as a table.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal guidScannedID As Guid) As DataTable
        ' Assigned after Fill.
        Dim dtDatatable As DataTable

        Try
            Dim strQuery As String = "SELECT [ScannedID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD] FROM [kbScanned] WHERE [ScannedID] = @ScannedID"

            ' The command joins stTransaction.
            Using cmdCommand As SqlCommand = New SqlCommand(strQuery, scConnection, stTransaction)
                cmdCommand.Parameters.AddWithValue("@ScannedID", guidScannedID)
                Using sdaSQLAdapter As SqlDataAdapter = New SqlDataAdapter(cmdCommand)

                    dtDatatable = New DataTable("kbScanned")
                    ' An unknown key gives an empty table.
                    sdaSQLAdapter.Fill(dtDatatable)
                End Using
            End Using

        Catch oEx As System.Threading.ThreadAbortException
            Throw
        Catch oEx As Exception
            Throw New System.ApplicationException("clsDbkbScanned.GetDataTable: Error retrieving data from table ""kbScanned"": " & oEx.Message, oEx)
        End Try

        Return dtDatatable
    End Function
    #End Region

    #Region "Tables.kbScanned.GetDataTable(String, SqlConnection, SqlTransaction, Guid) As DataTable - Get datatable from table"
    ''' <summary>
    ''' Rows for one key, sorted, inside stTransaction.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal guidScannedID As Guid) As DataTable
        ' Assigned after Fill.
        Dim dtDatatable As DataTable

        Try
            ' The sort is checked before the command is built.
            Dim strQuery As String = "SELECT [ScannedID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD] FROM [kbScanned] WHERE [ScannedID] = @ScannedID ORDER BY " & CheckOrderBy(strOrderBy)

            ' The command joins stTransaction.
            Using cmdCommand As SqlCommand = New SqlCommand(strQuery, scConnection, stTransaction)
                cmdCommand.Parameters.AddWithValue("@ScannedID", guidScannedID)
                Using sdaSQLAdapter As SqlDataAdapter = New SqlDataAdapter(cmdCommand)

                    dtDatatable = New DataTable("kbScanned")
                    sdaSQLAdapter.Fill(dtDatatable)
                End Using
            End Using

        Catch oEx As System.Threading.ThreadAbortException
            Throw
        Catch oEx As Exception
            Throw New System.ApplicationException("clsDbkbScanned.GetDataTable: Error retrieving data from table ""kbScanned"": " & oEx.Message, oEx)
        End Try

        Return dtDatatable
    End Function
    #End Region

    #Region "Tables.kbScanned.GetDataSet(SqlConnection, SqlTransaction) As DataSet - Get DataSet from table"
    ''' <summary>
    ''' Whole table as a DataSet inside stTransaction.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As DataSet
        ' Assigned after Fill.
        Dim dsDataset As DataSet

        Try
            Dim strQuery As String = "SELECT [ScannedID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD] FROM [kbScanned]"

            ' The command joins stTransaction.
            Using cmdCommand As SqlCommand = New SqlCommand(strQuery, scConnection, stTransaction)

                Using sdaSQLAdapter As SqlDataAdapter = New SqlDataAdapter(cmdCommand)

                    dsDataset = New DataSet()
                    ' The table is named "kbScanned".
                    sdaSQLAdapter.Fill(dsDataset, "kbScanned")

                End Using
            End Using

        Catch oEx As System.Threading.ThreadAbortException
            Throw
        Catch oEx As Exception
            Throw New System.ApplicationException("clsDbkbScanned.GetDataSet: Error retrieving data from table ""kbScanned"": " & oEx.Message, oEx)
        End Try

        Return dsDataset
    End Function
    #End Region

    #Region "Tables.kbScanned.GetDataSet(String, SqlConnection, SqlTransaction) As DataSet - Get DataSet from table"
    ''' <summary>
    ''' Whole table as a sorted DataSet inside stTransaction.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As DataSet
        ' Assigned after Fill.
        Dim dsDataset As DataSet

        Try
            ' The sort is checked before the command is built.
            Dim strQuery As String = "SELECT [ScannedID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD] FROM [kbScanned] ORDER BY " & CheckOrderBy(strOrderBy)

            Using cmdCommand As SqlCommand = New SqlCommand(strQuery, scConnection, stTransaction)

                Using sdaSQLAdapter As SqlDataAdapter = New SqlDataAdapter(cmdCommand)

                    dsDataset = New DataSet()
                    ' The sorted rows go into the "kbScanned" table.
                    sdaSQLAdapter.Fill(dsDataset, "kbScanned")

                End Using
            End Using

        Catch oEx As System.Threading.ThreadAbortException
            Throw
        Catch oEx As Exception
            Throw New System.ApplicationException("clsDbkbScanned.GetDataSet: Error retrieving data from table ""kbScanned"": " & oEx.Message, oEx)
        End Try

        Return dsDataset
    End Function
    #End Region

    #Region "Tables.kbScanned.GetDataSet(SqlConnection, SqlTransaction, ParamArray SqlParameter()) As DataSet - Get DataSet from table"
    ''' <summary>
    ''' Exact filter as a DataSet inside stTransaction.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As DataSet
        ' Assigned after Fill.
        Dim dsDataset As DataSet

        Try
            Dim strQuery As String
            Dim listQuery As New List(Of String)

            strQuery = "SELECT [ScannedID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD] FROM [kbScanned]"

            For Each spParameter As SqlParameter In aspParams
                If Not spParameter.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
                End If
                ' One exact condition per parameter.
                listQuery.Add("[" & spParameter.ParameterName.Trim("@") & "] = " & spParameter.ParameterName)
            Next

            If listQuery.Count > 0 Then
                strQuery += " WHERE " & Join(listQuery.ToArray, " AND ")
            End If

            ' The command joins stTransaction.
            Using cmdCommand As SqlCommand = New SqlCommand(strQuery, scConnection, stTransaction)
                ' The parameters are bound.
                cmdCommand.Parameters.AddRange(aspParams)

                Using sdaSQLAdapter As SqlDataAdapter = New SqlDataAdapter(cmdCommand)

                    dsDataset = New DataSet()
                    sdaSQLAdapter.Fill(dsDataset, "kbScanned")

                End Using
            End Using

        Catch oEx As System.Threading.ThreadAbortException
            Throw
        Catch oEx As Exception
            Throw New System.ApplicationException("clsDbkbScanned.GetDataSet: Error retrieving data from table ""kbScanned"": " & oEx.Message, oEx)
        End Try

        Return dsDataset
    End Function
    #End Region

    #Region "Tables.kbScanned.GetDataSet(String, SqlConnection, SqlTransaction, ParamArray SqlParameter()) As DataSet - Get DataSet from table"
    ''' <summary>
    ''' Exact filter and sort as a DataSet inside stTransaction.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As DataSet
        ' Assigned after Fill.
        Dim dsDataset As DataSet

        Try
            Dim strQuery As String
            Dim listQuery As New List(Of String)

            strQuery = "SELECT [ScannedID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD] FROM [kbScanned]"

            For Each spParameter As SqlParameter In aspParams
                If Not spParameter.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
                End If
                listQuery.Add("[" & spParameter.ParameterName.Trim("@") & "] = " & spParameter.ParameterName)
            Next

            If listQuery.Count > 0 Then
                strQuery += " WHERE " & Join(listQuery.ToArray, " AND ")
            End If

            ' The sort is checked after the names.
            strQuery += " ORDER BY " + CheckOrderBy(strOrderBy)

            ' The command joins stTransaction.
            Using cmdCommand As SqlCommand = New SqlCommand(strQuery, scConnection, stTransaction)
                cmdCommand.Parameters.AddRange(aspParams)

                Using sdaSQLAdapter As SqlDataAdapter = New SqlDataAdapter(cmdCommand)

                    dsDataset = New DataSet()
                    sdaSQLAdapter.Fill(dsDataset, "kbScanned")

                End Using
            End Using

        Catch oEx As System.Threading.ThreadAbortException
            Throw
        Catch oEx As Exception
            Throw New System.ApplicationException("clsDbkbScanned.GetDataSet: Error retrieving data from table ""kbScanned"": " & oEx.Message, oEx)
        End Try

        Return dsDataset
    End Function
    #End Region

    #Region "Tables.kbScanned.GetDataSetLike(SqlConnection, SqlTransaction, ParamArray SqlParameter()) As DataSet - Get DataSet from table"
    ''' <summary>
    ''' Pattern filter as a DataSet inside stTransaction.
    ''' </summary>
    Friend Shared Function GetDataSetLike(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As DataSet
        ' Assigned after Fill.
        Dim dsDataset As DataSet

        Try
            Dim strQuery As String
            Dim listQuery As New List(Of String)

            strQuery = "SELECT [ScannedID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD] FROM [kbScanned]"

            For Each spParameter As SqlParameter In aspParams
                If Not spParameter.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
                End If
                ' LIKE for strings, "=" otherwise.
                If TypeOf spParameter.Value Is String Then
                    listQuery.Add("[" & spParameter.ParameterName.Trim("@") & "] LIKE " & spParameter.ParameterName)
                Else
                    listQuery.Add("[" & spParameter.ParameterName.Trim("@") & "] = " & spParameter.ParameterName)
                End If
            Next

            If listQuery.Count > 0 Then
                strQuery += " WHERE " & Join(listQuery.ToArray, " AND ")
            End If

            ' The command joins stTransaction.
            Using cmdCommand As SqlCommand = New SqlCommand(strQuery, scConnection, stTransaction)
                cmdCommand.Parameters.AddRange(aspParams)

                Using sdaSQLAdapter As SqlDataAdapter = New SqlDataAdapter(cmdCommand)

                    dsDataset = New DataSet()
                    sdaSQLAdapter.Fill(dsDataset, "kbScanned")

                End Using
            End Using

        Catch oEx As System.Threading.ThreadAbortException
            Throw
        Catch oEx As Exception
            Throw New System.ApplicationException("clsDbkbScanned.GetDataSet: Error retrieving data from table ""kbScanned"": " & oEx.Message, oEx)
        End Try

        Return dsDataset
    End Function
    #End Region

    #Region "Tables.kbScanned.GetDataSetLike(String, SqlConnection, SqlTransaction, ParamArray SqlParameter()) As DataSet - Get DataSet from table"
    ''' <summary>
    ''' Pattern filter and sort as a DataSet inside stTransaction.
    ''' </summary>
    Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As DataSet
        ' Assigned after Fill.
        Dim dsDataset As DataSet

        Try
            Dim strQuery As String
            Dim listQuery As New List(Of String)

            strQuery = "SELECT [ScannedID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD] FROM [kbScanned]"

            For Each spParameter As SqlParameter In aspParams
                If Not spParameter.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
                End If
                If TypeOf spParameter.Value Is String Then
                    listQuery.Add("[" & spParameter.ParameterName.Trim("@") & "] LIKE " & spParameter.ParameterName)
                Else
                    listQuery.Add("[" & spParameter.ParameterName.Trim("@") & "] = " & spParameter.ParameterName)
                End If
            Next

            If listQuery.Count > 0 Then
                strQuery += " WHERE " & Join(listQuery.ToArray, " AND ")
            End If

            ' The sort is checked after the names.
            strQuery += " ORDER BY " + CheckOrderBy(strOrderBy)

            ' The command joins stTransaction.
            Using cmdCommand As SqlCommand = New SqlCommand(strQuery, scConnection, stTransaction)
                cmdCommand.Parameters.AddRange(aspParams)

                Using sdaSQLAdapter As SqlDataAdapter = New SqlDataAdapter(cmdCommand)

                    dsDataset = New DataSet()
                    sdaSQLAdapter.Fill(dsDataset, "kbScanned")

                End Using
            End Using

        Catch oEx As System.Threading.ThreadAbortException
            Throw
        Catch oEx As Exception
            Throw New System.ApplicationException("clsDbkbScanned.GetDataSet: Error retrieving data from table ""kbScanned"": " & oEx.Message, oEx)
        End Try

        Return dsDataset
    End Function
    #End Region

    #Region "Tables.kbScanned.GetDataSet(SqlConnection, SqlTransaction, Guid) As DataSet - Get DataSet from table"
    ''' <summary>
    ''' Rows for one key as a DataSet inside stTransaction.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal guidScannedID As Guid) As DataSet
        ' Assigned after Fill.
        Dim dsDataset As DataSet

        Try
            Dim strQuery As String = "SELECT [ScannedID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD] FROM [kbScanned] WHERE [ScannedID] = @ScannedID"

            ' The command joins stTransaction.
            Using cmdCommand As SqlCommand = New SqlCommand(strQuery, scConnection, stTransaction)
                ' The Guid is bound as UniqueIdentifier.
                cmdCommand.Parameters.AddWithValue("@ScannedID", guidScannedID)
                Using sdaSQLAdapter As SqlDataAdapter = New SqlDataAdapter(cmdCommand)

                    dsDataset = New DataSet()
                    sdaSQLAdapter.Fill(dsDataset, "kbScanned")

                End Using
            End Using

        Catch oEx As System.Threading.ThreadAbortException
            Throw
        Catch oEx As Exception
            Throw New System.ApplicationException("clsDbkbScanned.GetDataSet: Error retrieving data from table ""kbScanned"": " & oEx.Message, oEx)
        End Try

        Return dsDataset
    End Function
    #End Region

    #Region "Tables.kbScanned.GetRecord(SqlConnection, SqlTransaction, Guid) As DataSet - Get DataSet from table"
    ''' <summary>
    ''' Same as GetDataSet(SqlConnection, SqlTransaction, Guid) under the GetRecord name.
    ''' </summary>
    Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal guidScannedID As Guid) As DataSet
        ' Assigned after Fill.
        Dim dsDataset As DataSet

        Try
            Dim strQuery As String = "SELECT [ScannedID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD] FROM [kbScanned] WHERE [ScannedID] = @ScannedID"

            ' The command joins stTransaction.
            Using cmdCommand As SqlCommand = New SqlCommand(strQuery, scConnection, stTransaction)
                cmdCommand.Parameters.AddWithValue("@ScannedID", guidScannedID)
                Using sdaSQLAdapter As SqlDataAdapter = New SqlDataAdapter(cmdCommand)

                    dsDataset = New DataSet()
                    sdaSQLAdapter.Fill(dsDataset, "kbScanned")

                End Using
            End Using

        Catch oEx As System.Threading.ThreadAbortException
            Throw
        Catch oEx As Exception
            ' Wrapped with the GetRecord prefix.
            Throw New System.ApplicationException("clsDbkbScanned.GetRecord: Error retrieving data from table ""kbScanned"": " & oEx.Message, oEx)
        End Try

        Return dsDataset
    End Function
    #End Region

    #Region "Tables.kbScanned.GetRecord(SqlConnection, SqlTransaction, ParamArray SqlParameter()) As DataSet - Get DataSet from table"
    ''' <summary>
    ''' Same as GetDataSet(SqlConnection, SqlTransaction, ParamArray) under the GetRecord name.
    ''' </summary>
    Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As DataSet
        ' Assigned after Fill.
        Dim dsDataset As DataSet

        Try
            Dim strQuery As String
            Dim listQuery As New List(Of String)

            strQuery = "SELECT [ScannedID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD] FROM [kbScanned]"

            For Each spParameter As SqlParameter In aspParams
                If Not spParameter.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
                End If
                ' One exact condition per parameter.
                listQuery.Add("[" & spParameter.ParameterName.Trim("@") & "] = " & spParameter.ParameterName)
            Next

            If listQuery.Count > 0 Then
                strQuery += " WHERE " & Join(listQuery.ToArray, " AND ")
            End If

            ' The command joins stTransaction.
            Using cmdCommand As SqlCommand = New SqlCommand(strQuery, scConnection, stTransaction)
                cmdCommand.Parameters.AddRange(aspParams)

                Using sdaSQLAdapter As SqlDataAdapter = New SqlDataAdapter(cmdCommand)

                    dsDataset = New DataSet()
                    sdaSQLAdapter.Fill(dsDataset, "kbScanned")

                End Using
            End Using

        Catch oEx As System.Threading.ThreadAbortException
            Throw
        Catch oEx As Exception
            ' Wrapped with the GetRecord prefix.
            Throw New System.ApplicationException("clsDbkbScanned.GetRecord: Error retrieving data from table ""kbScanned"": " & oEx.Message, oEx)
        End Try

        Return dsDataset
    End Function
    #End Region

    #Region "Tables.kbScanned.GetRecordLike(SqlConnection, SqlTransaction, ParamArray SqlParameter()) As DataSet - Get DataSet from table"
    ''' <summary>
    ''' Same as GetDataSetLike(SqlConnection, SqlTransaction, ParamArray) under the GetRecord name.
    ''' </summary>
    Friend Shared Function GetRecordLike(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As DataSet
        ' Assigned after Fill.
        Dim dsDataset As DataSet

        Try
            Dim strQuery As String
            Dim listQuery As New List(Of String)

            strQuery = "SELECT [ScannedID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD] FROM [kbScanned]"

            For Each spParameter As SqlParameter In aspParams
                If Not spParameter.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
                End If
                ' LIKE for strings, "=" otherwise.
                If TypeOf spParameter.Value Is String Then
                    listQuery.Add("[" & spParameter.ParameterName.Trim("@") & "] LIKE " & spParameter.ParameterName)
                Else
                    listQuery.Add("[" & spParameter.ParameterName.Trim("@") & "] = " & spParameter.ParameterName)
                End If
            Next

            If listQuery.Count > 0 Then
                strQuery += " WHERE " & Join(listQuery.ToArray, " AND ")
            End If

            ' The command joins stTransaction.
            Using cmdCommand As SqlCommand = New SqlCommand(strQuery, scConnection, stTransaction)
                cmdCommand.Parameters.AddRange(aspParams)

                Using sdaSQLAdapter As SqlDataAdapter = New SqlDataAdapter(cmdCommand)

                    dsDataset = New DataSet()
                    sdaSQLAdapter.Fill(dsDataset, "kbScanned")

                End Using
            End Using

        Catch oEx As System.Threading.ThreadAbortException
            Throw
        Catch oEx As Exception
            ' Wrapped with the GetRecord prefix.
            Throw New System.ApplicationException("clsDbkbScanned.GetRecord: Error retrieving data from table ""kbScanned"": " & oEx.Message, oEx)
        End Try

        Return dsDataset
    End Function
    #End Region

    #End Region

    #Region "Tables.kbScanned.Delete - Delete one or more rows"

    #Region "Tables.kbScanned.Delete(Guid) - Delete one or more rows"
    ''' <summary>
    ''' Removes every row whose ScannedID equals the key, on a connection of its own, as a separate
    ''' autocommit statement. An unknown key deletes nothing and raises no error, because the
    ''' affected-row count is not checked.
    ''' </summary>
    Friend Shared Sub Delete(ByVal guidScannedID As Guid)

        ' Opening, building and executing are all covered, so every failure carries the Delete
        ' prefix.
        Try
            ' Fixed text; the key is the only input.
            Dim strQuery As String = "DELETE FROM [kbScanned] WHERE [ScannedID] = @ScannedID"

            ' Own connection, so the delete commits as soon as it runs.
            Using scConnection As SqlConnection = New SqlConnection(g_strConnectionString)
                scConnection.Open

                ' The command is disposed before the connection.
                Using cmdCommand As SqlCommand = New SqlCommand(strQuery, scConnection)

                    ' AddWithValue types the parameter as UniqueIdentifier from the Guid, matching
                    ' the explicit typing in Insert and Update.
                    cmdCommand.Parameters.AddWithValue("@ScannedID", guidScannedID)
                    ' The row count is ignored, so an unknown key and a successful delete look
                    ' alike to the caller.
                    cmdCommand.ExecuteNonQuery()
                End Using

                ' Returns the connection to the pool; Dispose covers exceptions.
                scConnection.Close()
            End Using

        Catch oEx As System.Threading.ThreadAbortException
            Throw
        Catch oEx As Exception
            ' Wrapped with the Delete prefix.
            Throw New System.ApplicationException("clsDbkbScanned.Delete: Error deleting data from table ""kbScanned"": " & oEx.Message, oEx)
        End Try

    End Sub
    #End Region

    #Region "Tables.kbScanned.Delete(SqlConnection, Guid) - Delete one or more rows"
    ''' <summary>
    ''' Delete on the caller's connection, which must already be open because ExecuteNonQuery does
    ''' not open it. It must have no pending transaction; otherwise use the overload below.
    ''' </summary>
    Friend Shared Sub Delete(ByVal scConnection As SqlConnection, ByVal guidScannedID As Guid)
        ' Delete on the caller's connection, which is neither opened nor closed here.
        Try
            ' Fixed text; only the key varies.
            Dim strQuery As String = "DELETE FROM [kbScanned] WHERE [ScannedID] = @ScannedID"

            ' Only the command is disposed.
            Using cmdCommand As SqlCommand = New SqlCommand(strQuery, scConnection)

                cmdCommand.Parameters.AddWithValue("@ScannedID", guidScannedID)
                ' Throws InvalidOperationException if scConnection is closed; that exception is
                ' wrapped below.
                cmdCommand.ExecuteNonQuery()
            End Using

        Catch oEx As System.Threading.ThreadAbortException
            Throw
        Catch oEx As Exception
            ' Wrapped with the Delete prefix.
            Throw New System.ApplicationException("clsDbkbScanned.Delete: Error deleting data from table ""kbScanned"": " & oEx.Message, oEx)
        End Try

    End Sub
    #End Region

    #Region "Tables.kbScanned.Delete(SqlConnection, SqlTransaction, Guid) - Delete one or more rows"
    ''' <summary>
    ''' Delete inside stTransaction. Other connections still see the row until the caller commits,
    ''' and a rollback restores it.
    ''' </summary>
    Friend Shared Sub Delete(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal guidScannedID As Guid)
        ' The delete runs inside stTransaction and is not committed here.
        Try
            ' Fixed text; only the key varies.
            Dim strQuery As String = "DELETE FROM [kbScanned] WHERE [ScannedID] = @ScannedID"

            ' The command joins stTransaction, which must belong to scConnection.
            Using cmdCommand As SqlCommand = New SqlCommand(strQuery, scConnection, stTransaction)

                cmdCommand.Parameters.AddWithValue("@ScannedID", guidScannedID)
                ' The row count is ignored, as in the other Delete forms.
                cmdCommand.ExecuteNonQuery()
            End Using

        Catch oEx As System.Threading.ThreadAbortException
            Throw
        Catch oEx As Exception
            ' The transaction is left for the caller to commit or roll back.
            Throw New System.ApplicationException("clsDbkbScanned.Delete: Error deleting data from table ""kbScanned"": " & oEx.Message, oEx)
        End Try

    End Sub
    #End Region

    #End Region

    #Region "Tables.kbScanned.CheckOrderBy(String) As String - Validate sort expression"
    ''' <summary>
    ''' Checks the sort text, the only caller string placed into the SQL itself rather than bound as
    ''' a parameter. The pattern allows only a comma-separated list of names (letters, digits,
    ''' underscore, square brackets and dots), each with an optional ASC or DESC. So
    ''' "[ScannedDateTime] DESC, ScannedData" passes, while "LEN(ScannedData)" fails on the
    ''' parentheses, "ScannedData DELETE FROM kbScanned" on the words after the name, and any text
    ''' with a quote, semicolon or dash fails as well.
    ''' </summary>
    Private Shared Function CheckOrderBy(ByVal strOrderBy As String) As String
        ' The pattern is case-insensitive, so "asc" and "Desc" pass, and it allows spaces around
        ' commas. For example, "ScannedData asc ,ScannedID" matches as one name, then ASC, then a
        ' comma and a second name. A dotted name such as "kbScanned.ScannedData" passes too.
        ' Because \w covers digits, "1" passes as well, and ORDER BY 1 sorts by the first selected
        ' column, ScannedID. Nothing skips the test entirely, and an empty or all-blank string
        ' matches because the whole list is optional; either is returned as it is.
        If strOrderBy IsNot Nothing AndAlso Not Regex.IsMatch(strOrderBy, "^\s*([\w\[\]\.]+(\s+(ASC|DESC))?(\s*,\s*[\w\[\]\.]+(\s+(ASC|DESC))?)*)?\s*$", RegexOptions.IgnoreCase) Then
            ' Every caller runs this check inside its own Try. A rejected expression therefore
            ' reaches the caller as that method's ApplicationException, with this one as
            ' InnerException, and no connection has been opened and no command sent by then.
            Throw New ApplicationException("Invalid sort expression: " & strOrderBy)
        End If
        ' The accepted text comes back unchanged; nothing is quoted or rewritten, so it must name
        ' real kbScanned columns in valid ORDER BY form.
        Return strOrderBy
    End Function
    #End Region

End Class
