Imports System.Data.SqlClient


''' <summary>
''' Shared data access for the kbRFiDBuffer table; the class has no instance state. Each operation
''' comes in up to three forms. The first opens and closes its own connection from
''' mdlStart.g_strConnectionString. The second uses a connection the caller owns. The third also
''' enlists in the caller's SqlTransaction. Apart from the two Delete overloads without a Guid,
''' failures are rethrown as an ApplicationException that keeps the original as InnerException.
''' </summary>
Friend NotInheritable Class clsDbkbRFiDBuffer
#Region " Helpers "

    ''' <summary>
    ''' These are the only column names an ORDER BY may use. A column added to the table cannot be
    ''' sorted on until it is also listed here.
    ''' </summary>
    Private Shared ReadOnly astrSortColumns As String() = {"RFiDBufferID", "ScannedDateTime", "ScannedData", "ScannedIsRFiD"}

    ''' <summary>
    ''' Checks a caller-supplied ORDER BY list and returns it unchanged, because that text is
    ''' concatenated into the SQL rather than sent as a parameter. Each comma-separated part must be
    ''' one listed column, optionally in square brackets, optionally followed by ASC or DESC in any
    ''' letter case. "ScannedDateTime DESC, [RFiDBufferID]" passes. "ScannedDateTime DESC NULLS"
    ''' (three words), "ScannedData," (empty trailing part) and "ScanTime" (unlisted column) all
    ''' throw.
    ''' </summary>
    Private Shared Function CheckOrderBy(ByVal strOrderBy As String) As String
        ' Nothing is read as an empty string, which splits into one empty part. A null or empty
        ' sort order is therefore rejected here instead of producing "ORDER BY " with nothing
        ' after it.
        For Each strPart As String In If(strOrderBy, "").Split(","c)
            ' RemoveEmptyEntries lets several spaces separate column and direction, so
            ' "ScannedData    ASC" still counts as two words.
            Dim astrWords As String() = strPart.Trim.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
            ' Trace "ScannedDateTime DESC, [RFiDBufferID]". The comma split gives "ScannedDateTime
            ' DESC" and " [RFiDBufferID]". Trim drops the leading space, and the word split gives
            ' two words and one word, so both parts pass this count. A part with no words, or with
            ' three or more, is refused here, before its column is looked up. Each part is judged
            ' on its own, so one bad part rejects the whole sort text even when every other part
            ' is valid.
            If astrWords.Length = 0 OrElse astrWords.Length > 2 Then
                ' The message repeats the whole strOrderBy, not the part that failed, and all
                ' three checks use the same wording. For "ScannedData, Foo" the reader sees both
                ' parts and must find the bad one. Inside the Get methods this exception is caught
                ' and wrapped a second time, so the caller gets it as the InnerException of the
                ' method's own ApplicationException.
                Throw New ApplicationException("Invalid sort order: " & strOrderBy)
            End If
            ' Brackets are stripped only for the list comparison. The returned string keeps them,
            ' and SQL Server accepts both the bracketed and the bare name.
            Dim strColumn As String = astrWords(0).TrimStart("["c).TrimEnd("]"c)
            ' OrdinalIgnoreCase compares the whole string with letter case folded.
            ' "scanneddatetime" and "SCANNEDDATETIME" both match the list, while "ScannedDate" and
            ' "ScannedDateTimeX" match no entry, because a partial or longer name never counts.
            ' Any stops at the first match, and with four entries the cost per part stays
            ' constant.
            If Not astrSortColumns.Any(Function(strName) String.Equals(strName, strColumn, StringComparison.OrdinalIgnoreCase)) Then
                Throw New ApplicationException("Invalid sort order: " & strOrderBy)
            End If
            ' The direction is checked only for two-word parts; a one-word part such as
            ' "ScannedData" gets SQL Server's default ascending order. "ScannedData desc" passes
            ' because case is ignored. "ScannedData DOWN" or "ScannedData 1" throws, so no word
            ' other than ASC or DESC can ever follow a column into the ORDER BY text.
            If astrWords.Length = 2 AndAlso Not String.Equals(astrWords(1), "ASC", StringComparison.OrdinalIgnoreCase) AndAlso Not String.Equals(astrWords(1), "DESC", StringComparison.OrdinalIgnoreCase) Then
                Throw New ApplicationException("Invalid sort order: " & strOrderBy)
            End If
        Next
        ' The caller's own string is returned, not a rebuilt one, so its spacing and letter case
        ' reach the SQL exactly as written.
        Return strOrderBy
    End Function

#End Region
#Region " Insert "

    ''' <summary>
    ''' Inserts one reading on its own connection and returns its new key. The key is created here
    ''' with Guid.NewGuid before the insert, so the caller has it without reading the row back. Any
    ''' argument passed as Nothing is stored as NULL.
    ''' </summary>
    Friend Shared Function Insert(ByVal dtScannedDateTime As System.Nullable(Of DateTime), ByVal strScannedData As String, ByVal blnScannedIsRFiD As System.Nullable(Of Boolean)) As Guid
        ' The Try covers every step, including opening the connection. A bad value in
        ' mdlStart.g_strConnectionString or an unreachable server therefore reaches the caller as
        ' the same wrapped ApplicationException as a rejected insert, and the cause has to be read
        ' from InnerException.
        Try
            ' Columns and placeholders pair up by position in this text, while SqlClient binds
            ' each placeholder to a parameter by name. The Add calls below may therefore come in
            ' any order, but every placeholder needs a parameter with exactly its name, including
            ' the '@'. Renaming a placeholder here means renaming its Add call too, or execution
            ' fails for the missing parameter.
            Dim strSQL As String = "INSERT INTO [kbRFiDBuffer] ([RFiDBufferID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD]) VALUES (@RFiDBufferID, @ScannedDateTime, @ScannedData, @ScannedIsRFiD)"
            ' Guid.NewGuid gives a random key, so RFiDBufferID says nothing about when a reading
            ' was stored. Sorting by it does not list readings in scan order; ScannedDateTime is
            ' the column that carries time.
            Dim guidRFiDBufferID = Guid.NewGuid()

            ' A fresh SqlConnection is made for each call. Under SqlClient's default pooling,
            ' unless the connection string turns it off, Open normally takes a pooled physical
            ' connection and End Using hands it back, so frequent inserts do not each pay for a
            ' new login.
            Using scConnection As New SqlConnection(mdlStart.g_strConnectionString)
                scConnection.Open()

                Using scCommand As New SqlCommand(strSQL, scConnection)
                    ' The key parameter is typed UniqueIdentifier explicitly instead of being
                    ' inferred from its value, so the Guid travels to the server as a SQL
                    ' uniqueidentifier.
                    scCommand.Parameters.Add("@RFiDBufferID", SqlDbType.UniqueIdentifier).Value = guidRFiDBufferID
                    ' Nothing must be turned into DBNull.Value. SqlClient treats a parameter whose
                    ' Value is Nothing as not supplied and the statement fails, while DBNull.Value
                    ' stores SQL NULL.
                    If dtScannedDateTime Is Nothing Then
                        scCommand.Parameters.Add("@ScannedDateTime", SqlDbType.DateTime).Value = DBNull.Value
                    Else
                        ' SqlDbType.DateTime covers 1753-01-01 through 9999-12-31 and rounds to
                        ' steps of about 3.33 ms. DateTime.MinValue therefore fails to convert and
                        ' surfaces as the wrapped ApplicationException. 12:00:00.002 is stored as
                        ' 12:00:00.003, so two scans a millisecond apart can share a stored time
                        ' and tie when sorted by ScannedDateTime.
                        scCommand.Parameters.Add("@ScannedDateTime", SqlDbType.DateTime).Value = dtScannedDateTime
                    End If
                    If strScannedData Is Nothing Then
                        scCommand.Parameters.Add("@ScannedData", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        ' With no Size set, the parameter length follows the string. An empty
                        ' string is stored as an empty value, not as NULL; only Nothing becomes
                        ' NULL.
                        scCommand.Parameters.Add("@ScannedData", SqlDbType.NVarChar).Value = strScannedData
                    End If
                    If blnScannedIsRFiD Is Nothing Then
                        scCommand.Parameters.Add("@ScannedIsRFiD", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        ' Assigning a Nullable(Of Boolean) that holds a value boxes the plain
                        ' Boolean, so True is stored as bit 1 and False as bit 0. Only a Nullable
                        ' with no value takes the DBNull branch above.
                        scCommand.Parameters.Add("@ScannedIsRFiD", SqlDbType.Bit).Value = blnScannedIsRFiD
                    End If
                    ' The affected-row count is not checked. Success means only that the server
                    ' accepted the statement.
                    scCommand.ExecuteNonQuery()
                End Using

                ' Close is explicit here, but End Using also disposes the connection when the
                ' insert throws, so the connection is not left open on failure.
                scConnection.Close()
            End Using

            ' Reaching this Return means ExecuteNonQuery and both Using blocks finished; an
            ' exception at any earlier step sends control to a Catch instead. A caller therefore
            ' never receives a key for an insert that the server refused.
            Return guidRFiDBufferID

        Catch excError As System.Threading.ThreadAbortException
            ' Throw without an operand rethrows the same ThreadAbortException with its original
            ' stack. This Catch has to stay above the general one: Catch clauses are tried in
            ' order, and the Exception clause would otherwise turn a thread abort into an
            ' ApplicationException. Every method in this class that has a Try ends with this same
            ' pair of Catch blocks.
            Throw
        Catch excError As Exception
            ' The message names method and table. The server error, with its number and text,
            ' remains available through InnerException.
            Throw New ApplicationException("clsDbkbRFiDBuffer.Insert: Error inserting record to table ""kbRFiDBuffer"": " & excError.Message, excError)
        End Try

    End Function

    ''' <summary>
    ''' Same insert, but the caller chooses the key, for when the id must be known or shared before
    ''' the row exists. Nothing for any value argument stores NULL.
    ''' </summary>
    Friend Shared Sub Insert(ByVal guidRFiDBufferID As Guid, ByVal dtScannedDateTime As System.Nullable(Of DateTime), ByVal strScannedData As String, ByVal blnScannedIsRFiD As System.Nullable(Of Boolean))
        ' The steps and NULL handling match the Function form above. The only difference is that
        ' the key comes from the caller instead of Guid.NewGuid, and nothing is returned because
        ' the caller already holds it.
        Try
            Dim strSQL As String = "INSERT INTO [kbRFiDBuffer] ([RFiDBufferID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD]) VALUES (@RFiDBufferID, @ScannedDateTime, @ScannedData, @ScannedIsRFiD)"

            Using scConnection As New SqlConnection(mdlStart.g_strConnectionString)
                scConnection.Open()

                Using scCommand As New SqlCommand(strSQL, scConnection)
                    ' The key is written exactly as given. Whether the table refuses a key it
                    ' already holds depends on the table's own constraints, which this code does
                    ' not check. Any refusal arrives as the wrapped ApplicationException with the
                    ' server's error inside.
                    scCommand.Parameters.Add("@RFiDBufferID", SqlDbType.UniqueIdentifier).Value = guidRFiDBufferID
                    If dtScannedDateTime Is Nothing Then
                        scCommand.Parameters.Add("@ScannedDateTime", SqlDbType.DateTime).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@ScannedDateTime", SqlDbType.DateTime).Value = dtScannedDateTime
                    End If
                    If strScannedData Is Nothing Then
                        scCommand.Parameters.Add("@ScannedData", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@ScannedData", SqlDbType.NVarChar).Value = strScannedData
                    End If
                    If blnScannedIsRFiD Is Nothing Then
                        scCommand.Parameters.Add("@ScannedIsRFiD", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@ScannedIsRFiD", SqlDbType.Bit).Value = blnScannedIsRFiD
                    End If
                    scCommand.ExecuteNonQuery()
                End Using

                scConnection.Close()
            End Using
        Catch excError As System.Threading.ThreadAbortException
            Throw
        Catch excError As Exception
            ' All six Insert overloads share this message prefix, so the text alone does not show
            ' which overload failed. The stack trace of the ApplicationException and its
            ' InnerException do show it.
            Throw New ApplicationException("clsDbkbRFiDBuffer.Insert: Error inserting record to table ""kbRFiDBuffer"": " & excError.Message, excError)
        End Try

    End Sub

    ''' <summary>
    ''' Inserts on a connection the caller owns and returns the generated key. The connection must
    ''' already be open, because ExecuteNonQuery does not open it, and this method leaves it open.
    ''' If a local transaction is pending on that connection, use the transaction overload instead;
    ''' SqlClient refuses a command that lacks the transaction on such a connection.
    ''' </summary>
    Friend Shared Function Insert(ByVal scConnection As SqlConnection, ByVal dtScannedDateTime As System.Nullable(Of DateTime), ByVal strScannedData As String, ByVal blnScannedIsRFiD As System.Nullable(Of Boolean)) As Guid
        Try
            Dim strSQL As String = "INSERT INTO [kbRFiDBuffer] ([RFiDBufferID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD]) VALUES (@RFiDBufferID, @ScannedDateTime, @ScannedData, @ScannedIsRFiD)"
            ' The key exists before the command is built, but it is handed back only at the Return
            ' after ExecuteNonQuery. A failure on the caller's connection therefore yields an
            ' exception and no key.
            Dim guidRFiDBufferID = Guid.NewGuid()

            ' No Using for the connection here. Its lifetime belongs to the caller, and only the
            ' command is disposed.
            Using scCommand As New SqlCommand(strSQL, scConnection)
                scCommand.Parameters.Add("@RFiDBufferID", SqlDbType.UniqueIdentifier).Value = guidRFiDBufferID
                If dtScannedDateTime Is Nothing Then
                    scCommand.Parameters.Add("@ScannedDateTime", SqlDbType.DateTime).Value = DBNull.Value
                Else
                    scCommand.Parameters.Add("@ScannedDateTime", SqlDbType.DateTime).Value = dtScannedDateTime
                End If
                If strScannedData Is Nothing Then
                    scCommand.Parameters.Add("@ScannedData", SqlDbType.NVarChar).Value = DBNull.Value
                Else
                    scCommand.Parameters.Add("@ScannedData", SqlDbType.NVarChar).Value = strScannedData
                End If
                If blnScannedIsRFiD Is Nothing Then
                    scCommand.Parameters.Add("@ScannedIsRFiD", SqlDbType.Bit).Value = DBNull.Value
                Else
                    scCommand.Parameters.Add("@ScannedIsRFiD", SqlDbType.Bit).Value = blnScannedIsRFiD
                End If
                ' On a closed connection ExecuteNonQuery throws InvalidOperationException before
                ' anything reaches the server; that is wrapped below like a server error. This
                ' method neither opens nor closes scConnection, so the caller finds it in the same
                ' open or closed state after success or failure.
                scCommand.ExecuteNonQuery()
            End Using

            Return guidRFiDBufferID

        Catch excError As System.Threading.ThreadAbortException
            Throw
        Catch excError As Exception
            ' Wrapping does not touch the caller's connection. After an exception the caller still
            ' decides whether to keep using it or to dispose it.
            Throw New ApplicationException("clsDbkbRFiDBuffer.Insert: Error inserting record to table ""kbRFiDBuffer"": " & excError.Message, excError)
        End Try

    End Function

    ''' <summary>
    ''' Insert with a caller-chosen key on the caller's open connection. The connection stays open
    ''' afterwards, and the same pending-transaction rule applies as for the overload returning a
    ''' Guid.
    ''' </summary>
    Friend Shared Sub Insert(ByVal scConnection As SqlConnection, ByVal guidRFiDBufferID As Guid, ByVal dtScannedDateTime As System.Nullable(Of DateTime), ByVal strScannedData As String, ByVal blnScannedIsRFiD As System.Nullable(Of Boolean))
        ' Combines the caller-owned connection of the previous overload with a key chosen by the
        ' caller. Parameter types, NULL handling and error wrapping are the same as in the other
        ' Insert forms.
        Try
            Dim strSQL As String = "INSERT INTO [kbRFiDBuffer] ([RFiDBufferID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD]) VALUES (@RFiDBufferID, @ScannedDateTime, @ScannedData, @ScannedIsRFiD)"

            ' No transaction is attached. Under SQL Server's default autocommit mode the row is
            ' committed as soon as the statement runs, so a rollback the caller issues later on
            ' some other transaction cannot undo it.
            Using scCommand As New SqlCommand(strSQL, scConnection)
                scCommand.Parameters.Add("@RFiDBufferID", SqlDbType.UniqueIdentifier).Value = guidRFiDBufferID
                If dtScannedDateTime Is Nothing Then
                    scCommand.Parameters.Add("@ScannedDateTime", SqlDbType.DateTime).Value = DBNull.Value
                Else
                    scCommand.Parameters.Add("@ScannedDateTime", SqlDbType.DateTime).Value = dtScannedDateTime
                End If
                If strScannedData Is Nothing Then
                    scCommand.Parameters.Add("@ScannedData", SqlDbType.NVarChar).Value = DBNull.Value
                Else
                    scCommand.Parameters.Add("@ScannedData", SqlDbType.NVarChar).Value = strScannedData
                End If
                If blnScannedIsRFiD Is Nothing Then
                    scCommand.Parameters.Add("@ScannedIsRFiD", SqlDbType.Bit).Value = DBNull.Value
                Else
                    scCommand.Parameters.Add("@ScannedIsRFiD", SqlDbType.Bit).Value = blnScannedIsRFiD
                End If
                scCommand.ExecuteNonQuery()
            End Using
        Catch excError As System.Threading.ThreadAbortException
            Throw
        Catch excError As Exception
            Throw New ApplicationException("clsDbkbRFiDBuffer.Insert: Error inserting record to table ""kbRFiDBuffer"": " & excError.Message, excError)
        End Try

    End Sub

    ''' <summary>
    ''' Inserts inside the caller's transaction and returns the generated key. The row becomes
    ''' permanent only when the caller commits. A rollback discards it even though the key has
    ''' already been handed back, so a stored key must not outlive a rolled-back transaction.
    ''' </summary>
    Friend Shared Function Insert(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal dtScannedDateTime As System.Nullable(Of DateTime), ByVal strScannedData As String, ByVal blnScannedIsRFiD As System.Nullable(Of Boolean)) As Guid
        Try
            Dim strSQL As String = "INSERT INTO [kbRFiDBuffer] ([RFiDBufferID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD]) VALUES (@RFiDBufferID, @ScannedDateTime, @ScannedData, @ScannedIsRFiD)"
            ' This method never commits or rolls back; that step always belongs to the caller. If
            ' ExecuteNonQuery throws, the new key is dropped along with the exception, and what
            ' happens to stTransaction is the caller's decision.
            Dim guidRFiDBufferID = Guid.NewGuid()

            ' The transaction must belong to scConnection, and the connection must be open;
            ' SqlClient rejects a transaction taken from another connection.
            Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                scCommand.Parameters.Add("@RFiDBufferID", SqlDbType.UniqueIdentifier).Value = guidRFiDBufferID
                If dtScannedDateTime Is Nothing Then
                    scCommand.Parameters.Add("@ScannedDateTime", SqlDbType.DateTime).Value = DBNull.Value
                Else
                    scCommand.Parameters.Add("@ScannedDateTime", SqlDbType.DateTime).Value = dtScannedDateTime
                End If
                If strScannedData Is Nothing Then
                    scCommand.Parameters.Add("@ScannedData", SqlDbType.NVarChar).Value = DBNull.Value
                Else
                    scCommand.Parameters.Add("@ScannedData", SqlDbType.NVarChar).Value = strScannedData
                End If
                If blnScannedIsRFiD Is Nothing Then
                    scCommand.Parameters.Add("@ScannedIsRFiD", SqlDbType.Bit).Value = DBNull.Value
                Else
                    scCommand.Parameters.Add("@ScannedIsRFiD", SqlDbType.Bit).Value = blnScannedIsRFiD
                End If
                ' The row stays uncommitted until the caller ends stTransaction. Until then,
                ' depending on their isolation level, other connections may wait on the locks it
                ' holds or not see it. Reads made through the transaction overloads of this class
                ' with the same stTransaction see it at once.
                scCommand.ExecuteNonQuery()
            End Using

            Return guidRFiDBufferID

        Catch excError As System.Threading.ThreadAbortException
            Throw
        Catch excError As Exception
            Throw New ApplicationException("clsDbkbRFiDBuffer.Insert: Error inserting record to table ""kbRFiDBuffer"": " & excError.Message, excError)
        End Try

    End Function

    ''' <summary>
    ''' Transactional insert with a caller-chosen key. The row is visible to other connections only
    ''' after commit, subject to their isolation level.
    ''' </summary>
    Friend Shared Sub Insert(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal guidRFiDBufferID As Guid, ByVal dtScannedDateTime As System.Nullable(Of DateTime), ByVal strScannedData As String, ByVal blnScannedIsRFiD As System.Nullable(Of Boolean))
        Try
            Dim strSQL As String = "INSERT INTO [kbRFiDBuffer] ([RFiDBufferID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD]) VALUES (@RFiDBufferID, @ScannedDateTime, @ScannedData, @ScannedIsRFiD)"

            ' A transaction that has already been committed or rolled back no longer has a
            ' connection, so passing such a stTransaction makes this command fail before the
            ' insert runs. That failure is wrapped like any other.
            Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                scCommand.Parameters.Add("@RFiDBufferID", SqlDbType.UniqueIdentifier).Value = guidRFiDBufferID
                If dtScannedDateTime Is Nothing Then
                    scCommand.Parameters.Add("@ScannedDateTime", SqlDbType.DateTime).Value = DBNull.Value
                Else
                    scCommand.Parameters.Add("@ScannedDateTime", SqlDbType.DateTime).Value = dtScannedDateTime
                End If
                If strScannedData Is Nothing Then
                    scCommand.Parameters.Add("@ScannedData", SqlDbType.NVarChar).Value = DBNull.Value
                Else
                    scCommand.Parameters.Add("@ScannedData", SqlDbType.NVarChar).Value = strScannedData
                End If
                If blnScannedIsRFiD Is Nothing Then
                    scCommand.Parameters.Add("@ScannedIsRFiD", SqlDbType.Bit).Value = DBNull.Value
                Else
                    scCommand.Parameters.Add("@ScannedIsRFiD", SqlDbType.Bit).Value = blnScannedIsRFiD
                End If
                scCommand.ExecuteNonQuery()
            End Using
        Catch excError As System.Threading.ThreadAbortException
            Throw
        Catch excError As Exception
            ' Whether stTransaction is still usable after a server error depends on that error.
            ' This method neither checks nor changes the transaction; it only wraps the exception
            ' and passes it on.
            Throw New ApplicationException("clsDbkbRFiDBuffer.Insert: Error inserting record to table ""kbRFiDBuffer"": " & excError.Message, excError)
        End Try

    End Sub

#End Region
#Region " Update "

    ''' <summary>
    ''' Overwrites all three value columns of the row with this key. Nothing for any argument writes
    ''' NULL; it does not keep the stored value. To change only some columns, use the ParamArray
    ''' overload.
    ''' </summary>
    Friend Shared Sub Update(ByVal guidRFiDBufferID As Guid, ByVal dtScannedDateTime As System.Nullable(Of DateTime), ByVal strScannedData As String, ByVal blnScannedIsRFiD As System.Nullable(Of Boolean))
        Try
            ' Example: Update(id, Nothing, "E200", True) leaves the row with ScannedDateTime NULL,
            ' ScannedData "E200" and ScannedIsRFiD 1, whatever ScannedDateTime held before. All
            ' three columns are always in the SET list, so there is no way to skip one in this
            ' overload.
            Dim strSQL As String = "UPDATE [kbRFiDBuffer] SET [ScannedDateTime] = @ScannedDateTime, [ScannedData] = @ScannedData, [ScannedIsRFiD] = @ScannedIsRFiD WHERE [RFiDBufferID] = @RFiDBufferID"

            Using scConnection As New SqlConnection(mdlStart.g_strConnectionString)
                scConnection.Open()

                Using scCommand As New SqlCommand(strSQL, scConnection)
                    ' The key appears only in the WHERE clause, so this overload can never change
                    ' RFiDBufferID itself; it only selects which row gets overwritten.
                    scCommand.Parameters.Add("@RFiDBufferID", SqlDbType.UniqueIdentifier).Value = guidRFiDBufferID
                    If dtScannedDateTime Is Nothing Then
                        scCommand.Parameters.Add("@ScannedDateTime", SqlDbType.DateTime).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@ScannedDateTime", SqlDbType.DateTime).Value = dtScannedDateTime
                    End If
                    If strScannedData Is Nothing Then
                        scCommand.Parameters.Add("@ScannedData", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@ScannedData", SqlDbType.NVarChar).Value = strScannedData
                    End If
                    If blnScannedIsRFiD Is Nothing Then
                        scCommand.Parameters.Add("@ScannedIsRFiD", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@ScannedIsRFiD", SqlDbType.Bit).Value = blnScannedIsRFiD
                    End If
                    ' The affected-row count is discarded, so an id that matches no row completes
                    ' silently with nothing changed.
                    scCommand.ExecuteNonQuery()
                End Using

                scConnection.Close()
            End Using
        Catch excError As System.Threading.ThreadAbortException
            ' By the time either Catch runs, the Using blocks have already disposed the command
            ' and the connection on the way out, so neither a thread abort nor a wrapped failure
            ' leaves this method's connection open.
            Throw
        Catch excError As Exception
            ' The wrapper keeps the server error as InnerException, for example a conversion
            ' failure on ScannedDateTime.
            Throw New ApplicationException("clsDbkbRFiDBuffer.Update: Error updating record in table ""kbRFiDBuffer"": " & excError.Message, excError)
        End Try

    End Sub

    Friend Shared Sub Update(ByVal guidRFiDBufferID As Guid, ByVal ParamArray aspParams As SqlParameter())
        Dim strSQL As String
        ' Collects one "[column] = @name" fragment per parameter, in argument order. The order
        ' changes only the SQL text, not which values end up stored.
        Dim lstParameters As New List(Of String)

        Try
            ' An empty aspParams skips this loop and leaves the statement as "UPDATE
            ' [kbRFiDBuffer] SET  WHERE [RFiDBufferID] = @RFiDBufferID". SQL Server rejects that
            ' as a syntax error, the row is unchanged, and the error comes back wrapped.
            For Each pParameter As SqlParameter In aspParams
                ' A name without '@' is refused before anything is sent, since it could not serve
                ' as both placeholder and column name.
                If pParameter.ParameterName.StartsWith("@") = False Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & pParameter.ParameterName)
                End If
                ' Only the value travels as a parameter; the name is written into the SQL text
                ' inside brackets. A name that matches no column fails on the server as an invalid
                ' column name. Example: "@ScannedIsRFiD" yields "[ScannedIsRFiD] =
                ' @ScannedIsRFiD".
                lstParameters.Add("[" & pParameter.ParameterName.TrimStart("@"c) & "] = " & pParameter.ParameterName)
            Next
            ' With "@ScannedData" and "@ScannedIsRFiD" the finished text is: UPDATE [kbRFiDBuffer]
            ' SET [ScannedData] = @ScannedData, [ScannedIsRFiD] = @ScannedIsRFiD WHERE
            ' [RFiDBufferID] = @RFiDBufferID.
            strSQL = "UPDATE [kbRFiDBuffer] SET " & String.Join(", ", lstParameters.ToArray) & " WHERE [RFiDBufferID] = @RFiDBufferID"

            ' The SQL text is complete before this line, so a name without '@' has already thrown
            ' and no connection is opened for a call that cannot succeed.
            Using scConnection As New SqlConnection(mdlStart.g_strConnectionString)
                scConnection.Open()

                Using scCommand As New SqlCommand(strSQL, scConnection)
                    ' The key is added before the caller's parameters. The caller must not pass an
                    ' "@RFiDBufferID" of its own, since the WHERE clause already uses that name.
                    scCommand.Parameters.Add("@RFiDBufferID", SqlDbType.UniqueIdentifier).Value = guidRFiDBufferID
                    ' The caller's SqlParameter objects become members of this command's
                    ' collection. SqlClient will not add a SqlParameter that already belongs to
                    ' another collection, so build fresh parameter objects for each call instead
                    ' of reusing them.
                    scCommand.Parameters.AddRange(aspParams)

                    ' CommandTimeout is not set, so the SqlCommand default of 30 seconds applies.
                    ' An update that waits longer than that on another connection's locks fails
                    ' with a timeout, which is wrapped like other errors, and the row is left
                    ' unchanged.
                    scCommand.ExecuteNonQuery()
                End Using

                scConnection.Close()
            End Using
        Catch excError As System.Threading.ThreadAbortException
            Throw
        Catch excError As Exception
            Throw New ApplicationException("clsDbkbRFiDBuffer.Update: Error updating record in table ""kbRFiDBuffer"": " & excError.Message, excError)
        End Try


    End Sub

    ''' <summary>
    ''' Full overwrite of one row on the caller's open connection, which is left open. Nothing
    ''' writes NULL, and a key that matches no row changes nothing without error.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal guidRFiDBufferID As Guid, ByVal dtScannedDateTime As System.Nullable(Of DateTime), ByVal strScannedData As String, ByVal blnScannedIsRFiD As System.Nullable(Of Boolean))
        Try
            Dim strSQL As String = "UPDATE [kbRFiDBuffer] SET [ScannedDateTime] = @ScannedDateTime, [ScannedData] = @ScannedData, [ScannedIsRFiD] = @ScannedIsRFiD WHERE [RFiDBufferID] = @RFiDBufferID"

            ' No transaction is attached. Under SQL Server's default autocommit the overwrite is
            ' permanent as soon as ExecuteNonQuery returns, so use the transaction overload when
            ' the change must stay undoable.
            Using scCommand As New SqlCommand(strSQL, scConnection)
                scCommand.Parameters.Add("@RFiDBufferID", SqlDbType.UniqueIdentifier).Value = guidRFiDBufferID
                If dtScannedDateTime Is Nothing Then
                    scCommand.Parameters.Add("@ScannedDateTime", SqlDbType.DateTime).Value = DBNull.Value
                Else
                    scCommand.Parameters.Add("@ScannedDateTime", SqlDbType.DateTime).Value = dtScannedDateTime
                End If
                If strScannedData Is Nothing Then
                    scCommand.Parameters.Add("@ScannedData", SqlDbType.NVarChar).Value = DBNull.Value
                Else
                    scCommand.Parameters.Add("@ScannedData", SqlDbType.NVarChar).Value = strScannedData
                End If
                If blnScannedIsRFiD Is Nothing Then
                    scCommand.Parameters.Add("@ScannedIsRFiD", SqlDbType.Bit).Value = DBNull.Value
                Else
                    scCommand.Parameters.Add("@ScannedIsRFiD", SqlDbType.Bit).Value = blnScannedIsRFiD
                End If
                scCommand.ExecuteNonQuery()
            End Using
        Catch excError As System.Threading.ThreadAbortException
            Throw
        Catch excError As Exception
            Throw New ApplicationException("clsDbkbRFiDBuffer.Update: Error updating record in table ""kbRFiDBuffer"": " & excError.Message, excError)
        End Try

    End Sub

    ''' <summary>
    ''' Partial update on the caller's open connection. The same naming rules hold: each parameter
    ''' name is the column name with '@' in front, and at least one parameter is needed. The
    ''' caller's parameter objects stay attached to this command afterwards.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal guidRFiDBufferID As Guid, ByVal ParamArray aspParams As SqlParameter())
        Dim strSQL As String
        Dim lstParameters As New List(Of String)

        Try
            ' Names are checked one at a time. The first name without '@' throws, and no statement
            ' is built or sent, even if the parameters before it were fine.
            For Each pParameter As SqlParameter In aspParams
                If pParameter.ParameterName.StartsWith("@") = False Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & pParameter.ParameterName)
                End If
                ' "@ScannedDateTime" turns into "[ScannedDateTime] = @ScannedDateTime"; several
                ' parameters are joined with ", ".
                lstParameters.Add("[" & pParameter.ParameterName.TrimStart("@"c) & "] = " & pParameter.ParameterName)
            Next
            strSQL = "UPDATE [kbRFiDBuffer] SET " & String.Join(", ", lstParameters.ToArray) & " WHERE [RFiDBufferID] = @RFiDBufferID"

            Using scCommand As New SqlCommand(strSQL, scConnection)
                scCommand.Parameters.Add("@RFiDBufferID", SqlDbType.UniqueIdentifier).Value = guidRFiDBufferID
                scCommand.Parameters.AddRange(aspParams)

                ' One UPDATE statement runs. Either every listed column changes, or, if the server
                ' refuses any part of it such as an unknown column, none of them do.
                scCommand.ExecuteNonQuery()
            End Using

        Catch excError As System.Threading.ThreadAbortException
            Throw
        Catch excError As Exception
            Throw New ApplicationException("clsDbkbRFiDBuffer.Update: Error updating record in table ""kbRFiDBuffer"": " & excError.Message, excError)
        End Try
    End Sub

    ''' <summary>
    ''' Full overwrite inside the caller's transaction. The change is undone if the caller rolls
    ''' back, and a missing key still raises no error.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal guidRFiDBufferID As Guid, ByVal dtScannedDateTime As System.Nullable(Of DateTime), ByVal strScannedData As String, ByVal blnScannedIsRFiD As System.Nullable(Of Boolean))
        Try
            Dim strSQL As String = "UPDATE [kbRFiDBuffer] SET [ScannedDateTime] = @ScannedDateTime, [ScannedData] = @ScannedData, [ScannedIsRFiD] = @ScannedIsRFiD WHERE [RFiDBufferID] = @RFiDBufferID"

            ' Order matters when calls are mixed in one transaction. An Insert followed by this
            ' Update of the same key finds the inserted row, because both statements run in
            ' stTransaction even though nothing is committed yet.
            Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                scCommand.Parameters.Add("@RFiDBufferID", SqlDbType.UniqueIdentifier).Value = guidRFiDBufferID
                If dtScannedDateTime Is Nothing Then
                    scCommand.Parameters.Add("@ScannedDateTime", SqlDbType.DateTime).Value = DBNull.Value
                Else
                    scCommand.Parameters.Add("@ScannedDateTime", SqlDbType.DateTime).Value = dtScannedDateTime
                End If
                If strScannedData Is Nothing Then
                    scCommand.Parameters.Add("@ScannedData", SqlDbType.NVarChar).Value = DBNull.Value
                Else
                    scCommand.Parameters.Add("@ScannedData", SqlDbType.NVarChar).Value = strScannedData
                End If
                If blnScannedIsRFiD Is Nothing Then
                    scCommand.Parameters.Add("@ScannedIsRFiD", SqlDbType.Bit).Value = DBNull.Value
                Else
                    scCommand.Parameters.Add("@ScannedIsRFiD", SqlDbType.Bit).Value = blnScannedIsRFiD
                End If
                scCommand.ExecuteNonQuery()
            End Using
        Catch excError As System.Threading.ThreadAbortException
            Throw
        Catch excError As Exception
            Throw New ApplicationException("clsDbkbRFiDBuffer.Update: Error updating record in table ""kbRFiDBuffer"": " & excError.Message, excError)
        End Try

    End Sub

    ''' <summary>
    ''' Partial update inside the caller's transaction. Only the listed columns change, and they
    ''' change only once the caller commits.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal guidRFiDBufferID As Guid, ByVal ParamArray aspParams As SqlParameter())
        Dim strSQL As String
        Dim lstParameters As New List(Of String)

        Try
            ' The '@' check runs before the command is built, so a bad name throws without
            ' touching stTransaction, and the transaction stays exactly as the caller left it.
            For Each pParameter As SqlParameter In aspParams
                If pParameter.ParameterName.StartsWith("@") = False Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & pParameter.ParameterName)
                End If
                lstParameters.Add("[" & pParameter.ParameterName.TrimStart("@"c) & "] = " & pParameter.ParameterName)
            Next
            strSQL = "UPDATE [kbRFiDBuffer] SET " & String.Join(", ", lstParameters.ToArray) & " WHERE [RFiDBufferID] = @RFiDBufferID"

            Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                scCommand.Parameters.Add("@RFiDBufferID", SqlDbType.UniqueIdentifier).Value = guidRFiDBufferID
                ' The caller's parameters join the command after the key. The whole statement runs
                ' as one step inside stTransaction, so a later rollback restores every listed
                ' column to its value before this call.
                scCommand.Parameters.AddRange(aspParams)

                scCommand.ExecuteNonQuery()
            End Using

        Catch excError As System.Threading.ThreadAbortException
            Throw
        Catch excError As Exception
            Throw New ApplicationException("clsDbkbRFiDBuffer.Update: Error updating record in table ""kbRFiDBuffer"": " & excError.Message, excError)
        End Try
    End Sub

#End Region
#Region " GetData "

    ''' <summary>
    ''' Returns the first row of the whole table, or Nothing when the table is empty. There is no
    ''' ORDER BY, so which row comes first is not defined; use GetDataTableSort when order matters.
    ''' </summary>
    Friend Shared Function GetDataRow() As DataRow
        ' drRow stays Nothing unless Fill returned at least one row, so an empty table gives
        ' Nothing rather than an exception.
        Dim drRow As DataRow = Nothing

        Try
            Dim strSQL As String = "SELECT [RFiDBufferID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD] FROM [kbRFiDBuffer]"

            Using scConnection As New SqlConnection(mdlStart.g_strConnectionString)
                scConnection.Open()
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        Using dtbData As New DataTable("kbRFiDBuffer")
                            ' Fill reads every row of the table into memory even though only one
                            ' is returned.
                            sdaAdapter.Fill(dtbData)

                            If dtbData.Rows.Count > 0 Then
                                ' The returned row still belongs to dtbData; drRow.Table refers to
                                ' that table. A column stored as NULL reads as DBNull.Value, so
                                ' callers test for DBNull before converting, for example,
                                ' drRow("ScannedIsRFiD") to Boolean.
                                drRow = dtbData.Rows(0)
                            End If
                        End Using
                    End Using
                End Using
                scConnection.Close()
            End Using
        Catch excError As System.Threading.ThreadAbortException
            Throw
        Catch excError As Exception
            Throw New ApplicationException("clsDbkbRFiDBuffer.GetDataRow: Error retrieving data from table ""kbRFiDBuffer"": " & excError.Message, excError)
        End Try

        ' The row is returned only after End Try, which is reached only when no exception
        ' occurred. On failure the caller gets the wrapped exception and no return value.
        Return drRow
    End Function

    ''' <summary>
    ''' Returns the first row where every given column equals its parameter value, with conditions
    ''' joined by AND. With no parameters it behaves like the parameterless overload. A DBNull.Value
    ''' filter compares with =, which matches no NULL row. Returns Nothing when nothing matches.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal ParamArray aspParams As SqlParameter()) As DataRow
        Dim drRow As DataRow = Nothing

        Try
            Dim strSQL As String
            Dim lstParameters As New List(Of String)
            Dim spParameter As SqlParameter

            strSQL = "SELECT [RFiDBufferID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD] FROM [kbRFiDBuffer]"

            ' With "@ScannedIsRFiD" = True and "@ScannedData" = "E200", the loop yields the
            ' fragments "[ScannedIsRFiD] = @ScannedIsRFiD" and "[ScannedData] = @ScannedData". The
            ' query then ends with WHERE [ScannedIsRFiD] = @ScannedIsRFiD AND [ScannedData] =
            ' @ScannedData.
            For Each spParameter In aspParams
                If spParameter.ParameterName.StartsWith("@") = False Then
                    ' This throw happens inside the Try and is wrapped by the Catch below. The
                    ' caller sees "clsDbkbRFiDBuffer.GetDataRow: Error retrieving data from table
                    ' "kbRFiDBuffer": Parameter name missing leading '@'. Parameter: ScannedData",
                    ' with this exception as InnerException.
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
                End If
                ' The column name is the parameter name with '@' removed: "@ScannedData" becomes
                ' "[ScannedData] = @ScannedData".
                lstParameters.Add("[" & spParameter.ParameterName.Trim("@"c) & "] = " & spParameter.ParameterName)
            Next

            If lstParameters.Count > 0 Then
                ' The WHERE clause is added only when at least one filter exists; otherwise all
                ' rows are read.
                strSQL &= " WHERE " & String.Join(" AND ", lstParameters.ToArray)
            End If

            Using scConnection As New SqlConnection(mdlStart.g_strConnectionString)
                scConnection.Open()
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    ' The caller's parameter objects are attached to this command and cannot be
                    ' added to a later command's collection.
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        Using dtbData As New DataTable("kbRFiDBuffer")
                            sdaAdapter.Fill(dtbData)

                            If dtbData.Rows.Count > 0 Then
                                ' Only Rows(0) is returned, but every matching row was read into
                                ' dtbData first. With no ORDER BY, which match lands first is up
                                ' to SQL Server.
                                drRow = dtbData.Rows(0)
                            End If
                        End Using
                    End Using
                End Using
                scConnection.Close()
            End Using
        Catch excError As System.Threading.ThreadAbortException
            Throw
        Catch excError As Exception
            Throw New ApplicationException("clsDbkbRFiDBuffer.GetDataRow: Error retrieving data from table ""kbRFiDBuffer"": " & excError.Message, excError)
        End Try

        Return drRow
    End Function

    ''' <summary>
    ''' Returns the first row matching all filters, joined with AND. A string-valued parameter is
    ''' compared with LIKE and any other value with =. No wildcards are added, so the caller's value
    ''' must carry them: "E2%" matches every ScannedData starting with "E2", while "E2" alone acts
    ''' like equality. The query has no ORDER BY, so with several matches which row comes first is
    ''' up to SQL Server. Returns Nothing when no row matches.
    ''' </summary>
    Friend Shared Function GetDataRowLike(ByVal ParamArray aspParams As SqlParameter()) As DataRow
        Dim drRow As DataRow = Nothing

        Try
            Dim strSQL As String
            Dim lstParameters As New List(Of String)
            Dim spParameter As SqlParameter

            strSQL = "SELECT [RFiDBufferID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD] FROM [kbRFiDBuffer]"

            ' Example: "@ScannedData" = "E2%" and "@ScannedIsRFiD" = True give WHERE [ScannedData]
            ' LIKE @ScannedData AND [ScannedIsRFiD] = @ScannedIsRFiD, meaning rows whose
            ' ScannedData starts with "E2" and whose ScannedIsRFiD is 1.
            For Each spParameter In aspParams
                If spParameter.ParameterName.StartsWith("@") = False Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
                End If
                ' The choice follows the runtime type of Value, not SqlDbType. An NVarChar
                ' parameter holding DBNull.Value therefore gets =, and = against NULL matches no
                ' row.
                If TypeOf spParameter.Value Is String Then
                    ' Inside a LIKE pattern SQL Server also treats square brackets as a character
                    ' set: "E2[0-9]%" matches "E25..." but not "E2A...". Whether letter case
                    ' matters, for example "e2%" against "E2...", follows the collation of
                    ' ScannedData, not this code.
                    lstParameters.Add("[" & spParameter.ParameterName.Trim("@"c) & "] LIKE " & spParameter.ParameterName)
                Else
                    ' A parameter whose Value is Nothing is not a String either, so it also gets
                    ' =. SqlClient then treats it as not supplied, and the query fails with that
                    ' error, wrapped like any other.
                    lstParameters.Add("[" & spParameter.ParameterName.Trim("@"c) & "] = " & spParameter.ParameterName)
                End If
            Next

            If lstParameters.Count > 0 Then
                ' Join here is the Visual Basic runtime function. Join(array, " AND ") gives the
                ' same text as the String.Join(" AND ", array) used by the equality methods.
                strSQL &= " WHERE " & Join(lstParameters.ToArray, " AND ")
            End If

            Using scConnection As New SqlConnection(mdlStart.g_strConnectionString)
                scConnection.Open()
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        Using dtbData As New DataTable("kbRFiDBuffer")
                            sdaAdapter.Fill(dtbData)

                            If dtbData.Rows.Count > 0 Then
                                drRow = dtbData.Rows(0)
                            End If
                        End Using
                    End Using
                End Using
                scConnection.Close()
            End Using
        Catch excError As System.Threading.ThreadAbortException
            Throw
        Catch excError As Exception
            ' The message names GetDataRow, not GetDataRowLike, so a logged message alone does not
            ' tell the two apart. The stack trace of the ApplicationException does.
            Throw New ApplicationException("clsDbkbRFiDBuffer.GetDataRow: Error retrieving data from table ""kbRFiDBuffer"": " & excError.Message, excError)
        End Try

        Return drRow
    End Function

    ''' <summary>
    ''' Returns the row with this key, or Nothing when it is absent. AddWithValue infers
    ''' UniqueIdentifier from the Guid value.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal guidRFiDBufferID As Guid) As DataRow
        Dim drRow As DataRow = Nothing

        Try
            Dim strSQL As String = "SELECT [RFiDBufferID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD] FROM [kbRFiDBuffer] WHERE [RFiDBufferID] = @RFiDBufferID"

            Using scConnection As New SqlConnection(mdlStart.g_strConnectionString)
                scConnection.Open()
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.Parameters.AddWithValue("@RFiDBufferID", guidRFiDBufferID)
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        Using dtbData As New DataTable("kbRFiDBuffer")
                            sdaAdapter.Fill(dtbData)

                            If dtbData.Rows.Count > 0 Then
                                ' If several rows ever shared this key, only the first one to
                                ' arrive would be returned. Nothing means no visible row has the
                                ' key.
                                drRow = dtbData.Rows(0)
                            End If
                        End Using
                    End Using
                End Using
                scConnection.Close()
            End Using
        Catch excError As System.Threading.ThreadAbortException
            Throw
        Catch excError As Exception
            Throw New ApplicationException("clsDbkbRFiDBuffer.GetDataRow: Error retrieving data from table ""kbRFiDBuffer"": " & excError.Message, excError)
        End Try

        Return drRow
    End Function

    ''' <summary>
    ''' Returns the whole buffer as a table named "kbRFiDBuffer". An empty buffer gives a table with
    ''' no rows, not Nothing.
    ''' </summary>
    Friend Shared Function GetDataTable() As DataTable
        ' dtbData has no starting value. Every path that skips the assignment inside the Using
        ' blocks ends in a Throw, so the Return below always hands back the table that Fill used.
        Dim dtbData As DataTable

        Try
            Dim strSQL As String = "SELECT [RFiDBufferID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD] FROM [kbRFiDBuffer]"

            Using scConnection As New SqlConnection(mdlStart.g_strConnectionString)
                scConnection.Open()
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        ' The table is created inside the adapter's Using but is not itself in a
                        ' Using. It outlives the command and the connection and passes to the
                        ' caller, who owns it from here.
                        dtbData = New DataTable("kbRFiDBuffer")
                        sdaAdapter.Fill(dtbData)
                    End Using
                End Using
                scConnection.Close()
            End Using
        Catch excError As System.Threading.ThreadAbortException
            Throw
        Catch excError As Exception
            Throw New ApplicationException("clsDbkbRFiDBuffer.GetDataTable: Error retrieving data from table ""kbRFiDBuffer"": " & excError.Message, excError)
        End Try

        Return dtbData
    End Function

    ''' <summary>
    ''' Returns the whole buffer sorted by strOrderBy, for example "ScannedDateTime DESC".
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String) As DataTable
        Dim dtbData As DataTable

        Try
            ' CheckOrderBy runs while the SQL text is built, before any connection opens, so a
            ' rejected sort never reaches the server. Its exception is thrown inside this Try and
            ' is wrapped again, giving a message such as: clsDbkbRFiDBuffer.GetDataTable: Error
            ' retrieving data from table "kbRFiDBuffer": Invalid sort order: x
            Dim strSQL As String = "SELECT [RFiDBufferID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD] FROM [kbRFiDBuffer] ORDER BY " & CheckOrderBy(strOrderBy)

            Using scConnection As New SqlConnection(mdlStart.g_strConnectionString)
                scConnection.Open()
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        dtbData = New DataTable("kbRFiDBuffer")
                        ' Fill appends rows in the order they arrive, so Rows(0) is the first row
                        ' by the requested sort. Rows that tie on every listed column have no
                        ' defined order among themselves, such as readings with equal
                        ' ScannedDateTime under "ScannedDateTime DESC". Adding a second column,
                        ' for example "ScannedDateTime DESC, RFiDBufferID", makes the order
                        ' repeatable between calls.
                        sdaAdapter.Fill(dtbData)
                    End Using
                End Using
                scConnection.Close()
            End Using
        Catch excError As System.Threading.ThreadAbortException
            Throw
        Catch excError As Exception
            Throw New ApplicationException("clsDbkbRFiDBuffer.GetDataTable: Error retrieving data from table ""kbRFiDBuffer"": " & excError.Message, excError)
        End Try

        Return dtbData
    End Function

    ''' <summary>
    ''' Returns all rows where every given column equals its value, joined with AND. No parameters
    ''' returns the whole buffer.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal ParamArray aspParams As SqlParameter()) As DataTable
        Dim dtbData As DataTable

        Try
            Dim strSQL As String
            Dim lstParameters As New List(Of String)
            Dim spParameter As SqlParameter

            strSQL = "SELECT [RFiDBufferID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD] FROM [kbRFiDBuffer]"

            For Each spParameter In aspParams
                If spParameter.ParameterName.StartsWith("@") = False Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
                End If
                ' Only equality joined by AND can be expressed. There is no way through this
                ' method to ask for OR, for a range such as ScannedDateTime after a given time, or
                ' for IS NULL.
                lstParameters.Add("[" & spParameter.ParameterName.Trim("@"c) & "] = " & spParameter.ParameterName)
            Next

            If lstParameters.Count > 0 Then
                strSQL &= " WHERE " & String.Join(" AND ", lstParameters.ToArray)
            End If

            Using scConnection As New SqlConnection(mdlStart.g_strConnectionString)
                scConnection.Open()
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    ' Parameters are attached only after the SQL text is finished. Binding is by
                    ' name, so the order of aspParams changes the order of the AND terms but not
                    ' the rows returned.
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        dtbData = New DataTable("kbRFiDBuffer")
                        sdaAdapter.Fill(dtbData)
                    End Using
                End Using
                scConnection.Close()
            End Using
        Catch excError As System.Threading.ThreadAbortException
            Throw
        Catch excError As Exception
            Throw New ApplicationException("clsDbkbRFiDBuffer.GetDataTable: Error retrieving data from table ""kbRFiDBuffer"": " & excError.Message, excError)
        End Try

        Return dtbData
    End Function

    ''' <summary>
    ''' Filtered by equality and sorted. The order text is checked against the allowed columns; the
    ''' filter values travel as parameters.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal ParamArray aspParams As SqlParameter()) As DataTable
        Dim dtbData As DataTable

        Try
            Dim strSQL As String
            Dim lstParameters As New List(Of String)
            Dim spParameter As SqlParameter

            strSQL = "SELECT [RFiDBufferID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD] FROM [kbRFiDBuffer]"

            ' Example with "@ScannedIsRFiD" = True and strOrderBy "ScannedDateTime DESC": SELECT
            ' ... FROM [kbRFiDBuffer] WHERE [ScannedIsRFiD] = @ScannedIsRFiD ORDER BY
            ' ScannedDateTime DESC. The filter value travels as a parameter; only the checked sort
            ' text is pasted into the statement.
            For Each spParameter In aspParams
                If spParameter.ParameterName.StartsWith("@") = False Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
                End If
                lstParameters.Add("[" & spParameter.ParameterName.Trim("@"c) & "] = " & spParameter.ParameterName)
            Next

            If lstParameters.Count > 0 Then
                strSQL &= " WHERE " & String.Join(" AND ", lstParameters.ToArray)
            End If
            ' ORDER BY is appended after the optional WHERE clause, as SQL requires. Moving it
            ' earlier would break the statement whenever filters are present.
            strSQL &= " ORDER BY " & CheckOrderBy(strOrderBy)

            Using scConnection As New SqlConnection(mdlStart.g_strConnectionString)
                scConnection.Open()
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        dtbData = New DataTable("kbRFiDBuffer")
                        sdaAdapter.Fill(dtbData)
                    End Using
                End Using
                scConnection.Close()
            End Using
        Catch excError As System.Threading.ThreadAbortException
            Throw
        Catch excError As Exception
            ' The message names GetDataTable, as do the messages of every GetDataTable,
            ' GetDataTableSort, GetDataTableLike and GetDataTableLikeSort overload, so the stack
            ' trace is what tells them apart.
            Throw New ApplicationException("clsDbkbRFiDBuffer.GetDataTable: Error retrieving data from table ""kbRFiDBuffer"": " & excError.Message, excError)
        End Try

        Return dtbData
    End Function

    ''' <summary>
    ''' Filter with LIKE for string values and = for all others. The caller supplies any wildcards:
    ''' "%12" matches values ending in "12". Returns all matches as one table.
    ''' </summary>
    Friend Shared Function GetDataTableLike(ByVal ParamArray aspParams As SqlParameter()) As DataTable
        Dim dtbData As DataTable

        Try
            Dim strSQL As String
            Dim lstParameters As New List(Of String)
            Dim spParameter As SqlParameter

            strSQL = "SELECT [RFiDBufferID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD] FROM [kbRFiDBuffer]"

            For Each spParameter In aspParams
                If spParameter.ParameterName.StartsWith("@") = False Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
                End If
                ' The test looks at Value at call time. New SqlParameter("@ScannedData", "%12")
                ' makes LIKE; the same parameter holding DBNull.Value or a number makes =. A
                ' String value with no % still goes through LIKE, where any '_' or '[' inside it
                ' acts as a pattern character.
                If TypeOf spParameter.Value Is String Then
                    lstParameters.Add("[" & spParameter.ParameterName.Trim("@"c) & "] LIKE " & spParameter.ParameterName)
                Else
                    lstParameters.Add("[" & spParameter.ParameterName.Trim("@"c) & "] = " & spParameter.ParameterName)
                End If
            Next

            If lstParameters.Count > 0 Then
                strSQL &= " WHERE " & Join(lstParameters.ToArray, " AND ")
            End If

            Using scConnection As New SqlConnection(mdlStart.g_strConnectionString)
                scConnection.Open()
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        dtbData = New DataTable("kbRFiDBuffer")
                        sdaAdapter.Fill(dtbData)
                    End Using
                End Using
                scConnection.Close()
            End Using
        Catch excError As System.Threading.ThreadAbortException
            Throw
        Catch excError As Exception
            Throw New ApplicationException("clsDbkbRFiDBuffer.GetDataTable: Error retrieving data from table ""kbRFiDBuffer"": " & excError.Message, excError)
        End Try

        Return dtbData
    End Function

    ''' <summary>
    ''' LIKE filter plus validated sort. The wildcard rules are the same as in GetDataTableLike, and
    ''' an empty parameter list gives the whole buffer sorted.
    ''' </summary>
    Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, ByVal ParamArray aspParams As SqlParameter()) As DataTable
        Dim dtbData As DataTable

        Try
            Dim strSQL As String
            Dim lstParameters As New List(Of String)
            Dim spParameter As SqlParameter

            strSQL = "SELECT [RFiDBufferID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD] FROM [kbRFiDBuffer]"

            For Each spParameter In aspParams
                If spParameter.ParameterName.StartsWith("@") = False Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
                End If
                ' Filter and sort combine. "@ScannedData" = "%12" with strOrderBy
                ' "ScannedDateTime" gives WHERE [ScannedData] LIKE @ScannedData ORDER BY
                ' ScannedDateTime: every reading ending in "12", oldest first, with NULL times
                ' ahead of the rest because SQL Server sorts NULL lowest.
                If TypeOf spParameter.Value Is String Then
                    lstParameters.Add("[" & spParameter.ParameterName.Trim("@"c) & "] LIKE " & spParameter.ParameterName)
                Else
                    lstParameters.Add("[" & spParameter.ParameterName.Trim("@"c) & "] = " & spParameter.ParameterName)
                End If
            Next

            If lstParameters.Count > 0 Then
                strSQL &= " WHERE " & Join(lstParameters.ToArray, " AND ")
            End If
            ' The sort text is checked only after the filter parts are built. A bad parameter name
            ' is therefore reported before a bad sort order.
            strSQL &= " ORDER BY " & CheckOrderBy(strOrderBy)

            Using scConnection As New SqlConnection(mdlStart.g_strConnectionString)
                scConnection.Open()
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        dtbData = New DataTable("kbRFiDBuffer")
                        sdaAdapter.Fill(dtbData)
                    End Using
                End Using
                scConnection.Close()
            End Using
        Catch excError As System.Threading.ThreadAbortException
            Throw
        Catch excError As Exception
            Throw New ApplicationException("clsDbkbRFiDBuffer.GetDataTable: Error retrieving data from table ""kbRFiDBuffer"": " & excError.Message, excError)
        End Try

        Return dtbData
    End Function

    ''' <summary>
    ''' Returns a table holding the row with this key, or an empty table when it is absent. Callers
    ''' test Rows.Count, not Nothing.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal guidRFiDBufferID As Guid) As DataTable
        Dim dtbData As DataTable

        Try
            Dim strSQL As String = "SELECT [RFiDBufferID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD] FROM [kbRFiDBuffer] WHERE [RFiDBufferID] = @RFiDBufferID"

            Using scConnection As New SqlConnection(mdlStart.g_strConnectionString)
                scConnection.Open()
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    ' AddWithValue is used here, while Insert and Update use Add with an explicit
                    ' type. For a Guid both send a uniqueidentifier, so the comparison with
                    ' RFiDBufferID is exact either way.
                    scCommand.Parameters.AddWithValue("@RFiDBufferID", guidRFiDBufferID)
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        dtbData = New DataTable("kbRFiDBuffer")
                        sdaAdapter.Fill(dtbData)
                    End Using
                End Using
                scConnection.Close()
            End Using
        Catch excError As System.Threading.ThreadAbortException
            Throw
        Catch excError As Exception
            Throw New ApplicationException("clsDbkbRFiDBuffer.GetDataTable: Error retrieving data from table ""kbRFiDBuffer"": " & excError.Message, excError)
        End Try

        Return dtbData
    End Function

    ''' <summary>
    ''' Key lookup with a validated ORDER BY. The sort text is still checked even though the key
    ''' filter narrows the result.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal guidRFiDBufferID As Guid) As DataTable
        Dim dtbData As DataTable

        Try
            ' The sort text is checked before the connection opens. An invalid strOrderBy
            ' therefore fails even for a key that does not exist, and no query is sent.
            Dim strSQL As String = "SELECT [RFiDBufferID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD] FROM [kbRFiDBuffer] WHERE [RFiDBufferID] = @RFiDBufferID ORDER BY " & CheckOrderBy(strOrderBy)

            Using scConnection As New SqlConnection(mdlStart.g_strConnectionString)
                scConnection.Open()
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.Parameters.AddWithValue("@RFiDBufferID", guidRFiDBufferID)
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        dtbData = New DataTable("kbRFiDBuffer")
                        sdaAdapter.Fill(dtbData)
                    End Using
                End Using
                scConnection.Close()
            End Using
        Catch excError As System.Threading.ThreadAbortException
            Throw
        Catch excError As Exception
            Throw New ApplicationException("clsDbkbRFiDBuffer.GetDataTable: Error retrieving data from table ""kbRFiDBuffer"": " & excError.Message, excError)
        End Try

        Return dtbData
    End Function

    ''' <summary>
    ''' Returns the whole buffer inside a new DataSet. Its table is named "kbRFiDBuffer", so callers
    ''' can use Tables("kbRFiDBuffer") as well as Tables(0).
    ''' </summary>
    Friend Shared Function GetDataSet() As DataSet
        Dim dstData As DataSet

        Try
            Dim strSQL As String = "SELECT [RFiDBufferID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD] FROM [kbRFiDBuffer]"

            Using scConnection As New SqlConnection(mdlStart.g_strConnectionString)
                scConnection.Open()
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        ' A new DataSet is made on each call and holds the single table filled
                        ' below. Nothing is shared between calls, so two results can be changed or
                        ' merged independently.
                        dstData = New DataSet
                        ' Passing the table name makes Fill use "kbRFiDBuffer" rather than the
                        ' default name "Table".
                        sdaAdapter.Fill(dstData, "kbRFiDBuffer")
                    End Using
                End Using
                scConnection.Close()
            End Using
        Catch excError As System.Threading.ThreadAbortException
            Throw
        Catch excError As Exception
            Throw New ApplicationException("clsDbkbRFiDBuffer.GetDataSet: Error retrieving data from table ""kbRFiDBuffer"": " & excError.Message, excError)
        End Try

        Return dstData
    End Function

    ''' <summary>
    ''' Whole buffer in a DataSet, sorted by the validated strOrderBy.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String) As DataSet
        Dim dstData As DataSet

        Try
            Dim strSQL As String = "SELECT [RFiDBufferID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD] FROM [kbRFiDBuffer] ORDER BY " & CheckOrderBy(strOrderBy)

            Using scConnection As New SqlConnection(mdlStart.g_strConnectionString)
                scConnection.Open()
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        dstData = New DataSet
                        ' Fill keeps the server's row order inside Tables("kbRFiDBuffer"), so the
                        ' sort carries into the DataSet. A DataView with its own Sort would
                        ' reorder only that view, not the table's Rows.
                        sdaAdapter.Fill(dstData, "kbRFiDBuffer")
                    End Using
                End Using
                scConnection.Close()
            End Using
        Catch excError As System.Threading.ThreadAbortException
            Throw
        Catch excError As Exception
            Throw New ApplicationException("clsDbkbRFiDBuffer.GetDataSet: Error retrieving data from table ""kbRFiDBuffer"": " & excError.Message, excError)
        End Try

        Return dstData
    End Function

    ''' <summary>
    ''' DataSet of all rows matching every equality filter. An empty parameter list reads the whole
    ''' buffer.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal ParamArray aspParams As SqlParameter()) As DataSet
        Dim dstData As DataSet

        Try
            Dim strSQL As String
            Dim lstParameters As New List(Of String)
            Dim spParameter As SqlParameter

            strSQL = "SELECT [RFiDBufferID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD] FROM [kbRFiDBuffer]"

            For Each spParameter In aspParams
                If spParameter.ParameterName.StartsWith("@") = False Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
                End If
                ' The filters work as in GetDataTable(ParamArray); only the container differs.
                ' Callers check Tables("kbRFiDBuffer").Rows.Count to learn whether anything
                ' matched.
                lstParameters.Add("[" & spParameter.ParameterName.Trim("@"c) & "] = " & spParameter.ParameterName)
            Next

            If lstParameters.Count > 0 Then
                strSQL &= " WHERE " & String.Join(" AND ", lstParameters.ToArray)
            End If

            Using scConnection As New SqlConnection(mdlStart.g_strConnectionString)
                scConnection.Open()
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        dstData = New DataSet
                        sdaAdapter.Fill(dstData, "kbRFiDBuffer")
                    End Using
                End Using
                scConnection.Close()
            End Using
        Catch excError As System.Threading.ThreadAbortException
            Throw
        Catch excError As Exception
            Throw New ApplicationException("clsDbkbRFiDBuffer.GetDataSet: Error retrieving data from table ""kbRFiDBuffer"": " & excError.Message, excError)
        End Try

        Return dstData
    End Function

    ''' <summary>
    ''' DataSet filtered by equality and sorted. A sort part that names an unlisted column throws
    ''' before the query runs.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal ParamArray aspParams As SqlParameter()) As DataSet
        Dim dstData As DataSet

        Try
            Dim strSQL As String
            Dim lstParameters As New List(Of String)
            Dim spParameter As SqlParameter

            strSQL = "SELECT [RFiDBufferID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD] FROM [kbRFiDBuffer]"

            For Each spParameter In aspParams
                If spParameter.ParameterName.StartsWith("@") = False Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
                End If
                ' Example: no parameters and strOrderBy "ScannedData" give SELECT ... FROM
                ' [kbRFiDBuffer] ORDER BY ScannedData, the whole buffer sorted by text. One
                ' parameter "@ScannedIsRFiD" = False inserts WHERE [ScannedIsRFiD] =
                ' @ScannedIsRFiD before that ORDER BY.
                lstParameters.Add("[" & spParameter.ParameterName.Trim("@"c) & "] = " & spParameter.ParameterName)
            Next

            If lstParameters.Count > 0 Then
                strSQL &= " WHERE " & String.Join(" AND ", lstParameters.ToArray)
            End If
            strSQL &= " ORDER BY " & CheckOrderBy(strOrderBy)

            Using scConnection As New SqlConnection(mdlStart.g_strConnectionString)
                scConnection.Open()
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        dstData = New DataSet
                        sdaAdapter.Fill(dstData, "kbRFiDBuffer")
                    End Using
                End Using
                scConnection.Close()
            End Using
        Catch excError As System.Threading.ThreadAbortException
            Throw
        Catch excError As Exception
            Throw New ApplicationException("clsDbkbRFiDBuffer.GetDataSet: Error retrieving data from table ""kbRFiDBuffer"": " & excError.Message, excError)
        End Try

        Return dstData
    End Function

    ''' <summary>
    ''' DataSet filtered with LIKE for string values and = otherwise. The caller's values must
    ''' contain their own wildcards.
    ''' </summary>
    Friend Shared Function GetDataSetLike(ByVal ParamArray aspParams As SqlParameter()) As DataSet
        Dim dstData As DataSet

        Try
            Dim strSQL As String
            Dim lstParameters As New List(Of String)
            Dim spParameter As SqlParameter

            strSQL = "SELECT [RFiDBufferID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD] FROM [kbRFiDBuffer]"

            For Each spParameter In aspParams
                If spParameter.ParameterName.StartsWith("@") = False Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
                End If
                ' Because LIKE is chosen per parameter, one call can mix pattern and exact tests.
                ' "@ScannedData" = "E2%" with "@ScannedDateTime" holding a DateTime gives
                ' [ScannedData] LIKE @ScannedData AND [ScannedDateTime] = @ScannedDateTime.
                If TypeOf spParameter.Value Is String Then
                    lstParameters.Add("[" & spParameter.ParameterName.Trim("@"c) & "] LIKE " & spParameter.ParameterName)
                Else
                    lstParameters.Add("[" & spParameter.ParameterName.Trim("@"c) & "] = " & spParameter.ParameterName)
                End If
            Next

            If lstParameters.Count > 0 Then
                strSQL &= " WHERE " & Join(lstParameters.ToArray, " AND ")
            End If

            Using scConnection As New SqlConnection(mdlStart.g_strConnectionString)
                scConnection.Open()
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        dstData = New DataSet
                        sdaAdapter.Fill(dstData, "kbRFiDBuffer")
                    End Using
                End Using
                scConnection.Close()
            End Using
        Catch excError As System.Threading.ThreadAbortException
            Throw
        Catch excError As Exception
            Throw New ApplicationException("clsDbkbRFiDBuffer.GetDataSet: Error retrieving data from table ""kbRFiDBuffer"": " & excError.Message, excError)
        End Try

        Return dstData
    End Function

    ''' <summary>
    ''' DataSet with LIKE filter and validated sort, built in that order: WHERE first, then ORDER
    ''' BY.
    ''' </summary>
    Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, ByVal ParamArray aspParams As SqlParameter()) As DataSet
        Dim dstData As DataSet

        Try
            Dim strSQL As String
            Dim lstParameters As New List(Of String)
            Dim spParameter As SqlParameter

            strSQL = "SELECT [RFiDBufferID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD] FROM [kbRFiDBuffer]"

            For Each spParameter In aspParams
                If spParameter.ParameterName.StartsWith("@") = False Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
                End If
                If TypeOf spParameter.Value Is String Then
                    lstParameters.Add("[" & spParameter.ParameterName.Trim("@"c) & "] LIKE " & spParameter.ParameterName)
                Else
                    lstParameters.Add("[" & spParameter.ParameterName.Trim("@"c) & "] = " & spParameter.ParameterName)
                End If
            Next

            If lstParameters.Count > 0 Then
                strSQL &= " WHERE " & Join(lstParameters.ToArray, " AND ")
            End If
            ' The checked sort text follows the LIKE conditions. Values that tie under the sort,
            ' such as equal ScannedData, come back in no defined order.
            strSQL &= " ORDER BY " & CheckOrderBy(strOrderBy)

            Using scConnection As New SqlConnection(mdlStart.g_strConnectionString)
                scConnection.Open()
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        dstData = New DataSet
                        sdaAdapter.Fill(dstData, "kbRFiDBuffer")
                    End Using
                End Using
                scConnection.Close()
            End Using
        Catch excError As System.Threading.ThreadAbortException
            Throw
        Catch excError As Exception
            Throw New ApplicationException("clsDbkbRFiDBuffer.GetDataSet: Error retrieving data from table ""kbRFiDBuffer"": " & excError.Message, excError)
        End Try

        Return dstData
    End Function

    ''' <summary>
    ''' DataSet holding the row with this key. When the key is absent, the "kbRFiDBuffer" table
    ''' exists but has no rows.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal guidRFiDBufferID As Guid) As DataSet
        Dim dstData As DataSet

        Try
            Dim strSQL As String = "SELECT [RFiDBufferID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD] FROM [kbRFiDBuffer] WHERE [RFiDBufferID] = @RFiDBufferID"

            Using scConnection As New SqlConnection(mdlStart.g_strConnectionString)
                scConnection.Open()
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    ' This is the same key lookup as GetDataTable(Guid), wrapped in a DataSet for
                    ' callers that expect Tables("kbRFiDBuffer") rather than a bare table.
                    scCommand.Parameters.AddWithValue("@RFiDBufferID", guidRFiDBufferID)
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        dstData = New DataSet
                        sdaAdapter.Fill(dstData, "kbRFiDBuffer")
                    End Using
                End Using
                scConnection.Close()
            End Using
        Catch excError As System.Threading.ThreadAbortException
            Throw
        Catch excError As Exception
            Throw New ApplicationException("clsDbkbRFiDBuffer.GetDataSet: Error retrieving data from table ""kbRFiDBuffer"": " & excError.Message, excError)
        End Try

        Return dstData
    End Function

    ''' <summary>
    ''' Key lookup into a DataSet, with the sort order validated by CheckOrderBy.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal guidRFiDBufferID As Guid) As DataSet
        Dim dstData As DataSet

        Try
            ' Even a result of at most a few rows needs valid sort text. "RFiDBufferID" passes,
            ' while an empty strOrderBy throws before the query runs.
            Dim strSQL As String = "SELECT [RFiDBufferID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD] FROM [kbRFiDBuffer] WHERE [RFiDBufferID] = @RFiDBufferID ORDER BY " & CheckOrderBy(strOrderBy)

            Using scConnection As New SqlConnection(mdlStart.g_strConnectionString)
                scConnection.Open()
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.Parameters.AddWithValue("@RFiDBufferID", guidRFiDBufferID)
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        dstData = New DataSet
                        sdaAdapter.Fill(dstData, "kbRFiDBuffer")
                    End Using
                End Using
                scConnection.Close()
            End Using
        Catch excError As System.Threading.ThreadAbortException
            Throw
        Catch excError As Exception
            Throw New ApplicationException("clsDbkbRFiDBuffer.GetDataSet: Error retrieving data from table ""kbRFiDBuffer"": " & excError.Message, excError)
        End Try

        Return dstData
    End Function

    ''' <summary>
    ''' Same query as GetDataSet(Guid); the name differs, not the result. A missing key gives an
    ''' empty table, not Nothing.
    ''' </summary>
    Friend Shared Function GetRecord(ByVal guidRFiDBufferID As Guid) As DataSet
        Dim dstData As DataSet

        Try
            Dim strSQL As String = "SELECT [RFiDBufferID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD] FROM [kbRFiDBuffer] WHERE [RFiDBufferID] = @RFiDBufferID"

            Using scConnection As New SqlConnection(mdlStart.g_strConnectionString)
                scConnection.Open()
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.Parameters.AddWithValue("@RFiDBufferID", guidRFiDBufferID)
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        dstData = New DataSet
                        sdaAdapter.Fill(dstData, "kbRFiDBuffer")
                    End Using
                End Using
                scConnection.Close()
            End Using
        Catch excError As System.Threading.ThreadAbortException
            Throw
        Catch excError As Exception
            Throw New ApplicationException("clsDbkbRFiDBuffer.GetRecord: Error retrieving data from table ""kbRFiDBuffer"": " & excError.Message, excError)
        End Try

        Return dstData
    End Function

    ''' <summary>
    ''' DataSet of rows matching all equality filters. With no parameters it returns the whole
    ''' buffer.
    ''' </summary>
    Friend Shared Function GetRecord(ByVal ParamArray aspParams As SqlParameter()) As DataSet
        Dim dstData As DataSet

        Try
            Dim strSQL As String
            Dim lstParameters As New List(Of String)
            Dim spParameter As SqlParameter

            strSQL = "SELECT [RFiDBufferID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD] FROM [kbRFiDBuffer]"

            For Each spParameter In aspParams
                If spParameter.ParameterName.StartsWith("@") = False Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
                End If
                ' A filter on the key, "@RFiDBufferID" = id, is accepted like any column and gives
                ' WHERE [RFiDBufferID] = @RFiDBufferID, the same rows as GetRecord(Guid).
                lstParameters.Add("[" & spParameter.ParameterName.Trim("@"c) & "] = " & spParameter.ParameterName)
            Next

            If lstParameters.Count > 0 Then
                strSQL &= " WHERE " & String.Join(" AND ", lstParameters.ToArray)
            End If

            Using scConnection As New SqlConnection(mdlStart.g_strConnectionString)
                scConnection.Open()
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        dstData = New DataSet
                        sdaAdapter.Fill(dstData, "kbRFiDBuffer")
                    End Using
                End Using
                scConnection.Close()
            End Using
        Catch excError As System.Threading.ThreadAbortException
            Throw
        Catch excError As Exception
            Throw New ApplicationException("clsDbkbRFiDBuffer.GetRecord: Error retrieving data from table ""kbRFiDBuffer"": " & excError.Message, excError)
        End Try

        Return dstData
    End Function

    ''' <summary>
    ''' DataSet with LIKE on string values and = on the rest. Errors are reported under the name
    ''' GetRecord.
    ''' </summary>
    Friend Shared Function GetRecordLike(ByVal ParamArray aspParams As SqlParameter()) As DataSet
        Dim dstData As DataSet

        Try
            Dim strSQL As String
            Dim lstParameters As New List(Of String)
            Dim spParameter As SqlParameter

            strSQL = "SELECT [RFiDBufferID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD] FROM [kbRFiDBuffer]"

            For Each spParameter In aspParams
                If spParameter.ParameterName.StartsWith("@") = False Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
                End If
                ' A Guid value for "@RFiDBufferID" is not a String, so the key is compared with =,
                ' never with LIKE.
                If TypeOf spParameter.Value Is String Then
                    lstParameters.Add("[" & spParameter.ParameterName.Trim("@"c) & "] LIKE " & spParameter.ParameterName)
                Else
                    lstParameters.Add("[" & spParameter.ParameterName.Trim("@"c) & "] = " & spParameter.ParameterName)
                End If
            Next

            If lstParameters.Count > 0 Then
                strSQL &= " WHERE " & Join(lstParameters.ToArray, " AND ")
            End If

            Using scConnection As New SqlConnection(mdlStart.g_strConnectionString)
                scConnection.Open()
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        dstData = New DataSet
                        sdaAdapter.Fill(dstData, "kbRFiDBuffer")
                    End Using
                End Using
                scConnection.Close()
            End Using
        Catch excError As System.Threading.ThreadAbortException
            Throw
        Catch excError As Exception
            Throw New ApplicationException("clsDbkbRFiDBuffer.GetRecord: Error retrieving data from table ""kbRFiDBuffer"": " & excError.Message, excError)
        End Try

        Return dstData
    End Function

    ''' <summary>
    ''' First row of the whole table on the caller's connection. For reads, Fill opens a closed
    ''' connection and closes it again, and leaves an already open one open. These overloads
    ''' therefore accept either state, unlike the Insert, Update and Delete overloads, which need it
    ''' open.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection) As DataRow
        Dim drRow As DataRow = Nothing

        Try
            Dim strSQL As String = "SELECT [RFiDBufferID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD] FROM [kbRFiDBuffer]"

            ' The command is disposed here; the caller's connection is not.
            Using scCommand As New SqlCommand(strSQL, scConnection)
                Using sdaAdapter As New SqlDataAdapter(scCommand)
                    Using dtbData As New DataTable("kbRFiDBuffer")
                        ' No new connection is made, so the query runs against whatever database
                        ' the caller's connection currently uses. If the caller has switched it
                        ' with ChangeDatabase, this reads kbRFiDBuffer in that database.
                        sdaAdapter.Fill(dtbData)

                        If dtbData.Rows.Count > 0 Then
                            drRow = dtbData.Rows(0)
                        End If
                    End Using
                End Using
            End Using
        Catch excError As System.Threading.ThreadAbortException
            Throw
        Catch excError As Exception
            Throw New ApplicationException("clsDbkbRFiDBuffer.GetDataRow: Error retrieving data from table ""kbRFiDBuffer"": " & excError.Message, excError)
        End Try

        Return drRow
    End Function

    ''' <summary>
    ''' First row matching every equality filter on the caller's connection, or Nothing. No ORDER BY
    ''' applies, so with several matches the choice of row is up to SQL Server.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams As SqlParameter()) As DataRow
        Dim drRow As DataRow = Nothing

        Try
            Dim strSQL As String
            Dim lstParameters As New List(Of String)
            Dim spParameter As SqlParameter

            strSQL = "SELECT [RFiDBufferID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD] FROM [kbRFiDBuffer]"

            For Each spParameter In aspParams
                If spParameter.ParameterName.StartsWith("@") = False Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
                End If
                ' Example on the caller's connection: a single "@ScannedData" = "E200" reads every
                ' reading stored with that exact text and returns Rows(0) of them. Whether "e200"
                ' matches too depends on the column's collation.
                lstParameters.Add("[" & spParameter.ParameterName.Trim("@"c) & "] = " & spParameter.ParameterName)
            Next

            If lstParameters.Count > 0 Then
                strSQL &= " WHERE " & String.Join(" AND ", lstParameters.ToArray)
            End If

            Using scCommand As New SqlCommand(strSQL, scConnection)
                scCommand.Parameters.AddRange(aspParams)
                Using sdaAdapter As New SqlDataAdapter(scCommand)
                    Using dtbData As New DataTable("kbRFiDBuffer")
                        sdaAdapter.Fill(dtbData)

                        If dtbData.Rows.Count > 0 Then
                            drRow = dtbData.Rows(0)
                        End If
                    End Using
                End Using
            End Using
        Catch excError As System.Threading.ThreadAbortException
            Throw
        Catch excError As Exception
            Throw New ApplicationException("clsDbkbRFiDBuffer.GetDataRow: Error retrieving data from table ""kbRFiDBuffer"": " & excError.Message, excError)
        End Try

        Return drRow
    End Function

    ''' <summary>
    ''' First row of a LIKE search on the caller's connection. Strings match by pattern, other
    ''' values by equality, and no wildcards are added.
    ''' </summary>
    Friend Shared Function GetDataRowLike(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams As SqlParameter()) As DataRow
        Dim drRow As DataRow = Nothing

        Try
            Dim strSQL As String
            Dim lstParameters As New List(Of String)
            Dim spParameter As SqlParameter

            strSQL = "SELECT [RFiDBufferID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD] FROM [kbRFiDBuffer]"

            For Each spParameter In aspParams
                If spParameter.ParameterName.StartsWith("@") = False Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
                End If
                ' The LIKE rules are the same as in the self-connecting form. A Value of "%" alone
                ' matches every non-NULL ScannedData, so combined with Rows(0) it returns some row
                ' that has a value.
                If TypeOf spParameter.Value Is String Then
                    lstParameters.Add("[" & spParameter.ParameterName.Trim("@"c) & "] LIKE " & spParameter.ParameterName)
                Else
                    lstParameters.Add("[" & spParameter.ParameterName.Trim("@"c) & "] = " & spParameter.ParameterName)
                End If
            Next

            If lstParameters.Count > 0 Then
                strSQL &= " WHERE " & Join(lstParameters.ToArray, " AND ")
            End If

            Using scCommand As New SqlCommand(strSQL, scConnection)
                scCommand.Parameters.AddRange(aspParams)
                Using sdaAdapter As New SqlDataAdapter(scCommand)
                    Using dtbData As New DataTable("kbRFiDBuffer")
                        sdaAdapter.Fill(dtbData)

                        If dtbData.Rows.Count > 0 Then
                            drRow = dtbData.Rows(0)
                        End If
                    End Using
                End Using
            End Using
        Catch excError As System.Threading.ThreadAbortException
            Throw
        Catch excError As Exception
            Throw New ApplicationException("clsDbkbRFiDBuffer.GetDataRow: Error retrieving data from table ""kbRFiDBuffer"": " & excError.Message, excError)
        End Try

        Return drRow
    End Function

    ''' <summary>
    ''' Row with this key on the caller's connection, or Nothing when absent.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal guidRFiDBufferID As Guid) As DataRow
        Dim drRow As DataRow = Nothing

        Try
            Dim strSQL As String = "SELECT [RFiDBufferID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD] FROM [kbRFiDBuffer] WHERE [RFiDBufferID] = @RFiDBufferID"

            Using scCommand As New SqlCommand(strSQL, scConnection)
                scCommand.Parameters.AddWithValue("@RFiDBufferID", guidRFiDBufferID)
                Using sdaAdapter As New SqlDataAdapter(scCommand)
                    Using dtbData As New DataTable("kbRFiDBuffer")
                        sdaAdapter.Fill(dtbData)

                        If dtbData.Rows.Count > 0 Then
                            ' Nothing here means that no row with this key was visible to this
                            ' connection at the time of the read.
                            drRow = dtbData.Rows(0)
                        End If
                    End Using
                End Using
            End Using
        Catch excError As System.Threading.ThreadAbortException
            Throw
        Catch excError As Exception
            Throw New ApplicationException("clsDbkbRFiDBuffer.GetDataRow: Error retrieving data from table ""kbRFiDBuffer"": " & excError.Message, excError)
        End Try

        Return drRow
    End Function

    ''' <summary>
    ''' Whole buffer on the caller's connection. The connection's open or closed state is the same
    ''' after the call as before.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection) As DataTable
        Dim dtbData As DataTable

        Try
            Dim strSQL As String = "SELECT [RFiDBufferID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD] FROM [kbRFiDBuffer]"

            Using scCommand As New SqlCommand(strSQL, scConnection)
                Using sdaAdapter As New SqlDataAdapter(scCommand)
                    dtbData = New DataTable("kbRFiDBuffer")
                    ' Fill reads all rows and closes its data reader before returning. The
                    ' caller's connection is therefore free for the next command afterwards,
                    ' whether it stays open or Fill closed it again.
                    sdaAdapter.Fill(dtbData)
                End Using
            End Using
        Catch excError As System.Threading.ThreadAbortException
            Throw
        Catch excError As Exception
            Throw New ApplicationException("clsDbkbRFiDBuffer.GetDataTable: Error retrieving data from table ""kbRFiDBuffer"": " & excError.Message, excError)
        End Try

        Return dtbData
    End Function

    ''' <summary>
    ''' Sorted whole buffer on the caller's connection. Note the argument order: sort first, then
    ''' connection.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection) As DataTable
        Dim dtbData As DataTable

        Try
            ' CheckOrderBy runs while strSQL is built, before the command is created, so an
            ' invalid sort leaves the caller's connection unused and in the state it was in.
            Dim strSQL As String = "SELECT [RFiDBufferID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD] FROM [kbRFiDBuffer] ORDER BY " & CheckOrderBy(strOrderBy)

            Using scCommand As New SqlCommand(strSQL, scConnection)
                Using sdaAdapter As New SqlDataAdapter(scCommand)
                    dtbData = New DataTable("kbRFiDBuffer")
                    sdaAdapter.Fill(dtbData)
                End Using
            End Using
        Catch excError As System.Threading.ThreadAbortException
            Throw
        Catch excError As Exception
            Throw New ApplicationException("clsDbkbRFiDBuffer.GetDataTable: Error retrieving data from table ""kbRFiDBuffer"": " & excError.Message, excError)
        End Try

        Return dtbData
    End Function

    ''' <summary>
    ''' Equality filter on the caller's connection. An empty parameter list reads every row.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams As SqlParameter()) As DataTable
        Dim dtbData As DataTable

        Try
            Dim strSQL As String
            Dim lstParameters As New List(Of String)
            Dim spParameter As SqlParameter

            strSQL = "SELECT [RFiDBufferID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD] FROM [kbRFiDBuffer]"

            For Each spParameter In aspParams
                If spParameter.ParameterName.StartsWith("@") = False Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
                End If
                lstParameters.Add("[" & spParameter.ParameterName.Trim("@"c) & "] = " & spParameter.ParameterName)
            Next

            If lstParameters.Count > 0 Then
                strSQL &= " WHERE " & String.Join(" AND ", lstParameters.ToArray)
            End If

            Using scCommand As New SqlCommand(strSQL, scConnection)
                ' No CommandTimeout is set, so the SqlCommand default of 30 seconds applies to
                ' this read on the caller's connection. A read that exceeds it fails with a
                ' timeout, which is wrapped, and the connection stays with the caller.
                scCommand.Parameters.AddRange(aspParams)
                Using sdaAdapter As New SqlDataAdapter(scCommand)
                    dtbData = New DataTable("kbRFiDBuffer")
                    sdaAdapter.Fill(dtbData)
                End Using
            End Using
        Catch excError As System.Threading.ThreadAbortException
            Throw
        Catch excError As Exception
            Throw New ApplicationException("clsDbkbRFiDBuffer.GetDataTable: Error retrieving data from table ""kbRFiDBuffer"": " & excError.Message, excError)
        End Try

        Return dtbData
    End Function

    ''' <summary>
    ''' Equality filter plus validated sort on the caller's connection.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams As SqlParameter()) As DataTable
        Dim dtbData As DataTable

        Try
            Dim strSQL As String
            Dim lstParameters As New List(Of String)
            Dim spParameter As SqlParameter

            strSQL = "SELECT [RFiDBufferID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD] FROM [kbRFiDBuffer]"

            For Each spParameter In aspParams
                If spParameter.ParameterName.StartsWith("@") = False Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
                End If
                lstParameters.Add("[" & spParameter.ParameterName.Trim("@"c) & "] = " & spParameter.ParameterName)
            Next

            If lstParameters.Count > 0 Then
                strSQL &= " WHERE " & String.Join(" AND ", lstParameters.ToArray)
            End If
            ' Example: strOrderBy "ScannedData ASC, ScannedDateTime DESC" passes CheckOrderBy part
            ' by part and is appended after the WHERE clause. The result is sorted by text first
            ' and, within equal text, newest first.
            strSQL &= " ORDER BY " & CheckOrderBy(strOrderBy)

            Using scCommand As New SqlCommand(strSQL, scConnection)
                scCommand.Parameters.AddRange(aspParams)
                Using sdaAdapter As New SqlDataAdapter(scCommand)
                    dtbData = New DataTable("kbRFiDBuffer")
                    sdaAdapter.Fill(dtbData)
                End Using
            End Using
        Catch excError As System.Threading.ThreadAbortException
            Throw
        Catch excError As Exception
            Throw New ApplicationException("clsDbkbRFiDBuffer.GetDataTable: Error retrieving data from table ""kbRFiDBuffer"": " & excError.Message, excError)
        End Try

        Return dtbData
    End Function

    ''' <summary>
    ''' LIKE search on the caller's connection, returning all matches.
    ''' </summary>
    Friend Shared Function GetDataTableLike(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams As SqlParameter()) As DataTable
        Dim dtbData As DataTable

        Try
            Dim strSQL As String
            Dim lstParameters As New List(Of String)
            Dim spParameter As SqlParameter

            strSQL = "SELECT [RFiDBufferID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD] FROM [kbRFiDBuffer]"

            For Each spParameter In aspParams
                If spParameter.ParameterName.StartsWith("@") = False Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
                End If
                If TypeOf spParameter.Value Is String Then
                    ' Wildcards belong in the value. Value "%E2%" finds "E2" anywhere in
                    ' ScannedData, which is the same LIKE test Delete(String) builds from its
                    ' argument, so this call shows which readings such a Delete would remove.
                    lstParameters.Add("[" & spParameter.ParameterName.Trim("@"c) & "] LIKE " & spParameter.ParameterName)
                Else
                    lstParameters.Add("[" & spParameter.ParameterName.Trim("@"c) & "] = " & spParameter.ParameterName)
                End If
            Next

            If lstParameters.Count > 0 Then
                strSQL &= " WHERE " & Join(lstParameters.ToArray, " AND ")
            End If

            Using scCommand As New SqlCommand(strSQL, scConnection)
                scCommand.Parameters.AddRange(aspParams)
                Using sdaAdapter As New SqlDataAdapter(scCommand)
                    dtbData = New DataTable("kbRFiDBuffer")
                    sdaAdapter.Fill(dtbData)
                End Using
            End Using
        Catch excError As System.Threading.ThreadAbortException
            Throw
        Catch excError As Exception
            Throw New ApplicationException("clsDbkbRFiDBuffer.GetDataTable: Error retrieving data from table ""kbRFiDBuffer"": " & excError.Message, excError)
        End Try

        Return dtbData
    End Function

    ''' <summary>
    ''' LIKE search plus validated sort on the caller's connection.
    ''' </summary>
    Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams As SqlParameter()) As DataTable
        Dim dtbData As DataTable

        Try
            Dim strSQL As String
            Dim lstParameters As New List(Of String)
            Dim spParameter As SqlParameter

            strSQL = "SELECT [RFiDBufferID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD] FROM [kbRFiDBuffer]"

            For Each spParameter In aspParams
                If spParameter.ParameterName.StartsWith("@") = False Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
                End If
                If TypeOf spParameter.Value Is String Then
                    lstParameters.Add("[" & spParameter.ParameterName.Trim("@"c) & "] LIKE " & spParameter.ParameterName)
                Else
                    lstParameters.Add("[" & spParameter.ParameterName.Trim("@"c) & "] = " & spParameter.ParameterName)
                End If
            Next

            If lstParameters.Count > 0 Then
                strSQL &= " WHERE " & Join(lstParameters.ToArray, " AND ")
            End If
            ' If the caller still has an open SqlDataReader on scConnection, Fill fails with
            ' InvalidOperationException unless the connection string enables
            ' MultipleActiveResultSets. That reader has to be closed before calling this.
            strSQL &= " ORDER BY " & CheckOrderBy(strOrderBy)

            Using scCommand As New SqlCommand(strSQL, scConnection)
                scCommand.Parameters.AddRange(aspParams)
                Using sdaAdapter As New SqlDataAdapter(scCommand)
                    dtbData = New DataTable("kbRFiDBuffer")
                    sdaAdapter.Fill(dtbData)
                End Using
            End Using
        Catch excError As System.Threading.ThreadAbortException
            Throw
        Catch excError As Exception
            Throw New ApplicationException("clsDbkbRFiDBuffer.GetDataTable: Error retrieving data from table ""kbRFiDBuffer"": " & excError.Message, excError)
        End Try

        Return dtbData
    End Function

    ''' <summary>
    ''' Table holding the keyed row on the caller's connection. It is empty when the key is absent.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal guidRFiDBufferID As Guid) As DataTable
        Dim dtbData As DataTable

        Try
            Dim strSQL As String = "SELECT [RFiDBufferID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD] FROM [kbRFiDBuffer] WHERE [RFiDBufferID] = @RFiDBufferID"

            Using scCommand As New SqlCommand(strSQL, scConnection)
                ' The result holds only the rows carrying this key. A Guid kept from an Insert
                ' whose transaction was rolled back gives an empty table, not an error.
                scCommand.Parameters.AddWithValue("@RFiDBufferID", guidRFiDBufferID)
                Using sdaAdapter As New SqlDataAdapter(scCommand)
                    dtbData = New DataTable("kbRFiDBuffer")
                    sdaAdapter.Fill(dtbData)
                End Using
            End Using
        Catch excError As System.Threading.ThreadAbortException
            Throw
        Catch excError As Exception
            Throw New ApplicationException("clsDbkbRFiDBuffer.GetDataTable: Error retrieving data from table ""kbRFiDBuffer"": " & excError.Message, excError)
        End Try

        Return dtbData
    End Function

    ''' <summary>
    ''' Key lookup with validated sort on the caller's connection.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal guidRFiDBufferID As Guid) As DataTable
        Dim dtbData As DataTable

        Try
            ' CheckOrderBy runs while strSQL is built, before scCommand exists, so an invalid sort
            ' never reaches scConnection.
            Dim strSQL As String = "SELECT [RFiDBufferID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD] FROM [kbRFiDBuffer] WHERE [RFiDBufferID] = @RFiDBufferID ORDER BY " & CheckOrderBy(strOrderBy)

            Using scCommand As New SqlCommand(strSQL, scConnection)
                scCommand.Parameters.AddWithValue("@RFiDBufferID", guidRFiDBufferID)
                Using sdaAdapter As New SqlDataAdapter(scCommand)
                    dtbData = New DataTable("kbRFiDBuffer")
                    sdaAdapter.Fill(dtbData)
                End Using
            End Using
        Catch excError As System.Threading.ThreadAbortException
            Throw
        Catch excError As Exception
            Throw New ApplicationException("clsDbkbRFiDBuffer.GetDataTable: Error retrieving data from table ""kbRFiDBuffer"": " & excError.Message, excError)
        End Try

        Return dtbData
    End Function

    ''' <summary>
    ''' Whole buffer as a DataSet on the caller's connection. The table is named "kbRFiDBuffer".
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection) As DataSet
        Dim dstData As DataSet

        Try
            Dim strSQL As String = "SELECT [RFiDBufferID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD] FROM [kbRFiDBuffer]"

            Using scCommand As New SqlCommand(strSQL, scConnection)
                Using sdaAdapter As New SqlDataAdapter(scCommand)
                    dstData = New DataSet
                    ' Fill(DataSet, name) creates the table under that name on this first fill.
                    ' The DataSet is new, so no older table of that name can receive these rows as
                    ' extra.
                    sdaAdapter.Fill(dstData, "kbRFiDBuffer")
                End Using
            End Using
        Catch excError As System.Threading.ThreadAbortException
            Throw
        Catch excError As Exception
            Throw New ApplicationException("clsDbkbRFiDBuffer.GetDataSet: Error retrieving data from table ""kbRFiDBuffer"": " & excError.Message, excError)
        End Try

        Return dstData
    End Function

    ''' <summary>
    ''' Sorted whole buffer as a DataSet on the caller's connection.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection) As DataSet
        Dim dstData As DataSet

        Try
            ' SqlConnection is not built for use by several threads at once. Two threads must not
            ' call these connection overloads with the same scConnection at the same time.
            Dim strSQL As String = "SELECT [RFiDBufferID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD] FROM [kbRFiDBuffer] ORDER BY " & CheckOrderBy(strOrderBy)

            Using scCommand As New SqlCommand(strSQL, scConnection)
                Using sdaAdapter As New SqlDataAdapter(scCommand)
                    dstData = New DataSet
                    sdaAdapter.Fill(dstData, "kbRFiDBuffer")
                End Using
            End Using
        Catch excError As System.Threading.ThreadAbortException
            Throw
        Catch excError As Exception
            Throw New ApplicationException("clsDbkbRFiDBuffer.GetDataSet: Error retrieving data from table ""kbRFiDBuffer"": " & excError.Message, excError)
        End Try

        Return dstData
    End Function

    ''' <summary>
    ''' Equality-filtered DataSet on the caller's connection.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams As SqlParameter()) As DataSet
        Dim dstData As DataSet

        Try
            Dim strSQL As String
            Dim lstParameters As New List(Of String)
            Dim spParameter As SqlParameter

            strSQL = "SELECT [RFiDBufferID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD] FROM [kbRFiDBuffer]"

            For Each spParameter In aspParams
                If spParameter.ParameterName.StartsWith("@") = False Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
                End If
                lstParameters.Add("[" & spParameter.ParameterName.Trim("@"c) & "] = " & spParameter.ParameterName)
            Next

            If lstParameters.Count > 0 Then
                strSQL &= " WHERE " & String.Join(" AND ", lstParameters.ToArray)
            End If

            Using scCommand As New SqlCommand(strSQL, scConnection)
                ' Parameter values are sent typed. A Boolean Value reaches SQL Server as bit and
                ' compares with ScannedIsRFiD directly, with no conversion written into the SQL
                ' text.
                scCommand.Parameters.AddRange(aspParams)
                Using sdaAdapter As New SqlDataAdapter(scCommand)
                    dstData = New DataSet
                    sdaAdapter.Fill(dstData, "kbRFiDBuffer")
                End Using
            End Using
        Catch excError As System.Threading.ThreadAbortException
            Throw
        Catch excError As Exception
            Throw New ApplicationException("clsDbkbRFiDBuffer.GetDataSet: Error retrieving data from table ""kbRFiDBuffer"": " & excError.Message, excError)
        End Try

        Return dstData
    End Function

    ''' <summary>
    ''' Equality-filtered and sorted DataSet on the caller's connection.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams As SqlParameter()) As DataSet
        Dim dstData As DataSet

        Try
            Dim strSQL As String
            Dim lstParameters As New List(Of String)
            Dim spParameter As SqlParameter

            strSQL = "SELECT [RFiDBufferID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD] FROM [kbRFiDBuffer]"

            For Each spParameter In aspParams
                If spParameter.ParameterName.StartsWith("@") = False Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
                End If
                lstParameters.Add("[" & spParameter.ParameterName.Trim("@"c) & "] = " & spParameter.ParameterName)
            Next

            If lstParameters.Count > 0 Then
                strSQL &= " WHERE " & String.Join(" AND ", lstParameters.ToArray)
            End If
            ' Example: "@ScannedIsRFiD" = True with strOrderBy "ScannedDateTime" returns the rows
            ' whose ScannedIsRFiD is 1, oldest first, in Tables("kbRFiDBuffer"). Rows with NULL
            ' ScannedDateTime come first, since SQL Server sorts NULL lowest.
            strSQL &= " ORDER BY " & CheckOrderBy(strOrderBy)

            Using scCommand As New SqlCommand(strSQL, scConnection)
                scCommand.Parameters.AddRange(aspParams)
                Using sdaAdapter As New SqlDataAdapter(scCommand)
                    dstData = New DataSet
                    sdaAdapter.Fill(dstData, "kbRFiDBuffer")
                End Using
            End Using
        Catch excError As System.Threading.ThreadAbortException
            Throw
        Catch excError As Exception
            Throw New ApplicationException("clsDbkbRFiDBuffer.GetDataSet: Error retrieving data from table ""kbRFiDBuffer"": " & excError.Message, excError)
        End Try

        Return dstData
    End Function

    ''' <summary>
    ''' LIKE-filtered DataSet on the caller's connection.
    ''' </summary>
    Friend Shared Function GetDataSetLike(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams As SqlParameter()) As DataSet
        Dim dstData As DataSet

        Try
            Dim strSQL As String
            Dim lstParameters As New List(Of String)
            Dim spParameter As SqlParameter

            strSQL = "SELECT [RFiDBufferID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD] FROM [kbRFiDBuffer]"

            For Each spParameter In aspParams
                If spParameter.ParameterName.StartsWith("@") = False Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
                End If
                If TypeOf spParameter.Value Is String Then
                    ' A parameter declared with SqlDbType.NVarChar but holding a non-String Value,
                    ' such as a number, is compared with =, because the choice looks only at the
                    ' runtime type of Value.
                    lstParameters.Add("[" & spParameter.ParameterName.Trim("@"c) & "] LIKE " & spParameter.ParameterName)
                Else
                    lstParameters.Add("[" & spParameter.ParameterName.Trim("@"c) & "] = " & spParameter.ParameterName)
                End If
            Next

            If lstParameters.Count > 0 Then
                strSQL &= " WHERE " & Join(lstParameters.ToArray, " AND ")
            End If

            Using scCommand As New SqlCommand(strSQL, scConnection)
                scCommand.Parameters.AddRange(aspParams)
                Using sdaAdapter As New SqlDataAdapter(scCommand)
                    dstData = New DataSet
                    sdaAdapter.Fill(dstData, "kbRFiDBuffer")
                End Using
            End Using
        Catch excError As System.Threading.ThreadAbortException
            Throw
        Catch excError As Exception
            Throw New ApplicationException("clsDbkbRFiDBuffer.GetDataSet: Error retrieving data from table ""kbRFiDBuffer"": " & excError.Message, excError)
        End Try

        Return dstData
    End Function

    ''' <summary>
    ''' LIKE-filtered and sorted DataSet on the caller's connection.
    ''' </summary>
    Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams As SqlParameter()) As DataSet
        Dim dstData As DataSet

        Try
            Dim strSQL As String
            Dim lstParameters As New List(Of String)
            Dim spParameter As SqlParameter

            strSQL = "SELECT [RFiDBufferID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD] FROM [kbRFiDBuffer]"

            For Each spParameter In aspParams
                If spParameter.ParameterName.StartsWith("@") = False Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
                End If
                If TypeOf spParameter.Value Is String Then
                    lstParameters.Add("[" & spParameter.ParameterName.Trim("@"c) & "] LIKE " & spParameter.ParameterName)
                Else
                    lstParameters.Add("[" & spParameter.ParameterName.Trim("@"c) & "] = " & spParameter.ParameterName)
                End If
            Next

            If lstParameters.Count > 0 Then
                strSQL &= " WHERE " & Join(lstParameters.ToArray, " AND ")
            End If
            ' The statement goes to the server with its parameters. LIKE patterns stay parameter
            ' values and never enter the SQL text, so a pattern containing a quote, such as "O'%",
            ' needs no escaping.
            strSQL &= " ORDER BY " & CheckOrderBy(strOrderBy)

            Using scCommand As New SqlCommand(strSQL, scConnection)
                scCommand.Parameters.AddRange(aspParams)
                Using sdaAdapter As New SqlDataAdapter(scCommand)
                    dstData = New DataSet
                    sdaAdapter.Fill(dstData, "kbRFiDBuffer")
                End Using
            End Using
        Catch excError As System.Threading.ThreadAbortException
            Throw
        Catch excError As Exception
            Throw New ApplicationException("clsDbkbRFiDBuffer.GetDataSet: Error retrieving data from table ""kbRFiDBuffer"": " & excError.Message, excError)
        End Try

        Return dstData
    End Function

    ''' <summary>
    ''' Keyed row as a DataSet on the caller's connection. A missing key leaves the table empty.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal guidRFiDBufferID As Guid) As DataSet
        Dim dstData As DataSet

        Try
            Dim strSQL As String = "SELECT [RFiDBufferID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD] FROM [kbRFiDBuffer] WHERE [RFiDBufferID] = @RFiDBufferID"

            Using scCommand As New SqlCommand(strSQL, scConnection)
                ' If scConnection is closed, Fill opens and closes it around this single read. A
                ' caller doing several reads in a row can open it once beforehand, and each read
                ' then leaves it open.
                scCommand.Parameters.AddWithValue("@RFiDBufferID", guidRFiDBufferID)
                Using sdaAdapter As New SqlDataAdapter(scCommand)
                    dstData = New DataSet
                    sdaAdapter.Fill(dstData, "kbRFiDBuffer")
                End Using
            End Using
        Catch excError As System.Threading.ThreadAbortException
            Throw
        Catch excError As Exception
            Throw New ApplicationException("clsDbkbRFiDBuffer.GetDataSet: Error retrieving data from table ""kbRFiDBuffer"": " & excError.Message, excError)
        End Try

        Return dstData
    End Function

    ''' <summary>
    ''' Keyed row as a DataSet with validated sort, on the caller's connection.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal guidRFiDBufferID As Guid) As DataSet
        Dim dstData As DataSet

        Try
            ' Even the keyed form needs a valid sort. "RFiDBufferID" or "ScannedDateTime" is
            ' enough when only one row can come back.
            Dim strSQL As String = "SELECT [RFiDBufferID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD] FROM [kbRFiDBuffer] WHERE [RFiDBufferID] = @RFiDBufferID ORDER BY " & CheckOrderBy(strOrderBy)

            Using scCommand As New SqlCommand(strSQL, scConnection)
                scCommand.Parameters.AddWithValue("@RFiDBufferID", guidRFiDBufferID)
                Using sdaAdapter As New SqlDataAdapter(scCommand)
                    dstData = New DataSet
                    sdaAdapter.Fill(dstData, "kbRFiDBuffer")
                End Using
            End Using
        Catch excError As System.Threading.ThreadAbortException
            Throw
        Catch excError As Exception
            Throw New ApplicationException("clsDbkbRFiDBuffer.GetDataSet: Error retrieving data from table ""kbRFiDBuffer"": " & excError.Message, excError)
        End Try

        Return dstData
    End Function

    ''' <summary>
    ''' Same result as GetDataSet(SqlConnection, Guid); only the error text names GetRecord.
    ''' </summary>
    Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal guidRFiDBufferID As Guid) As DataSet
        Dim dstData As DataSet

        Try
            Dim strSQL As String = "SELECT [RFiDBufferID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD] FROM [kbRFiDBuffer] WHERE [RFiDBufferID] = @RFiDBufferID"

            Using scCommand As New SqlCommand(strSQL, scConnection)
                scCommand.Parameters.AddWithValue("@RFiDBufferID", guidRFiDBufferID)
                Using sdaAdapter As New SqlDataAdapter(scCommand)
                    dstData = New DataSet
                    sdaAdapter.Fill(dstData, "kbRFiDBuffer")
                End Using
            End Using
        Catch excError As System.Threading.ThreadAbortException
            Throw
        Catch excError As Exception
            Throw New ApplicationException("clsDbkbRFiDBuffer.GetRecord: Error retrieving data from table ""kbRFiDBuffer"": " & excError.Message, excError)
        End Try

        Return dstData
    End Function

    ''' <summary>
    ''' Equality-filtered DataSet on the caller's connection, reported as GetRecord.
    ''' </summary>
    Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams As SqlParameter()) As DataSet
        Dim dstData As DataSet

        Try
            Dim strSQL As String
            Dim lstParameters As New List(Of String)
            Dim spParameter As SqlParameter

            strSQL = "SELECT [RFiDBufferID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD] FROM [kbRFiDBuffer]"

            For Each spParameter In aspParams
                If spParameter.ParameterName.StartsWith("@") = False Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
                End If
                lstParameters.Add("[" & spParameter.ParameterName.Trim("@"c) & "] = " & spParameter.ParameterName)
            Next

            If lstParameters.Count > 0 Then
                strSQL &= " WHERE " & String.Join(" AND ", lstParameters.ToArray)
            End If

            Using scCommand As New SqlCommand(strSQL, scConnection)
                ' With no parameters this returns every row through the caller's connection. None
                ' of the Get methods treats an empty aspParams as an error.
                scCommand.Parameters.AddRange(aspParams)
                Using sdaAdapter As New SqlDataAdapter(scCommand)
                    dstData = New DataSet
                    sdaAdapter.Fill(dstData, "kbRFiDBuffer")
                End Using
            End Using
        Catch excError As System.Threading.ThreadAbortException
            Throw
        Catch excError As Exception
            Throw New ApplicationException("clsDbkbRFiDBuffer.GetRecord: Error retrieving data from table ""kbRFiDBuffer"": " & excError.Message, excError)
        End Try

        Return dstData
    End Function

    ''' <summary>
    ''' LIKE-filtered DataSet on the caller's connection, reported as GetRecord.
    ''' </summary>
    Friend Shared Function GetRecordLike(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams As SqlParameter()) As DataSet
        Dim dstData As DataSet

        Try
            Dim strSQL As String
            Dim lstParameters As New List(Of String)
            Dim spParameter As SqlParameter

            strSQL = "SELECT [RFiDBufferID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD] FROM [kbRFiDBuffer]"

            For Each spParameter In aspParams
                If spParameter.ParameterName.StartsWith("@") = False Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
                End If
                If TypeOf spParameter.Value Is String Then
                    ' A pattern character that has to match literally can be put in brackets, as
                    ' T-SQL LIKE allows. Value "50[%]" matches the text "50%" exactly rather than
                    ' everything starting with "50".
                    lstParameters.Add("[" & spParameter.ParameterName.Trim("@"c) & "] LIKE " & spParameter.ParameterName)
                Else
                    lstParameters.Add("[" & spParameter.ParameterName.Trim("@"c) & "] = " & spParameter.ParameterName)
                End If
            Next

            If lstParameters.Count > 0 Then
                strSQL &= " WHERE " & Join(lstParameters.ToArray, " AND ")
            End If

            Using scCommand As New SqlCommand(strSQL, scConnection)
                scCommand.Parameters.AddRange(aspParams)
                Using sdaAdapter As New SqlDataAdapter(scCommand)
                    dstData = New DataSet
                    sdaAdapter.Fill(dstData, "kbRFiDBuffer")
                End Using
            End Using
        Catch excError As System.Threading.ThreadAbortException
            Throw
        Catch excError As Exception
            Throw New ApplicationException("clsDbkbRFiDBuffer.GetRecord: Error retrieving data from table ""kbRFiDBuffer"": " & excError.Message, excError)
        End Try

        Return dstData
    End Function

    ''' <summary>
    ''' First row of the whole table inside the caller's transaction. It sees rows that this
    ''' transaction has inserted or changed but not yet committed.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As DataRow
        Dim drRow As DataRow = Nothing

        Try
            Dim strSQL As String = "SELECT [RFiDBufferID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD] FROM [kbRFiDBuffer]"

            ' The command is built with the transaction. On a connection with a pending local
            ' transaction, SqlClient refuses a command that lacks it.
            Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                Using sdaAdapter As New SqlDataAdapter(scCommand)
                    Using dtbData As New DataTable("kbRFiDBuffer")
                        ' An active transaction keeps its connection open, so Fill neither opens
                        ' nor closes it here. The read runs under stTransaction's isolation level;
                        ' under REPEATABLE READ or SERIALIZABLE the locks it takes on kbRFiDBuffer
                        ' last until the caller commits or rolls back.
                        sdaAdapter.Fill(dtbData)

                        If dtbData.Rows.Count > 0 Then
                            drRow = dtbData.Rows(0)
                        End If
                    End Using
                End Using
            End Using
        Catch excError As System.Threading.ThreadAbortException
            Throw
        Catch excError As Exception
            Throw New ApplicationException("clsDbkbRFiDBuffer.GetDataRow: Error retrieving data from table ""kbRFiDBuffer"": " & excError.Message, excError)
        End Try

        Return drRow
    End Function

    ''' <summary>
    ''' First row matching all equality filters, read inside the caller's transaction, or Nothing
    ''' when none matches.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams As SqlParameter()) As DataRow
        Dim drRow As DataRow = Nothing

        Try
            Dim strSQL As String
            Dim lstParameters As New List(Of String)
            Dim spParameter As SqlParameter

            strSQL = "SELECT [RFiDBufferID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD] FROM [kbRFiDBuffer]"

            For Each spParameter In aspParams
                If spParameter.ParameterName.StartsWith("@") = False Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
                End If
                ' Filtering and then updating the chosen row in the same stTransaction keeps the
                ' two steps together. Under the default READ COMMITTED level another connection
                ' can still change the row between them; a stricter isolation level on
                ' stTransaction holds it.
                lstParameters.Add("[" & spParameter.ParameterName.Trim("@"c) & "] = " & spParameter.ParameterName)
            Next

            If lstParameters.Count > 0 Then
                strSQL &= " WHERE " & String.Join(" AND ", lstParameters.ToArray)
            End If

            Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                scCommand.Parameters.AddRange(aspParams)
                Using sdaAdapter As New SqlDataAdapter(scCommand)
                    Using dtbData As New DataTable("kbRFiDBuffer")
                        sdaAdapter.Fill(dtbData)

                        If dtbData.Rows.Count > 0 Then
                            drRow = dtbData.Rows(0)
                        End If
                    End Using
                End Using
            End Using
        Catch excError As System.Threading.ThreadAbortException
            Throw
        Catch excError As Exception
            Throw New ApplicationException("clsDbkbRFiDBuffer.GetDataRow: Error retrieving data from table ""kbRFiDBuffer"": " & excError.Message, excError)
        End Try

        Return drRow
    End Function

    ''' <summary>
    ''' First row of a LIKE search inside the caller's transaction.
    ''' </summary>
    Friend Shared Function GetDataRowLike(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams As SqlParameter()) As DataRow
        Dim drRow As DataRow = Nothing

        Try
            Dim strSQL As String
            Dim lstParameters As New List(Of String)
            Dim spParameter As SqlParameter

            strSQL = "SELECT [RFiDBufferID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD] FROM [kbRFiDBuffer]"

            For Each spParameter In aspParams
                If spParameter.ParameterName.StartsWith("@") = False Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
                End If
                If TypeOf spParameter.Value Is String Then
                    ' Rows inserted earlier in stTransaction are matched by the pattern as well,
                    ' because this query runs inside the same transaction.
                    lstParameters.Add("[" & spParameter.ParameterName.Trim("@"c) & "] LIKE " & spParameter.ParameterName)
                Else
                    lstParameters.Add("[" & spParameter.ParameterName.Trim("@"c) & "] = " & spParameter.ParameterName)
                End If
            Next

            If lstParameters.Count > 0 Then
                strSQL &= " WHERE " & Join(lstParameters.ToArray, " AND ")
            End If

            Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                scCommand.Parameters.AddRange(aspParams)
                Using sdaAdapter As New SqlDataAdapter(scCommand)
                    Using dtbData As New DataTable("kbRFiDBuffer")
                        sdaAdapter.Fill(dtbData)

                        If dtbData.Rows.Count > 0 Then
                            drRow = dtbData.Rows(0)
                        End If
                    End Using
                End Using
            End Using
        Catch excError As System.Threading.ThreadAbortException
            Throw
        Catch excError As Exception
            Throw New ApplicationException("clsDbkbRFiDBuffer.GetDataRow: Error retrieving data from table ""kbRFiDBuffer"": " & excError.Message, excError)
        End Try

        Return drRow
    End Function

    ''' <summary>
    ''' Row with this key inside the caller's transaction. A row inserted earlier in the same
    ''' uncommitted transaction is found.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal guidRFiDBufferID As Guid) As DataRow
        Dim drRow As DataRow = Nothing

        Try
            Dim strSQL As String = "SELECT [RFiDBufferID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD] FROM [kbRFiDBuffer] WHERE [RFiDBufferID] = @RFiDBufferID"

            Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                ' A common sequence is Insert(conn, tx, ...) returning the key, then this call
                ' with that key to read the row back before commit. After a rollback the same key
                ' finds nothing.
                scCommand.Parameters.AddWithValue("@RFiDBufferID", guidRFiDBufferID)
                Using sdaAdapter As New SqlDataAdapter(scCommand)
                    Using dtbData As New DataTable("kbRFiDBuffer")
                        sdaAdapter.Fill(dtbData)

                        If dtbData.Rows.Count > 0 Then
                            drRow = dtbData.Rows(0)
                        End If
                    End Using
                End Using
            End Using
        Catch excError As System.Threading.ThreadAbortException
            Throw
        Catch excError As Exception
            Throw New ApplicationException("clsDbkbRFiDBuffer.GetDataRow: Error retrieving data from table ""kbRFiDBuffer"": " & excError.Message, excError)
        End Try

        Return drRow
    End Function

    ''' <summary>
    ''' Whole buffer read inside the caller's transaction.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As DataTable
        Dim dtbData As DataTable

        Try
            Dim strSQL As String = "SELECT [RFiDBufferID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD] FROM [kbRFiDBuffer]"

            Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                Using sdaAdapter As New SqlDataAdapter(scCommand)
                    dtbData = New DataTable("kbRFiDBuffer")
                    ' The returned table keeps its rows even if the caller later rolls back. It is
                    ' a detached copy of what the transaction saw, not a live view of the table.
                    sdaAdapter.Fill(dtbData)
                End Using
            End Using
        Catch excError As System.Threading.ThreadAbortException
            Throw
        Catch excError As Exception
            Throw New ApplicationException("clsDbkbRFiDBuffer.GetDataTable: Error retrieving data from table ""kbRFiDBuffer"": " & excError.Message, excError)
        End Try

        Return dtbData
    End Function

    ''' <summary>
    ''' Sorted whole buffer inside the caller's transaction.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As DataTable
        Dim dtbData As DataTable

        Try
            ' An invalid sort throws before the command is created, so stTransaction is not
            ' touched and stays usable for the caller.
            Dim strSQL As String = "SELECT [RFiDBufferID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD] FROM [kbRFiDBuffer] ORDER BY " & CheckOrderBy(strOrderBy)

            Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                Using sdaAdapter As New SqlDataAdapter(scCommand)
                    dtbData = New DataTable("kbRFiDBuffer")
                    sdaAdapter.Fill(dtbData)
                End Using
            End Using
        Catch excError As System.Threading.ThreadAbortException
            Throw
        Catch excError As Exception
            Throw New ApplicationException("clsDbkbRFiDBuffer.GetDataTable: Error retrieving data from table ""kbRFiDBuffer"": " & excError.Message, excError)
        End Try

        Return dtbData
    End Function

    ''' <summary>
    ''' Equality-filtered table inside the caller's transaction.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams As SqlParameter()) As DataTable
        Dim dtbData As DataTable

        Try
            Dim strSQL As String
            Dim lstParameters As New List(Of String)
            Dim spParameter As SqlParameter

            strSQL = "SELECT [RFiDBufferID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD] FROM [kbRFiDBuffer]"

            For Each spParameter In aspParams
                If spParameter.ParameterName.StartsWith("@") = False Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
                End If
                lstParameters.Add("[" & spParameter.ParameterName.Trim("@"c) & "] = " & spParameter.ParameterName)
            Next

            If lstParameters.Count > 0 Then
                strSQL &= " WHERE " & String.Join(" AND ", lstParameters.ToArray)
            End If

            Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                ' A read blocked by locks that other connections hold waits up to the SqlCommand
                ' default timeout of 30 seconds and then fails, wrapped. stTransaction stays with
                ' the caller, who decides whether to retry or roll back.
                scCommand.Parameters.AddRange(aspParams)
                Using sdaAdapter As New SqlDataAdapter(scCommand)
                    dtbData = New DataTable("kbRFiDBuffer")
                    sdaAdapter.Fill(dtbData)
                End Using
            End Using
        Catch excError As System.Threading.ThreadAbortException
            Throw
        Catch excError As Exception
            Throw New ApplicationException("clsDbkbRFiDBuffer.GetDataTable: Error retrieving data from table ""kbRFiDBuffer"": " & excError.Message, excError)
        End Try

        Return dtbData
    End Function

    ''' <summary>
    ''' Equality-filtered, sorted table inside the caller's transaction.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams As SqlParameter()) As DataTable
        Dim dtbData As DataTable

        Try
            Dim strSQL As String
            Dim lstParameters As New List(Of String)
            Dim spParameter As SqlParameter

            strSQL = "SELECT [RFiDBufferID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD] FROM [kbRFiDBuffer]"

            For Each spParameter In aspParams
                If spParameter.ParameterName.StartsWith("@") = False Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
                End If
                lstParameters.Add("[" & spParameter.ParameterName.Trim("@"c) & "] = " & spParameter.ParameterName)
            Next

            If lstParameters.Count > 0 Then
                strSQL &= " WHERE " & String.Join(" AND ", lstParameters.ToArray)
            End If
            ' Example: strOrderBy "ScannedDateTime DESC" with "@ScannedIsRFiD" = False gives ...
            ' WHERE [ScannedIsRFiD] = @ScannedIsRFiD ORDER BY ScannedDateTime DESC inside
            ' stTransaction: newest first among the rows whose ScannedIsRFiD is 0.
            strSQL &= " ORDER BY " & CheckOrderBy(strOrderBy)

            Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                scCommand.Parameters.AddRange(aspParams)
                Using sdaAdapter As New SqlDataAdapter(scCommand)
                    dtbData = New DataTable("kbRFiDBuffer")
                    sdaAdapter.Fill(dtbData)
                End Using
            End Using
        Catch excError As System.Threading.ThreadAbortException
            Throw
        Catch excError As Exception
            Throw New ApplicationException("clsDbkbRFiDBuffer.GetDataTable: Error retrieving data from table ""kbRFiDBuffer"": " & excError.Message, excError)
        End Try

        Return dtbData
    End Function

    ''' <summary>
    ''' LIKE-filtered table inside the caller's transaction.
    ''' </summary>
    Friend Shared Function GetDataTableLike(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams As SqlParameter()) As DataTable
        Dim dtbData As DataTable

        Try
            Dim strSQL As String
            Dim lstParameters As New List(Of String)
            Dim spParameter As SqlParameter

            strSQL = "SELECT [RFiDBufferID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD] FROM [kbRFiDBuffer]"

            For Each spParameter In aspParams
                If spParameter.ParameterName.StartsWith("@") = False Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
                End If
                If TypeOf spParameter.Value Is String Then
                    ' An empty string Value is still a String and becomes a LIKE against an empty
                    ' pattern. That matches only ScannedData equal to the empty string, not NULL
                    ' and not every row.
                    lstParameters.Add("[" & spParameter.ParameterName.Trim("@"c) & "] LIKE " & spParameter.ParameterName)
                Else
                    lstParameters.Add("[" & spParameter.ParameterName.Trim("@"c) & "] = " & spParameter.ParameterName)
                End If
            Next

            If lstParameters.Count > 0 Then
                strSQL &= " WHERE " & Join(lstParameters.ToArray, " AND ")
            End If

            Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                scCommand.Parameters.AddRange(aspParams)
                Using sdaAdapter As New SqlDataAdapter(scCommand)
                    dtbData = New DataTable("kbRFiDBuffer")
                    sdaAdapter.Fill(dtbData)
                End Using
            End Using
        Catch excError As System.Threading.ThreadAbortException
            Throw
        Catch excError As Exception
            Throw New ApplicationException("clsDbkbRFiDBuffer.GetDataTable: Error retrieving data from table ""kbRFiDBuffer"": " & excError.Message, excError)
        End Try

        Return dtbData
    End Function

    ''' <summary>
    ''' LIKE-filtered, sorted table inside the caller's transaction.
    ''' </summary>
    Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams As SqlParameter()) As DataTable
        Dim dtbData As DataTable

        Try
            Dim strSQL As String
            Dim lstParameters As New List(Of String)
            Dim spParameter As SqlParameter

            strSQL = "SELECT [RFiDBufferID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD] FROM [kbRFiDBuffer]"

            For Each spParameter In aspParams
                If spParameter.ParameterName.StartsWith("@") = False Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
                End If
                If TypeOf spParameter.Value Is String Then
                    lstParameters.Add("[" & spParameter.ParameterName.Trim("@"c) & "] LIKE " & spParameter.ParameterName)
                Else
                    lstParameters.Add("[" & spParameter.ParameterName.Trim("@"c) & "] = " & spParameter.ParameterName)
                End If
            Next

            If lstParameters.Count > 0 Then
                strSQL &= " WHERE " & Join(lstParameters.ToArray, " AND ")
            End If
            ' Filters are built and checked first, then the sort. Either failure throws before the
            ' command is created, so nothing runs inside stTransaction.
            strSQL &= " ORDER BY " & CheckOrderBy(strOrderBy)

            Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                scCommand.Parameters.AddRange(aspParams)
                Using sdaAdapter As New SqlDataAdapter(scCommand)
                    dtbData = New DataTable("kbRFiDBuffer")
                    sdaAdapter.Fill(dtbData)
                End Using
            End Using
        Catch excError As System.Threading.ThreadAbortException
            Throw
        Catch excError As Exception
            Throw New ApplicationException("clsDbkbRFiDBuffer.GetDataTable: Error retrieving data from table ""kbRFiDBuffer"": " & excError.Message, excError)
        End Try

        Return dtbData
    End Function

    ''' <summary>
    ''' Keyed row as a table inside the caller's transaction. It is empty when the key is absent.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal guidRFiDBufferID As Guid) As DataTable
        Dim dtbData As DataTable

        Try
            Dim strSQL As String = "SELECT [RFiDBufferID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD] FROM [kbRFiDBuffer] WHERE [RFiDBufferID] = @RFiDBufferID"

            Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                ' The result reflects the transaction's own pending changes: a row this
                ' transaction deleted is not found, and a row it inserted is.
                scCommand.Parameters.AddWithValue("@RFiDBufferID", guidRFiDBufferID)
                Using sdaAdapter As New SqlDataAdapter(scCommand)
                    dtbData = New DataTable("kbRFiDBuffer")
                    sdaAdapter.Fill(dtbData)
                End Using
            End Using
        Catch excError As System.Threading.ThreadAbortException
            Throw
        Catch excError As Exception
            Throw New ApplicationException("clsDbkbRFiDBuffer.GetDataTable: Error retrieving data from table ""kbRFiDBuffer"": " & excError.Message, excError)
        End Try

        Return dtbData
    End Function

    ''' <summary>
    ''' Keyed row with validated sort inside the caller's transaction.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal guidRFiDBufferID As Guid) As DataTable
        Dim dtbData As DataTable

        Try
            Dim strSQL As String = "SELECT [RFiDBufferID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD] FROM [kbRFiDBuffer] WHERE [RFiDBufferID] = @RFiDBufferID ORDER BY " & CheckOrderBy(strOrderBy)

            Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                scCommand.Parameters.AddWithValue("@RFiDBufferID", guidRFiDBufferID)
                Using sdaAdapter As New SqlDataAdapter(scCommand)
                    dtbData = New DataTable("kbRFiDBuffer")
                    sdaAdapter.Fill(dtbData)
                End Using
            End Using
        Catch excError As System.Threading.ThreadAbortException
            Throw
        Catch excError As Exception
            Throw New ApplicationException("clsDbkbRFiDBuffer.GetDataTable: Error retrieving data from table ""kbRFiDBuffer"": " & excError.Message, excError)
        End Try

        Return dtbData
    End Function

    ''' <summary>
    ''' Whole buffer as a DataSet inside the caller's transaction.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As DataSet
        Dim dstData As DataSet

        Try
            Dim strSQL As String = "SELECT [RFiDBufferID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD] FROM [kbRFiDBuffer]"

            Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                Using sdaAdapter As New SqlDataAdapter(scCommand)
                    dstData = New DataSet
                    ' Later commits or rollbacks by the caller do not change this DataSet. It
                    ' holds what the transaction saw at the moment of the read.
                    sdaAdapter.Fill(dstData, "kbRFiDBuffer")
                End Using
            End Using
        Catch excError As System.Threading.ThreadAbortException
            Throw
        Catch excError As Exception
            Throw New ApplicationException("clsDbkbRFiDBuffer.GetDataSet: Error retrieving data from table ""kbRFiDBuffer"": " & excError.Message, excError)
        End Try

        Return dstData
    End Function

    ''' <summary>
    ''' Sorted whole buffer as a DataSet inside the caller's transaction.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As DataSet
        Dim dstData As DataSet

        Try
            Dim strSQL As String = "SELECT [RFiDBufferID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD] FROM [kbRFiDBuffer] ORDER BY " & CheckOrderBy(strOrderBy)

            Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                Using sdaAdapter As New SqlDataAdapter(scCommand)
                    dstData = New DataSet
                    sdaAdapter.Fill(dstData, "kbRFiDBuffer")
                End Using
            End Using
        Catch excError As System.Threading.ThreadAbortException
            Throw
        Catch excError As Exception
            Throw New ApplicationException("clsDbkbRFiDBuffer.GetDataSet: Error retrieving data from table ""kbRFiDBuffer"": " & excError.Message, excError)
        End Try

        Return dstData
    End Function

    ''' <summary>
    ''' Equality-filtered DataSet inside the caller's transaction.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams As SqlParameter()) As DataSet
        Dim dstData As DataSet

        Try
            Dim strSQL As String
            Dim lstParameters As New List(Of String)
            Dim spParameter As SqlParameter

            strSQL = "SELECT [RFiDBufferID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD] FROM [kbRFiDBuffer]"

            For Each spParameter In aspParams
                If spParameter.ParameterName.StartsWith("@") = False Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
                End If
                lstParameters.Add("[" & spParameter.ParameterName.Trim("@"c) & "] = " & spParameter.ParameterName)
            Next

            If lstParameters.Count > 0 Then
                strSQL &= " WHERE " & String.Join(" AND ", lstParameters.ToArray)
            End If

            Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                ' Several equality filters narrow together. Passing "@RFiDBufferID" with any other
                ' column returns the keyed row only when that other column matches too.
                scCommand.Parameters.AddRange(aspParams)
                Using sdaAdapter As New SqlDataAdapter(scCommand)
                    dstData = New DataSet
                    sdaAdapter.Fill(dstData, "kbRFiDBuffer")
                End Using
            End Using
        Catch excError As System.Threading.ThreadAbortException
            Throw
        Catch excError As Exception
            Throw New ApplicationException("clsDbkbRFiDBuffer.GetDataSet: Error retrieving data from table ""kbRFiDBuffer"": " & excError.Message, excError)
        End Try

        Return dstData
    End Function

    ''' <summary>
    ''' Equality-filtered, sorted DataSet inside the caller's transaction.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams As SqlParameter()) As DataSet
        Dim dstData As DataSet

        Try
            Dim strSQL As String
            Dim lstParameters As New List(Of String)
            Dim spParameter As SqlParameter

            strSQL = "SELECT [RFiDBufferID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD] FROM [kbRFiDBuffer]"

            For Each spParameter In aspParams
                If spParameter.ParameterName.StartsWith("@") = False Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
                End If
                lstParameters.Add("[" & spParameter.ParameterName.Trim("@"c) & "] = " & spParameter.ParameterName)
            Next

            If lstParameters.Count > 0 Then
                strSQL &= " WHERE " & String.Join(" AND ", lstParameters.ToArray)
            End If
            strSQL &= " ORDER BY " & CheckOrderBy(strOrderBy)

            Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                scCommand.Parameters.AddRange(aspParams)
                Using sdaAdapter As New SqlDataAdapter(scCommand)
                    dstData = New DataSet
                    sdaAdapter.Fill(dstData, "kbRFiDBuffer")
                End Using
            End Using
        Catch excError As System.Threading.ThreadAbortException
            Throw
        Catch excError As Exception
            Throw New ApplicationException("clsDbkbRFiDBuffer.GetDataSet: Error retrieving data from table ""kbRFiDBuffer"": " & excError.Message, excError)
        End Try

        Return dstData
    End Function

    ''' <summary>
    ''' LIKE-filtered DataSet inside the caller's transaction.
    ''' </summary>
    Friend Shared Function GetDataSetLike(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams As SqlParameter()) As DataSet
        Dim dstData As DataSet

        Try
            Dim strSQL As String
            Dim lstParameters As New List(Of String)
            Dim spParameter As SqlParameter

            strSQL = "SELECT [RFiDBufferID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD] FROM [kbRFiDBuffer]"

            For Each spParameter In aspParams
                If spParameter.ParameterName.StartsWith("@") = False Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
                End If
                If TypeOf spParameter.Value Is String Then
                    ' An underscore stands for exactly one character. Value "E2__" matches
                    ' four-character ScannedData starting with "E2", such as "E2AB", but not
                    ' "E2ABC".
                    lstParameters.Add("[" & spParameter.ParameterName.Trim("@"c) & "] LIKE " & spParameter.ParameterName)
                Else
                    lstParameters.Add("[" & spParameter.ParameterName.Trim("@"c) & "] = " & spParameter.ParameterName)
                End If
            Next

            If lstParameters.Count > 0 Then
                strSQL &= " WHERE " & Join(lstParameters.ToArray, " AND ")
            End If

            Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                scCommand.Parameters.AddRange(aspParams)
                Using sdaAdapter As New SqlDataAdapter(scCommand)
                    dstData = New DataSet
                    sdaAdapter.Fill(dstData, "kbRFiDBuffer")
                End Using
            End Using
        Catch excError As System.Threading.ThreadAbortException
            Throw
        Catch excError As Exception
            Throw New ApplicationException("clsDbkbRFiDBuffer.GetDataSet: Error retrieving data from table ""kbRFiDBuffer"": " & excError.Message, excError)
        End Try

        Return dstData
    End Function

    ''' <summary>
    ''' LIKE-filtered, sorted DataSet inside the caller's transaction.
    ''' </summary>
    Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams As SqlParameter()) As DataSet
        Dim dstData As DataSet

        Try
            Dim strSQL As String
            Dim lstParameters As New List(Of String)
            Dim spParameter As SqlParameter

            strSQL = "SELECT [RFiDBufferID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD] FROM [kbRFiDBuffer]"

            For Each spParameter In aspParams
                If spParameter.ParameterName.StartsWith("@") = False Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
                End If
                If TypeOf spParameter.Value Is String Then
                    lstParameters.Add("[" & spParameter.ParameterName.Trim("@"c) & "] LIKE " & spParameter.ParameterName)
                Else
                    lstParameters.Add("[" & spParameter.ParameterName.Trim("@"c) & "] = " & spParameter.ParameterName)
                End If
            Next

            If lstParameters.Count > 0 Then
                strSQL &= " WHERE " & Join(lstParameters.ToArray, " AND ")
            End If
            ' Example: strOrderBy "ScannedData" with "@ScannedData" = "A%" gives ... WHERE
            ' [ScannedData] LIKE @ScannedData ORDER BY ScannedData inside stTransaction: readings
            ' starting with "A" in text order.
            strSQL &= " ORDER BY " & CheckOrderBy(strOrderBy)

            Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                scCommand.Parameters.AddRange(aspParams)
                Using sdaAdapter As New SqlDataAdapter(scCommand)
                    dstData = New DataSet
                    sdaAdapter.Fill(dstData, "kbRFiDBuffer")
                End Using
            End Using
        Catch excError As System.Threading.ThreadAbortException
            Throw
        Catch excError As Exception
            Throw New ApplicationException("clsDbkbRFiDBuffer.GetDataSet: Error retrieving data from table ""kbRFiDBuffer"": " & excError.Message, excError)
        End Try

        Return dstData
    End Function

    ''' <summary>
    ''' Keyed row as a DataSet inside the caller's transaction.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal guidRFiDBufferID As Guid) As DataSet
        Dim dstData As DataSet

        Try
            Dim strSQL As String = "SELECT [RFiDBufferID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD] FROM [kbRFiDBuffer] WHERE [RFiDBufferID] = @RFiDBufferID"

            Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                scCommand.Parameters.AddWithValue("@RFiDBufferID", guidRFiDBufferID)
                Using sdaAdapter As New SqlDataAdapter(scCommand)
                    dstData = New DataSet
                    sdaAdapter.Fill(dstData, "kbRFiDBuffer")
                End Using
            End Using
        Catch excError As System.Threading.ThreadAbortException
            Throw
        Catch excError As Exception
            Throw New ApplicationException("clsDbkbRFiDBuffer.GetDataSet: Error retrieving data from table ""kbRFiDBuffer"": " & excError.Message, excError)
        End Try

        Return dstData
    End Function

    ''' <summary>
    ''' Same as GetDataSet with connection, transaction and key; errors are reported as GetRecord.
    ''' </summary>
    Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal guidRFiDBufferID As Guid) As DataSet
        Dim dstData As DataSet

        Try
            Dim strSQL As String = "SELECT [RFiDBufferID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD] FROM [kbRFiDBuffer] WHERE [RFiDBufferID] = @RFiDBufferID"

            Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                scCommand.Parameters.AddWithValue("@RFiDBufferID", guidRFiDBufferID)
                Using sdaAdapter As New SqlDataAdapter(scCommand)
                    dstData = New DataSet
                    sdaAdapter.Fill(dstData, "kbRFiDBuffer")
                End Using
            End Using
        Catch excError As System.Threading.ThreadAbortException
            Throw
        Catch excError As Exception
            Throw New ApplicationException("clsDbkbRFiDBuffer.GetRecord: Error retrieving data from table ""kbRFiDBuffer"": " & excError.Message, excError)
        End Try

        Return dstData
    End Function

    ''' <summary>
    ''' Equality-filtered DataSet inside the caller's transaction, reported as GetRecord.
    ''' </summary>
    Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams As SqlParameter()) As DataSet
        Dim dstData As DataSet

        Try
            Dim strSQL As String
            Dim lstParameters As New List(Of String)
            Dim spParameter As SqlParameter

            strSQL = "SELECT [RFiDBufferID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD] FROM [kbRFiDBuffer]"

            For Each spParameter In aspParams
                If spParameter.ParameterName.StartsWith("@") = False Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
                End If
                lstParameters.Add("[" & spParameter.ParameterName.Trim("@"c) & "] = " & spParameter.ParameterName)
            Next

            If lstParameters.Count > 0 Then
                strSQL &= " WHERE " & String.Join(" AND ", lstParameters.ToArray)
            End If

            Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                ' With no parameters this reads every row the transaction can see, including its
                ' own uncommitted inserts.
                scCommand.Parameters.AddRange(aspParams)
                Using sdaAdapter As New SqlDataAdapter(scCommand)
                    dstData = New DataSet
                    sdaAdapter.Fill(dstData, "kbRFiDBuffer")
                End Using
            End Using
        Catch excError As System.Threading.ThreadAbortException
            Throw
        Catch excError As Exception
            Throw New ApplicationException("clsDbkbRFiDBuffer.GetRecord: Error retrieving data from table ""kbRFiDBuffer"": " & excError.Message, excError)
        End Try

        Return dstData
    End Function

    ''' <summary>
    ''' LIKE-filtered DataSet inside the caller's transaction, reported as GetRecord.
    ''' </summary>
    Friend Shared Function GetRecordLike(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams As SqlParameter()) As DataSet
        Dim dstData As DataSet

        Try
            Dim strSQL As String
            Dim lstParameters As New List(Of String)
            Dim spParameter As SqlParameter

            strSQL = "SELECT [RFiDBufferID], [ScannedDateTime], [ScannedData], [ScannedIsRFiD] FROM [kbRFiDBuffer]"

            For Each spParameter In aspParams
                If spParameter.ParameterName.StartsWith("@") = False Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
                End If
                If TypeOf spParameter.Value Is String Then
                    ' Pattern matching happens on the server under ScannedData's collation, the
                    ' same inside a transaction as outside one.
                    lstParameters.Add("[" & spParameter.ParameterName.Trim("@"c) & "] LIKE " & spParameter.ParameterName)
                Else
                    lstParameters.Add("[" & spParameter.ParameterName.Trim("@"c) & "] = " & spParameter.ParameterName)
                End If
            Next

            If lstParameters.Count > 0 Then
                strSQL &= " WHERE " & Join(lstParameters.ToArray, " AND ")
            End If

            Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                scCommand.Parameters.AddRange(aspParams)
                Using sdaAdapter As New SqlDataAdapter(scCommand)
                    dstData = New DataSet
                    sdaAdapter.Fill(dstData, "kbRFiDBuffer")
                End Using
            End Using
        Catch excError As System.Threading.ThreadAbortException
            Throw
        Catch excError As Exception
            Throw New ApplicationException("clsDbkbRFiDBuffer.GetRecord: Error retrieving data from table ""kbRFiDBuffer"": " & excError.Message, excError)
        End Try

        Return dstData
    End Function

#End Region
#Region " Delete   "

    ''' <summary>
    ''' Deletes the row with this key on its own connection. A key that matches no row completes
    ''' without error.
    ''' </summary>
    Friend Shared Sub Delete(ByVal guidRFiDBufferID As Guid)
        Try
            ' The key is the only filter, so only rows carrying this key are removed. A key from
            ' an Insert that was rolled back removes nothing and raises no error.
            Dim strSQL As String = "DELETE FROM [kbRFiDBuffer] WHERE [RFiDBufferID] = @RFiDBufferID"

            Using scConnection As New SqlConnection(mdlStart.g_strConnectionString)
                scConnection.Open()
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.Parameters.AddWithValue("@RFiDBufferID", guidRFiDBufferID)
                    ' AddWithValue infers uniqueidentifier from the Guid. The affected-row count
                    ' from ExecuteNonQuery is dropped, so the caller cannot tell whether a row was
                    ' removed; a GetDataRow(Guid) before the call can.
                    scCommand.ExecuteNonQuery()
                End Using
                scConnection.Close()
            End Using
        Catch excError As System.Threading.ThreadAbortException
            Throw
        Catch excError As Exception
            Throw New ApplicationException("clsDbkbRFiDBuffer.Delete: Error deleting data from table ""kbRFiDBuffer"": " & excError.Message, excError)
        End Try
    End Sub

    ''' <summary>
    ''' Deletes by key on the caller's connection, which must already be open and stays open.
    ''' </summary>
    Friend Shared Sub Delete(ByVal scConnection As SqlConnection, ByVal guidRFiDBufferID As Guid)
        Try
            Dim strSQL As String = "DELETE FROM [kbRFiDBuffer] WHERE [RFiDBufferID] = @RFiDBufferID"

            Using scCommand As New SqlCommand(strSQL, scConnection)
                ' On a closed scConnection ExecuteNonQuery throws InvalidOperationException, which
                ' is wrapped. With no transaction attached, the deletion is permanent at once
                ' under SQL Server's default autocommit.
                scCommand.Parameters.AddWithValue("@RFiDBufferID", guidRFiDBufferID)
                scCommand.ExecuteNonQuery()
            End Using
        Catch excError As System.Threading.ThreadAbortException
            Throw
        Catch excError As Exception
            Throw New ApplicationException("clsDbkbRFiDBuffer.Delete: Error deleting data from table ""kbRFiDBuffer"": " & excError.Message, excError)
        End Try
    End Sub

    ''' <summary>
    ''' Deletes by key inside the caller's transaction. The row returns if the caller rolls back.
    ''' </summary>
    Friend Shared Sub Delete(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal guidRFiDBufferID As Guid)
        Try
            Dim strSQL As String = "DELETE FROM [kbRFiDBuffer] WHERE [RFiDBufferID] = @RFiDBufferID"

            Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                ' Delete and Insert in one stTransaction can replace a reading as a unit: delete
                ' the old key, insert the new values, then commit. If anything fails before
                ' commit, the caller can roll both back.
                scCommand.Parameters.AddWithValue("@RFiDBufferID", guidRFiDBufferID)
                scCommand.ExecuteNonQuery()
            End Using
        Catch excError As System.Threading.ThreadAbortException
            Throw
        Catch excError As Exception
            Throw New ApplicationException("clsDbkbRFiDBuffer.Delete: Error deleting data from table ""kbRFiDBuffer"": " & excError.Message, excError)
        End Try
    End Sub

    ''' <summary>
    ''' Removes every row of the buffer unconditionally. There is no Try, so a failure surfaces as
    ''' the raw SqlException rather than as an ApplicationException naming this class.
    ''' </summary>
    Friend Shared Sub Delete()
        ' There is no WHERE clause, so every row goes, including rows whose columns are NULL. The
        ' table name is written without brackets, which SQL Server accepts for this name.
        Dim strSQL As String = "DELETE FROM kbRFiDBuffer"

        Using scConnection As New SqlConnection(mdlStart.g_strConnectionString)
            scConnection.Open()
            Using scCommand As New SqlCommand(strSQL, scConnection)
                ' The row count is not returned. If other connections hold locks on rows, this
                ' waits up to the 30-second command default and may then fail with the
                ' SqlException unwrapped.
                scCommand.ExecuteNonQuery()
            End Using
            scConnection.Close()
        End Using
    End Sub

    ''' <summary>
    ''' Deletes every reading whose ScannedData contains strRFiD anywhere, not only exact matches.
    ''' Passing "12" removes "A12B" and "0012" as well as "12". Nothing or "" gives the pattern
    ''' "%%", which matches every non-NULL ScannedData and empties the buffer of scanned values. A %
    ''' or _ inside strRFiD also acts as a wildcard.
    ''' </summary>
    Friend Shared Sub Delete(ByVal strRFiD As String)
        ' The parentheses do not change the condition. ScannedData is the only column tested;
        ' ScannedDateTime and ScannedIsRFiD play no part in which rows are removed.
        Dim strSQL As String = "DELETE FROM kbRFiDBuffer WHERE (ScannedData LIKE @ScannedData)"

        Using scConnection As New SqlConnection(mdlStart.g_strConnectionString)
            scConnection.Open()
            Using scCommand As New SqlCommand(strSQL, scConnection)
                ' There is no Try here. A failure arrives as the raw SqlException, not as the
                ' wrapped ApplicationException the other methods throw.
                scCommand.Parameters.AddWithValue("@ScannedData", "%" & strRFiD & "%")
                ' All matching rows are removed by this one statement under autocommit on a
                ' connection of its own, so the delete either completes for every match or fails
                ' as a whole.
                scCommand.ExecuteNonQuery()
            End Using
            scConnection.Close()
        End Using
    End Sub

#End Region
End Class
